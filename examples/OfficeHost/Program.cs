// Example: does Office's part for the add-in and no more. A window stands in for Word, Excel or
// Outlook with the document or mail item it holds, loads OTPAddIn.Connect as Office does at startup,
// shows the add-in's toolbar buttons (a click raises the button's Click) and unloads the add-in on close.
//   OfficeHost word|excel FILE         the file's name and text become the active document or workbook
//   OfficeHost outlook SUBJECT BODY    one selected mail item, received now
using System;
using System.IO;
using System.Windows.Forms;
using Extensibility;
using Microsoft.Office.Core;
using Word = Microsoft.Office.Interop.Word;
using Excel = Microsoft.Office.Interop.Excel;
using Outlook = Microsoft.Office.Interop.Outlook;

static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        Application.Run(new HostWindow(args));
    }
}

class HostWindow : Form
{
    private readonly object application;
    private readonly CommandBars commandBars;
    private readonly OTPAddIn.Connect addIn = new OTPAddIn.Connect();
    private Array custom = new object[0];

    public HostWindow(string[] args)
    {
        Width = 640;
        Height = 400;
        TextBox content = new TextBox { Multiline = true, ReadOnly = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Vertical };
        Controls.Add(content);
        switch (args[0].ToLowerInvariant())
        {
            case "word":
                Word.Application word = new Word.Application();
                word.ActiveDocument = new Word.Document { Name = Path.GetFileName(args[1]), Content = File.ReadAllText(args[1]) };
                application = word;
                commandBars = word.CommandBars;
                Text = "Word (stand-in) - " + word.ActiveDocument.Name;
                content.Text = word.ActiveDocument.Content;
                break;
            case "excel":
                Excel.Application excel = new Excel.Application();
                excel.ActiveWorkbook = new Excel.Workbook { Name = Path.GetFileName(args[1]), Content = File.ReadAllText(args[1]) };
                application = excel;
                commandBars = excel.CommandBars;
                Text = "Excel (stand-in) - " + excel.ActiveWorkbook.Name;
                content.Text = excel.ActiveWorkbook.Content;
                break;
            default:
                Outlook.Application outlook = new Outlook.Application();
                Outlook.MailItem mail = new Outlook.MailItem { Subject = args[1], Body = args[2], ReceivedTime = DateTime.Now };
                outlook.ActiveExplorer().Selection.Add(mail);
                application = outlook;
                commandBars = outlook.ActiveExplorer().CommandBars;
                Text = "Outlook (stand-in) - " + mail.Subject;
                content.Text = "Subject: " + mail.Subject + Environment.NewLine + Environment.NewLine + mail.Body;
                break;
        }
        Shown += delegate { Start(); };
        FormClosing += delegate
        {
            Report(delegate { addIn.OnBeginShutdown(ref custom); });
            Report(delegate { addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom); });
        };
    }

    /// <summary>Loads the add-in as Office does at startup, then shows its toolbars.</summary>
    private void Start()
    {
        Report(delegate { addIn.OnConnection(application, ext_ConnectMode.ext_cm_Startup, null, ref custom); });
        Report(delegate { addIn.OnStartupComplete(ref custom); });
        foreach (CommandBar bar in commandBars)
        {
            ToolStrip strip = new ToolStrip();
            foreach (CommandBarControl control in bar.Controls)
            {
                CommandBarButton button = (CommandBarButton)control;
                strip.Items.Add(button.Caption, null, delegate { Report(button.Execute); });
            }
            Controls.Add(strip);
        }
    }

    /// <summary>As Office does, an add-in's exception is reported and the host goes on.</summary>
    private static void Report(Action call)
    {
        try
        {
            call();
        }
        catch (Exception e)
        {
            Console.Error.WriteLine("Add-in error: " + e.Message);
        }
    }
}
