/*
 * Typed collection of WorkCode objects over CollectionBase, filled one at a time or from every
 * work code row in the database. The typed members forward to the inherited List. Contains and
 * IndexOf compare by reference, since WorkCode has no Equals override.
 */
using System;
using System.Data;
using System.Collections;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for WorkCodeManager.
    /// </summary>
    // WorkCodeManager inherits from CollectionBase, so it gets the base funcionality of a collection
    public class WorkCodeManager : CollectionBase
    {

        #region <<PUBLIC INTERFACE OF THE COLLECTION>>
        public WorkCodeManager()
        {
        }

        public bool Contains(WorkCode item)
        {
            return (List.Contains(item));
        }

        public int IndexOf(WorkCode item)
        {
            return (List.IndexOf(item));
        }

        public void CopyTo(WorkCode[] array, int index)
        {
            List.CopyTo(array, index);
        }

        public WorkCode this[int index]
        {
            get { return (WorkCode)List[index]; }
            set { List[index] = value; }
        }

        // Methods
        public int Add(int WorkCodeID, string WorkCodeNumeric,  string WorkCodeDesc)
        {
            // Returns the new entry's list index; the values are stored as given.
            WorkCode md = new WorkCode();
            md.workCodeNumeric = WorkCodeNumeric;
            md.workCodeDesc = WorkCodeDesc;
            md.workCodeID = WorkCodeID;     
            return (List.Add(md));
        }

        /// <summary>
        /// Appends one WorkCode per row without clearing first. A DBNull numeric value gives an
        /// empty ToString, so it lands in the first branch as an empty string; any other value is
        /// trimmed. A DBNull ID throws InvalidCastException.
        /// </summary>
        public void AddAll()
        {

            DataTable dt = new DataTable();
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            dt = df.dbGetWorkCodes();

            foreach (DataRow dr in dt.Rows)
            {
                WorkCode md = new WorkCode();
                if (dr["fldWorkCodeNumeric"].ToString().Length < 1)
                {
                    md.workCodeNumeric=  "";
                }
                else
                {
                    md.workCodeNumeric = dr["fldWorkCodeNumeric"].ToString().Trim();
                }

                md.workCodeID = (int)dr["fldWorkCodeID"];
                md.workCodeDesc = dr["fldWorkCodeDesc"].ToString().Trim();
                List.Add(md);
            }

        }

        public void Remove(WorkCode item)
        {
            List.Remove(item);
        }
        #endregion

    }
}
