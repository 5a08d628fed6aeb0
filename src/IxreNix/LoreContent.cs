using System.Collections.Generic;


namespace IxreNix
{
    /// <summary>
    /// Lore for one quest step, split into pages that are split again into screen pages.
    /// </summary>
    public class LoreContent
    {
        public int currentPage;//pagina atual da informacao lore (por exemplo, trabalha com ficheiro de 4 paginas, estao no index 0)
        public int currentOutputPage;//pagina atual da lore a mostrar (lore que esta aqui subdivida em varios conteudos)

        public List<LorePage> pages;//paginas a mostrar

        public LoreContent()
        {
            currentPage = 0;
            currentOutputPage = 0;
            pages = new List<LorePage>();
        }

        /// <summary>
        /// Must run again whenever the column count changes, because every output page depends on
        /// it.
        /// </summary>
        public void SetupContent(int cols)
        {
            foreach(LorePage lp in pages)
            {
                lp.SetPanelPages(cols);
            }
        }

    }
}
