namespace IxreNix
{
    public class Helmet : Item
    {
        #region Properties
        public int Defense { get; set; }
        #endregion Properties

        #region Constructor
        public Helmet()
        {

        }
        #endregion Constructor
    }
}
