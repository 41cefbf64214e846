/*
 * Saves the active Excel workbook into a folder tree built from stored document settings and the
 * chosen client, year, project and subfolder, then records the document in the database. A caller
 * constructs it with the running Excel application and a file name. The caller then assigns the
 * context through the set properties or setDocument, and calls SaveToOTP. getFileSavePath is the
 * shared route to the target path; it runs again on each use, re-querying the settings every time.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Data;
using Microsoft.Office.Interop.Excel;
using System.Globalization;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for ExcelDocument.
    /// </summary>
    public class ExcelDocument : IDocument
    {
        private string FileName;
        /// <summary>
        /// Only its ActiveWorkbook is used, so the workbook saved is whichever is active when
        /// SaveToOTP runs.
        /// </summary>
        private Microsoft.Office.Interop.Excel.Application ExcelApp;

        /// <summary>
        /// The constructor leaves these four null, so they must be assigned, or setDocument called,
        /// before filePath or SaveToOTP is used.
        /// </summary>
        private Client client;
        private Year year;
        private Project project;
        private SubFolder subfolder;
        private string DocNote;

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
        /// Replaces all four context objects with empty ones, whose path segments are all empty, so
        /// the file lands directly under the root folder.
        /// </summary>
        public void setDocument()
        {
            client = new Client();
            year = new Year();
            project = new Project();
            subfolder = new SubFolder();
        }
       
        #endregion


        /// <summary>
        /// Created once per instance and shared by SaveToOTP and getFileSavePath.
        /// </summary>
        DataAccessLayer.DataFactory df = new DataAccessLayer.DataFactory();
        private object oMissing = System.Reflection.Missing.Value;


        public ExcelDocument(Microsoft.Office.Interop.Excel.Application excelApp, string fileName)
        {
            this.ExcelApp = excelApp;
            this.FileName = fileName;

        }

        #region <<General Methods>>


        /// <summary>
        /// The folder is everything before the last backslash of the full path, and CreateDirectory
        /// builds any missing levels. The record is written only after the save succeeds and stores
        /// the name and path joined as name#path#. Any exception shows its message and returns
        /// false; a failure in the record step leaves the saved file on disk.
        /// </summary>
        public bool SaveToOTP()
        {
            try
            {

                object ExcelOTPPath = getFileSavePath();
                CultureInfo culture = new CultureInfo("en-US");


                if (Directory.Exists(getFileSavePath().Substring(0, getFileSavePath().LastIndexOf('\\'))))
                {
                    ExcelApp.ActiveWorkbook.SaveAs(ExcelOTPPath, Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, oMissing, oMissing, oMissing, oMissing, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, oMissing, oMissing, oMissing, oMissing, culture);
                }
                else
                {
                    Directory.CreateDirectory(getFileSavePath().Substring(0, getFileSavePath().LastIndexOf('\\')));
                    ExcelApp.ActiveWorkbook.SaveAs(ExcelOTPPath, Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, oMissing, oMissing, oMissing, oMissing, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, oMissing, oMissing, oMissing, oMissing, culture);
                }

                // The record stores .xlsx, the extension of the Open XML format it is saved in.
                df.dbCreateDocumentRecord(client.clientID, FileName + "#" + getFileSavePath() + "#", DocNote, project.projectID, "Microsoft Excel Worksheet",
                System.DateTime.Today, System.DateTime.Today, subfolder.subFolderID, FileName, ".xlsx", getFileSavePath().Substring(0, getFileSavePath().LastIndexOf('\\')), year.YearValue);


            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message + "\nSaveToOTP:ExcelDocument");
                return false;
            }
            return true;

        }



        /// <summary>
        /// Joins the stored root and the client folder. Folder selection 2 then adds the project
        /// folder and selection 3 adds year then project. A subfolder follows when
        /// fldDocManageFileType is true, then the file name. The root is joined as stored, so it
        /// carries its own trailing backslash. Example: root C:\Docs\, client ClientA, selection 3,
        /// year 2020, project Audit, subfolders off and file Plan.xlsx give
        /// C:\Docs\ClientA\2020\Audit\Plan.xlsx. On an exception the message text is returned in
        /// place of a path.
        /// </summary>
        private string getFileSavePath()
        {
            try
            {
                string a;
                System.Data.DataTable dt = df.dbGetMyDocumentInfo();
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


                // bool.Parse accepts only True or False text, in any letter case; any other stored
                // text throws into the catch below.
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
