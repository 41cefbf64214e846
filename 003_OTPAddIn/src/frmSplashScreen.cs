/*
 * Shows the assembly's title as the caption and, in a large centered label, the title with the
 * assembly version beneath it.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace OTPAddIn
{
    /// <summary>
    /// The add-in's title and version, from its assembly; a click or OK closes it.
    /// </summary>
    public class frmSplashScreen : Form
    {
        public frmSplashScreen()
        {
            Assembly assembly = typeof(frmSplashScreen).Assembly;
            Text = ((AssemblyTitleAttribute)Attribute.GetCustomAttribute(assembly, typeof(AssemblyTitleAttribute))).Title;
            ClientSize = new Size(320, 160);
            FormBorderStyle = FormBorderStyle.FixedDialog;

            Label lblTitle = new Label();
            lblTitle.Name = "lblTitle";
            lblTitle.Text = Text + Environment.NewLine + "Version " + assembly.GetName().Version;
            lblTitle.Font = new Font(Font.FontFamily, 14);
            lblTitle.TextAlign = ContentAlignment.MiddleCenter;
            lblTitle.Dock = DockStyle.Fill;
            // Clicking the label closes the form too, whether or not it was shown modally.
            lblTitle.Click += delegate { Close(); };

            Button btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.Dock = DockStyle.Bottom;
            // Setting DialogResult on the button closes the form when it is shown with ShowDialog,
            // and AcceptButton lets Enter do the same.
            btnOK.DialogResult = DialogResult.OK;
            AcceptButton = btnOK;

            Controls.Add(lblTitle);
            Controls.Add(btnOK);
        }
    }
}
