using System;
using System.Collections.Generic;



namespace IxreNix
{
    public class LorePage
    {
        public const int LINES = 8;//numero de linhas de texto

        public List<String> paragraphs;//paragrafos de texto a dividir em linhas
        private List<String> lines;//cada linha tem no maximo cols caracteres
        public List<List<String>> outputPages;//cada pagina serve para desenhar 8 linhas

        public LorePage()
        {
            paragraphs = new List<String>();
            lines = new List<String>();
            outputPages = new List<List<string>>();
        }

        /// <summary>
        /// Lines must be rebuilt before pages, since SetPages reads from lines.
        /// </summary>
        public void SetPanelPages(int c)
        {
            SetLines(c);
            SetPages();
        }

        private void SetPages()
        {
            outputPages.Clear();
            int i = 0;
            List<String> page = new List<String>();
            foreach (String s in lines)
            {


                // Starts a new page once 8 lines are filled. The check runs before adding, so a
                // full last page is added after the loop.
                if (i > LorePage.LINES-1)
                {
                    i = 0;
                    outputPages.Add(page);
                    page = new List<String>();
                }

                i++;
                page.Add(s);


            }

            if (i > 0)
            {
                outputPages.Add(page);
            }
        }

        /// <summary>
        /// Each chunk is one line of up to cols characters, cut at the last space so no word is
        /// split. The space stays at the end of the chunk. A chunk with no space, a word longer
        /// than a line, is cut at cols.
        /// </summary>
        private void SetLines(int cols)
        {
            lines.Clear();
            foreach (String s in paragraphs)
            {
                String sub = s;
                while (sub.Length > cols)
                {
                    String sub1 = sub.Substring(0, cols);
                    int i = 0;
                    while (!sub1.EndsWith(" ") && sub1.Contains(" "))
                    {
                        i++;
                        sub1 = sub1.Substring(0, cols - i);
                    }
                    lines.Add(sub1.Substring(0, cols - i));

                    sub = sub.Substring(cols - i);

                }
                lines.Add(sub);
            }
        }
    }
}
