/*
 * Plain data holder for an employee's ID, full name and IP address, filled in by EmployeeManager.
 */
using System.Windows.Forms;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for Employee.
    /// </summary>
    public class Employee
    {
        /// <summary>
        /// Not set by any EmployeeManager loader, so it stays null unless a caller assigns it.
        /// </summary>
        private string mIPAddress;
        private string mFullName;
        private int mEmployeeID;

        #region<< Properties>>
        public string IPAddress
        {
            get { return mIPAddress; }
            set { mIPAddress = value; }
        }
        public string FullName
        {
            get { return mFullName; }
            set { mFullName = value; }
        }
        public int EmployeeID
        {
            get { return mEmployeeID; }
            set { mEmployeeID = value; }
        }
        #endregion

        #region <General Methods>
        #endregion

    }

}
