namespace cwPropertiesCtl
{
    /// <summary>
    /// What the main window hands to the property panels when it saves a selected item.
    /// </summary>
    public class clsPropertiesCB
    {
        /// <summary>
        /// Kind of keep-in, keep-out or outline saved through ctlOutline, named by the two-letter code
        /// of its node in the design tree (clsECADRevisions.str*).
        /// </summary>
        public enum eCADCompType
        {
            CK = 0,
            CI = 1,
            RK = 2,
            RI = 3,
            VK = 4,
            TK = 5,
            PK = 6,
            SK = 7,
            HK = 8,
            SM = 9,
            CG = 10,
            OO = 11
        }
    }
}
