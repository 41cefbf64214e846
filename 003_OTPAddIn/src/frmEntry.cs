/*
 * Gives derived forms a two-column grid of captions and fields docked at the top, and a Save
 * button docked at the bottom for them to handle.
 */
using System.Windows.Forms;

namespace OTPAddIn
{
    /// <summary>
    /// Layout shared by the time card and save-document screens: a caption beside each field, and
    /// a Save button at the bottom.
    /// </summary>
    public class frmEntry : Form
    {
        private readonly TableLayoutPanel fields = new TableLayoutPanel();
        protected readonly Button btnSave = new Button();

        public frmEntry()
        {
            Width = 460;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            fields.ColumnCount = 2;
            fields.Dock = DockStyle.Top;
            fields.AutoSize = true;
            btnSave.Name = "btnSave";
            btnSave.Text = "Save";
            btnSave.Dock = DockStyle.Bottom;
            Controls.Add(fields);
            Controls.Add(btnSave);
        }

        /// <summary>
        /// Each call adds a caption and its control as the next grid row, since the two-column
        /// panel fills left to right. It also grows the form by 30 pixels per row: seven rows hold
        /// 14 controls, so the height is 14 × 15 + 80 = 290.
        /// </summary>
        protected T AddRow<T>(string caption, string name, T control) where T : Control
        {
            Label label = new Label();
            label.Text = caption;
            label.AutoSize = true;
            label.Anchor = AnchorStyles.Left;
            control.Name = name;
            control.Width = 300;
            fields.Controls.Add(label);
            fields.Controls.Add(control);
            Height = fields.Controls.Count * 15 + 80;
            return control;
        }

        protected static ComboBox List(string displayMember)
        {
            ComboBox list = new ComboBox();
            // DropDownList allows only listed items. Fill adds the business objects themselves, so
            // SelectedItem can be cast back to them.
            list.DropDownStyle = ComboBoxStyle.DropDownList;
            list.DisplayMember = displayMember;
            return list;
        }

        protected static void Fill(ComboBox list, System.Collections.IEnumerable items)
        {
            list.Items.Clear();
            foreach (object item in items)
                list.Items.Add(item);
        }
    }
}
