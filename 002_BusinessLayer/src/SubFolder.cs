/*
 * Holds a subfolder's ID and name, and gives the name as a folder segment for the document save
 * paths.
 */
using System.Windows.Forms;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for SubFolder.
    /// </summary>
    public class SubFolder
    {

        private int SubFolderID;
        private string SubFolderName;

        #region <<Properties>>
        public int subFolderID
        {
            set { SubFolderID = value; }
            get { return SubFolderID; }
        }

        public string subFolderName
        {
            set { SubFolderName = value; }
            get { return SubFolderName; }
        }

        /// <summary>
        /// Adds a trailing backslash; a null name yields an empty string, so no subfolder level is
        /// added.
        /// </summary>
        public string PathFriendlySubFolderName
        {
            get { if (SubFolderName != null) { return (SubFolderName + @"\"); } else { return ""; } }
        }
        #endregion
        public SubFolder()
        {
        }
    }
}
