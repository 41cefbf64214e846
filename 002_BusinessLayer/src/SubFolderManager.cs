/*
 * Typed collection of SubFolder objects over CollectionBase, filled singly or from the database,
 * where each subfolder comes from a file type row. The typed members forward to the inherited
 * List, and matching is by reference.
 */
using System;
using System.Data;
using System.Collections;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for SubFolderManager.
    /// </summary>
    // SubFolderManager inherits from CollectionBase, so it gets the base funcionality of a collection
    public class SubFolderManager : CollectionBase
    {

        #region <<PUBLIC INTERFACE OF THE COLLECTION>>
        public SubFolderManager()
        {

        }

        public bool Contains(SubFolder item)
        {
            return (List.Contains(item));
        }

        public int IndexOf(SubFolder item)
        {
            return (List.IndexOf(item));
        }

        public void CopyTo(SubFolder[] array, int index)
        {
            List.CopyTo(array, index);
        }

        public SubFolder this[int index]
        {
            get { return (SubFolder)List[index]; }
            set { List[index] = value; }
        }

        // Methods
        public int Add(int SubFolderID, string SubFolderName)
        {
            // Returns the list index of the new entry. The values are stored as given, untrimmed.
            SubFolder md = new SubFolder();
            md.subFolderID = SubFolderID;
            md.subFolderName = SubFolderName;            
            return (List.Add(md));
        }



        /// <summary>
        /// Maps fldFileTypeID to the ID and the trimmed fldFileTypeDescription to the name,
        /// appending to whatever is already held. A DBNull ID throws InvalidCastException; a null
        /// description becomes an empty name.
        /// </summary>
        public void AddAll()
        {

            DataTable dt = new DataTable();
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            dt = df.dbGetSubFolders();

            foreach (DataRow dr in dt.Rows)
            {
                SubFolder md = new SubFolder();
                md.subFolderID = (int)dr["fldFileTypeID"];

                md.subFolderName = dr["fldFileTypeDescription"].ToString().Trim();
                List.Add(md);
            }

        }

        public void Remove(SubFolder item)
        {
            List.Remove(item);
        }

        #endregion



    }
}
