/*
 * Typed collection of Project objects over CollectionBase. It is filled either one at a time or
 * from a client's projects in the database, optionally limited to a year. The typed members pass
 * straight through to the inherited List, with the indexer casting back to Project.
 */
using System;
using System.Data;
using System.Collections;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for ProjectManager.
    /// </summary>
    // ProjectManager inherits from CollectionBase, so it gets the base funcionality of a collection
    public class ProjectManager : CollectionBase
    {
        #region <<<PUBLIC INTERFACE OF THE COLLECTION>>>
        public ProjectManager()
        {
        }

        /// <summary>
        /// List.Contains and IndexOf use Equals, which Project does not override, so matching is by
        /// reference and not by ID.
        /// </summary>
        public bool Contains(Project item)
        {
            return (List.Contains(item));
        }

        public int IndexOf(Project item)
        {
            return (List.IndexOf(item));
        }

        public void CopyTo(Project[] array, int index)
        {
            List.CopyTo(array, index);
        }

        public Project this[int index]
        {
            get { return (Project)List[index]; }
            set { List[index] = value; }
        }

        // Methods
        public int Add(int ProjectID, int ProjectYear, string ProjectName)
        {
            // Returns the index at which the new project was placed in the list.
            Project md = new Project();
            md.projectID = ProjectID;
            md.projectYear.YearValue = ProjectYear;
            md.projectName = ProjectName;
            return (List.Add(md));
        }

        /// <summary>
        /// Appends one Project per row with its ID, year and trimmed LongDesc. Earlier items are
        /// kept, so a reload needs Clear first. The int casts throw on DBNull, while a null
        /// LongDesc becomes an empty name.
        /// </summary>
        public void AddAll(int ClientID)
        {

            DataTable dt = new DataTable();
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            dt = df.dbGetClientProjects(ClientID);

            foreach (DataRow dr in dt.Rows)
                {
                Project md = new Project();
                md.projectID = (int)dr["fldProjectID"];
                md.projectYear.YearValue  =(int)dr["fldProjectYear"];
                md.projectName = dr["LongDesc"].ToString().Trim();
                List.Add(md);
            }
        
        }

        /// <summary>
        /// Same mapping and appending rule as the one-argument overload, with the query also given
        /// the year.
        /// </summary>
        public void AddAll(int ClientID, int aYear)
        {

            DataTable dt = new DataTable();
            DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
            dt = df.dbGetClientProjects(ClientID,aYear);

            foreach (DataRow dr in dt.Rows)
            {
                Project md = new Project();
                md.projectID = (int)dr["fldProjectID"];
                md.projectYear.YearValue = (int)dr["fldProjectYear"];
                md.projectName = dr["LongDesc"].ToString().Trim();
                List.Add(md);
            }

        }


        public void Remove(Project item)
        {
            List.Remove(item);
        }
        #endregion

    }
}
