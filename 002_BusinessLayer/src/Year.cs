/*
 * Wraps a year number and gives it as a folder segment for project and document paths.
 */
using System;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for Year.
    /// </summary>
    public class Year
    {
        private int aYear;

        public int YearValue
        {
            set { aYear = value; }
            get { return aYear; }
        }

        public string PathFriendlyYear
        {
            // 2020 gives 2020\; 0, the default, gives an empty string, so no year folder is added.
            get { if (aYear != 0) { return (aYear.ToString().Trim() + @"\"); } else { return ""; } }
        }

    }
}
