/*
 * Builds a time-card entry window from labelled rows, fills the client and work-code lists once on
 * opening, and refills the project list each time the client changes. Saving checks that a client
 * and a work code are chosen, puts the chosen date together with the two picked times, and hands
 * the card to TimeCard through one of two Create overloads, depending on whether a real project is
 * selected. After a successful save the window closes itself.
 */
using System;
using System.Windows.Forms;
using BusinessLayer;

namespace OTPAddIn
{
    /// <summary>
    /// Enters a time card for the current employee: date, start and end time, client, the client's
    /// project (or none), work code, billable and note.
    /// </summary>
    public class frmTimeCard : frmEntry
    {
        /// <summary>
        /// This placeholder is a plain string, not a Project, so the "as Project" cast in Save
        /// gives null for it and the card is created without a project.
        /// </summary>
        private const string NoProject = "(no project)";
        private readonly DateTimePicker dtpDate, dtpStart, dtpEnd;
        private readonly ComboBox cboClient, cboProject, cboWorkCode;
        private readonly CheckBox chkBillable;
        private readonly TextBox txtNote;

        public frmTimeCard()
        {
            Text = "Time Card";
            TimeCard timeCard = new TimeCard();
            // This TimeCard only supplies the employee name shown; Save creates its own instance.
            AddRow("Employee", "lblEmployee", new Label()).Text = timeCard.getEmpName();
            dtpDate = AddRow("Date", "dtpDate", new DateTimePicker());
            // These pickers show only a time; Save keeps just their TimeOfDay and takes the day
            // from dtpDate.
            dtpStart = AddRow("Start time", "dtpStart", TimePicker());
            dtpEnd = AddRow("End time", "dtpEnd", TimePicker());
            cboClient = AddRow("Client", "cboClient", List("clientName"));
            cboProject = AddRow("Project", "cboProject", List("yearProject"));
            cboWorkCode = AddRow("Work code", "cboWorkCode", List("workCodeDesc"));
            chkBillable = AddRow("Billable", "chkBillable", new CheckBox());
            chkBillable.Checked = true;
            txtNote = AddRow("Note", "txtNote", new TextBox());

            ClientManager clients = new ClientManager();
            clients.AddAll();
            Fill(cboClient, clients);
            WorkCodeManager workCodes = new WorkCodeManager();
            workCodes.AddAll();
            Fill(cboWorkCode, workCodes);
            // Projects belong to a client, so the project list is rebuilt on every client change;
            // until a client is chosen it stays empty and Save stores no project.
            cboClient.SelectedIndexChanged += delegate { LoadProjects(); };
            btnSave.Click += delegate { Save(); };
        }

        private static DateTimePicker TimePicker()
        {
            DateTimePicker picker = new DateTimePicker();
            picker.Format = DateTimePickerFormat.Time;
            picker.ShowUpDown = true;
            return picker;
        }

        private void LoadProjects()
        {
            ProjectManager projects = new ProjectManager();
            projects.AddAll(((Client)cboClient.SelectedItem).clientID);
            Fill(cboProject, projects);
            // The placeholder is inserted after Fill, so it sits at index 0 and is selected by
            // default, and every real project moves down one place: the first project is at index
            // 1.
            cboProject.Items.Insert(0, NoProject);
            cboProject.SelectedIndex = 0;
        }

        private void Save()
        {
            Client client = cboClient.SelectedItem as Client;
            WorkCode workCode = cboWorkCode.SelectedItem as WorkCode;
            // Both casts give null when nothing is selected, so the user is told and nothing is
            // stored.
            if (client == null || workCode == null)
            {
                MessageBox.Show("Choose a client and a work code.", Text);
                return;
            }
            DateTime date = dtpDate.Value.Date;
            // Example: date 2026-12-14 and start picker 09:00 on any day give 2026-12-14 09:00;
            // end is built the same way from the same date.
            DateTime start = date + dtpStart.Value.TimeOfDay;
            DateTime end = date + dtpEnd.Value.TimeOfDay;

            TimeCard timeCard = new TimeCard();
            Project project = cboProject.SelectedItem as Project;
            // A real Project selects the overload that takes it; the placeholder or an empty list
            // selects the overload without one.
            if (project != null)
                timeCard.Create(client, project, workCode, txtNote.Text, start, end, date, chkBillable.Checked);
            else
                timeCard.Create(client, workCode, txtNote.Text, start, end, date, chkBillable.Checked);
            MessageBox.Show("The time card is saved.", Text);
            Close();
        }
    }
}
