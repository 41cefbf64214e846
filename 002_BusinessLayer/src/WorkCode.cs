/*
 * Holds a work code's ID, numeric code and description; BillingRate and TimeCard use only the ID,
 * as a lookup key.
 */
using System.Windows.Forms;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for WorkCode.
    /// </summary>
    public class WorkCode
    {
        /// <summary>
        /// Kept as text; WorkCodeManager stores an empty string when the database has none.
        /// </summary>
        private string WorkCodeNumeric;
        private string WorkCodeDesc;
        private int WorkCodeID;

        #region <<Properties>>
        public string workCodeNumeric
        {
            get { return WorkCodeNumeric; }
            set { WorkCodeNumeric = value; }
        }
        public string workCodeDesc
        {
            get { return WorkCodeDesc; }
            set { WorkCodeDesc = value; }
        }
        public int workCodeID
        {
            get { return WorkCodeID; }
            set { WorkCodeID = value; }
        }
        #endregion

        public WorkCode()
        {
        }
    }
}
