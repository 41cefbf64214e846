/*
 * Builds a collection of Employee objects from three staff queries: all staff, those logged in,
 * and those logged out. Each loader reads fldEmployeeID and FullName from every row and appends to
 * the inherited List. Items reach callers only through the members CollectionBase provides.
 */
using System.Data;
using System.Collections;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for EmployeeManager.
    /// </summary>
    // EmployeeManager inherits from CollectionBase, so it gets the base funcionality of a collection
    public class EmployeeManager : CollectionBase
    {
        #region <<PUBLIC INTERFACE OF THE COLLECTION>>
        public EmployeeManager()
        {
        }

        /// <summary>
        /// Appends without clearing, so calling this twice, or mixing it with the other loaders,
        /// leaves duplicates. The casts need non-null columns; a DBNull value throws
        /// InvalidCastException out to the caller.
        /// </summary>
        public void AddAll()
        {

            DataTable dt = new DataTable();
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            dt = df.dbGetAllStaff();

            foreach (DataRow dr in dt.Rows)
            {
                Employee md = new Employee();
                md.EmployeeID = (int)dr["fldEmployeeID"];
                md.FullName = (string)dr["FullName"];
                List.Add(md);
            }

        }

        /// <summary>
        /// Same row mapping and appending rule as AddAll, over the logged-in list.
        /// </summary>
        public void AddLoggedIn()
        {

            DataTable dt = new DataTable();
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            dt = df.dbGetMessengerLoggedInEmployeeList();

            foreach (DataRow dr in dt.Rows)
            {
                Employee md = new Employee();
                md.EmployeeID = (int)dr["fldEmployeeID"];
                md.FullName = (string)dr["FullName"];
                List.Add(md);
            }

        }

        /// <summary>
        /// Same row mapping and appending rule as AddAll, over the logged-out list.
        /// </summary>
        public void AddLoggedOut()
        {

            DataTable dt = new DataTable();
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            dt = df.dbGetMessengerLoggedOutEmployeeList();

            foreach (DataRow dr in dt.Rows)
            {
                Employee md = new Employee();
                md.EmployeeID = (int)dr["fldEmployeeID"];
                md.FullName = (string)dr["FullName"];
                List.Add(md);
            }

        }
        #endregion




    }
}
