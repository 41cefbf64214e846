/*
 * Saves the active Word document into the settings-driven folder tree for the chosen client, year,
 * project and subfolder, then records it in the database. It is built with the running Word
 * application and a file name. The caller assigns the context through the set properties or
 * setDocument before calling SaveToOTP. getFileSavePath computes the path, with a settings query,
 * on every call, and SaveToOTP calls it several times.
 */
using System;
using System.IO;
using System.Data;
using System.Windows.Forms;
using Microsoft.Office.Interop.Word;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for WordDocument.
    /// </summary>
    public class WordDocument : IDocument
    {

        private string FileName;
        /// <summary>
        /// Only ActiveDocument is used, so the document saved is whichever is active at save time.
        /// </summary>
        private Microsoft.Office.Interop.Word.Application WordApp;

        /// <summary>
        /// Null after construction; assign them or call setDocument before filePath or SaveToOTP.
        /// </summary>
        private Client client;
        private Year year;
        private Project project;
        private SubFolder subfolder;
        private string DocNote;



        DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();


        /// <summary>
        /// Passed by reference for every SaveAs option left unset, since the interop signature
        /// takes ref object parameters.
        /// </summary>
        private object oMissing = System.Reflection.Missing.Value;


        public WordDocument(Microsoft.Office.Interop.Word.Application wordApp, string fileName)
        {
            this.WordApp = wordApp;
            this.FileName = fileName;

        }

        #region <<Properties>>
        public string fileName
        {
            get { return FileName; }
            set { FileName = value; }
        }
        public string filePath
        { get { return getFileSavePath(); } }


        public Client setClient
        {
            set { client = value; }
        }

        public Year setYear
        {
            get { return year; }
            set { year = value; }
        }

        public Project setProject
        {
            set { project = value; }
        }

        public SubFolder setSubFolder
        {
            set { subfolder = value; }
        }

        public string docNote
        {
            get { return DocNote; }
            set { DocNote = value; }
        }


        /// <summary>
        /// Empty context objects add no path segments, so the file goes straight under the root
        /// folder.
        /// </summary>
        public void setDocument()
        {
            client = new Client();
            year = new Year();
            project = new Project();
            subfolder = new SubFolder();
        }
        #endregion


        #region <<General Methods>>


        /// <summary>
        /// Only the file name is given to SaveAs, so Word chooses the format. The record is written
        /// afterwards with the .doc extension, the name#path# string and the folder part of the
        /// path. Any exception returns false without a message, and a record failure leaves the
        /// saved file in place.
        /// </summary>
        public bool SaveToOTP()
        {
            try
            {
                object WordOTPPath = getFileSavePath();

                if (Directory.Exists(getFileSavePath().Substring(0, getFileSavePath().LastIndexOf('\\'))))
                {
                    WordApp.ActiveDocument.SaveAs(ref WordOTPPath, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing);
                }
                else
                {
                    Directory.CreateDirectory(getFileSavePath().Substring(0, getFileSavePath().LastIndexOf('\\')));
                    WordApp.ActiveDocument.SaveAs(ref WordOTPPath, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing, ref oMissing);
                }

                df.dbCreateDocumentRecord(client.clientID, FileName + "#" + getFileSavePath() + "#", DocNote, project.projectID, "Microsoft Word Document",
                        System.DateTime.Today, System.DateTime.Today, subfolder.subFolderID, FileName, ".doc", getFileSavePath().Substring(0, getFileSavePath().LastIndexOf('\\')), year.YearValue);
            }
            catch
            {
                return false;
            }
            return true;

        }


        /// <summary>
        /// Builds root, client folder, then project (selection 2) or year and project (selection
        /// 3), an optional subfolder when fldDocManageFileType is true, then the file name. Each
        /// segment brings its own trailing backslash, and an empty segment adds nothing. On an
        /// exception the message text is returned instead of a path.
        /// </summary>
        private string getFileSavePath()
        {
            try
            {
                string a;
                DataTable dt = df.dbGetMyDocumentInfo();
                a = dt.Rows[0]["fldDocumentManageFoldersPath"].ToString().Trim();
                a = a + client.PathFriendlyClientName;

                switch (int.Parse(dt.Rows[0]["fldDocumentManageFoldersSelection"].ToString().Trim()))
                {
                    case 2:
                        a = a + project.PathFriendlyProjectName;
                        break;

                    case 3:
                        a = a + year.PathFriendlyYear + project.PathFriendlyProjectName;
                        break;

                    default:                 // CASE when 1
                        break;
                }


                if (bool.Parse(dt.Rows[0]["fldDocManageFileType"].ToString()) == true)
                {                       // use subfolders
                    a = a + subfolder.PathFriendlySubFolderName;
                }


                a = a + FileName;
                return a;
            }
            catch (Exception e)
            {
                return (e.Message);
            }

        }
        #endregion




    }
}
