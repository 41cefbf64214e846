/*
 * Builds the save-document screen from frmEntry rows, fills the client, year and subfolder lists
 * once, and takes the first item the DocManager finds in the host. Each change to a choice
 * rebuilds that item's settings through SetChoices and shows the resulting path. Save repeats the
 * same step before SaveToOTP, so the path shown is the path saved. With no item, the screen only
 * reports that and disables Save.
 */
using System.Windows.Forms;
using BusinessLayer;

namespace OTPAddIn
{
    /// <summary>
    /// Files the host's active document, workbook or selected mail: file name, client, year, the
    /// client's projects of that year, subfolder and note, with the save path as the choices change.
    /// </summary>
    public class frmDoc : frmEntry
    {
        private readonly IDocument document;
        private readonly TextBox txtFileName, txtNote;
        private readonly ComboBox cboClient, cboYear, cboProject, cboSubFolder;
        private readonly Label lblPath;

        public frmDoc(object application)
        {
            Text = "Save Document";
            DocManager documents = new DocManager(application);
            txtFileName = AddRow("File name", "txtFileName", new TextBox());
            cboClient = AddRow("Client", "cboClient", List("clientName"));
            cboYear = AddRow("Year", "cboYear", List("YearValue"));
            cboProject = AddRow("Project", "cboProject", List("projectName"));
            cboSubFolder = AddRow("Subfolder", "cboSubFolder", List("subFolderName"));
            txtNote = AddRow("Note", "txtNote", new TextBox());
            lblPath = AddRow("Save path", "lblPath", new Label());
            lblPath.Height = 40;

            ClientManager clients = new ClientManager();
            clients.AddAll();
            Fill(cboClient, clients);
            YearManager years = new YearManager();
            years.AddAll();
            Fill(cboYear, years);
            SubFolderManager subFolders = new SubFolderManager();
            subFolders.AddAll();
            Fill(cboSubFolder, subFolders);

            // Returning here leaves document null and wires no handlers, so nothing that reads
            // document can run.
            if (documents.Count == 0)
            {
                lblPath.Text = "There is no document to save.";
                btnSave.Enabled = false;
                return;
            }
            document = documents[0];
            // The text is set before the TextChanged handler is attached, so it does not trigger
            // ShowPath; the call at the end shows the first path.
            txtFileName.Text = document.fileName;
            cboClient.SelectedIndexChanged += delegate { LoadProjects(); };
            cboYear.SelectedIndexChanged += delegate { LoadProjects(); };
            cboProject.SelectedIndexChanged += delegate { ShowPath(); };
            cboSubFolder.SelectedIndexChanged += delegate { ShowPath(); };
            txtFileName.TextChanged += delegate { ShowPath(); };
            btnSave.Click += delegate { Save(); };
            ShowPath();
        }

        private void LoadProjects()
        {
            // The list is cleared first so a project from the previous client or year never stays
            // selected. It stays empty until both a client and a year are chosen.
            cboProject.Items.Clear();
            if (cboClient.SelectedItem != null && cboYear.SelectedItem != null)
            {
                ProjectManager projects = new ProjectManager();
                projects.AddAll(((Client)cboClient.SelectedItem).clientID, ((Year)cboYear.SelectedItem).YearValue);
                Fill(cboProject, projects);
            }
            ShowPath();
        }

        /// <summary>Starts the document afresh and gives it every choice made on the screen.</summary>
        private void SetChoices()
        {
            // Resetting first means a choice that is now empty, such as the project after the list
            // reloads, is dropped rather than kept from the last call.
            document.setDocument();
            if (cboClient.SelectedItem != null) document.setClient = (Client)cboClient.SelectedItem;
            if (cboYear.SelectedItem != null) document.setYear = (Year)cboYear.SelectedItem;
            if (cboProject.SelectedItem != null) document.setProject = (Project)cboProject.SelectedItem;
            if (cboSubFolder.SelectedItem != null) document.setSubFolder = (SubFolder)cboSubFolder.SelectedItem;
            document.fileName = txtFileName.Text;
            document.docNote = txtNote.Text;
        }

        private void ShowPath()
        {
            SetChoices();
            lblPath.Text = document.filePath;
        }

        private void Save()
        {
            SetChoices();
            if (document.SaveToOTP())
            {
                MessageBox.Show("Saved to " + document.filePath, Text);
                // The form closes only on success, so a failed save leaves every choice in place
                // for another try.
                Close();
            }
            else
            {
                MessageBox.Show("The document could not be saved to " + document.filePath, Text);
            }
        }
    }
}
