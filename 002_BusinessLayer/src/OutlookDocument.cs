/*
 * Saves an Outlook mail item as a .msg file into the same settings-driven folder tree used for the
 * Word and Excel documents, then records it in the database. The constructor takes the mail item
 * and the file name. The context is set through the set properties or setDocument before
 * SaveToOTP. getFileSavePath builds the path afresh, with a settings query, each time it is
 * called.
 */
using System;
using System.Windows.Forms;
using System.Data;
using Microsoft.Office.Interop.Outlook;
using System.IO;

namespace BusinessLayer
{
	/// <summary>
	/// Summary description for OutlookDocument.
	/// </summary>
	public class OutlookDocument : IDocument
	{

		private string FileName;
		/// <summary>
		/// Held for SaveToOTP, which saves this exact item rather than whatever happens to be open.
		/// </summary>
		private Microsoft.Office.Interop.Outlook.MailItem OutlookMail;

        private Client client;
        private Year year;
        private Project project;
        private SubFolder subfolder;
        private string DocNote;

        DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();


       private object oMissing = System.Reflection.Missing.Value;


        /// <summary>
        /// Client, project and subfolder start empty, but year stays null. setYear or setDocument
        /// must run before SaveToOTP, which reads year.YearValue.
        /// </summary>
        public OutlookDocument(Microsoft.Office.Interop.Outlook.MailItem outlookMail, string fileName)
        {
            OutlookMail = outlookMail;
            FileName = fileName;
            client = new Client();
            project = new Project();
            subfolder = new SubFolder();
        }

        #region <<Properties>>

        public Client setClient
        {
            set { client = value ;  }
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
        /// Resets all four context objects, year included, to empty ones.
        /// </summary>
        public void setDocument()
        {
            client = new Client();
            year = new Year(); 
            project = new Project();
            subfolder = new SubFolder();
        }


        public string fileName 
        {
            get { return FileName; }
            set { FileName = value; }
        }
        public string filePath
        { get { return getFileSavePath(); } }
        #endregion



        /// <summary>
        /// Creates the folder when it is missing, saves in MSG format, then writes the record with
        /// the .msg extension and the name#path# string. Unlike the Excel version, any exception
        /// returns false without showing a message.
        /// </summary>
        public bool SaveToOTP()
        {

            try
            {

                 OlSaveAsType  saveFormat = OlSaveAsType.olMSG;

                
                if (Directory.Exists(getFileSavePath().Substring(0, getFileSavePath().LastIndexOf('\\'))))
                {
                    OutlookMail.SaveAs(getFileSavePath(), saveFormat);
                }
                else
                {
                    Directory.CreateDirectory(getFileSavePath().Substring(0, getFileSavePath().LastIndexOf('\\')));
                    OutlookMail.SaveAs(getFileSavePath(), saveFormat);
                }

                df.dbCreateDocumentRecord(client.clientID, FileName + "#" + getFileSavePath() + "#", DocNote, project.projectID, "Outlook Item",
                        System.DateTime.Today, System.DateTime.Today, subfolder.subFolderID, FileName, ".msg", getFileSavePath().Substring(0, getFileSavePath().LastIndexOf('\\')), year.YearValue);

            }
            catch
            {
                return false;
            }
            return true;

        }



		/// <summary>
		/// Same path rule as the other document types: root, client, then project or year and
		/// project by folder selection, an optional subfolder, then the file name. On an exception
		/// the message text comes back instead of a path.
		/// </summary>
		private string getFileSavePath()
		{
			
            try
            {
                string a;
                DataTable dt =  df.dbGetMyDocumentInfo();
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
            catch (System.Exception e)
            {
                return (e.Message);
            }
            
        }
	}
}
