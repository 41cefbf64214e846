/*
 * Holds a project's ID, name and year, and gives the name as a folder segment and as a
 * year-prefixed label.
 */
using System.Windows.Forms;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for Project.
    /// </summary>
    public class Project
    {

        #region <<private variables>>
        private int ProjectID;
        private string ProjectName;
        #endregion

        #region <<Properties>>
        public string projectName
        {
            set { ProjectName = value; }
            get { return ProjectName; }
        }

        public int projectID
        {
            set { ProjectID = value; }
            get { return ProjectID; }
        }


        /// <summary>
        /// Not null on a new instance, because the field is initialised where it is declared;
        /// ProjectManager writes the year through it.
        /// </summary>
        public Year projectYear
        {
            set { ProjectYear = value; }
            get { return ProjectYear; }
        }

        /// <summary>
        /// Example: year 2020 and name Audit give 2020 - Audit.
        /// </summary>
        public string yearProject
        {
            get { return (ProjectYear.YearValue + " - " + ProjectName); }
        }


        /// <summary>
        /// A null name adds no folder level; otherwise a trailing backslash is appended.
        /// </summary>
        public string PathFriendlyProjectName
        {
            get { if (ProjectName != null) { return (ProjectName + @"\"); } else { return ""; } }
        }

        #endregion

        private Year ProjectYear = new Year();

        public Project()
        {
        }


    }
}
