using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BusinessLayer;
using Extensibility;
using Microsoft.Office.Core;
using OTPAddIn;
using Xunit;

public class AddInTests
{
    public AddInTests()
    {
        // xUnit builds a new instance for every test, so each test starts from freshly seeded
        // data.
        Fixtures.Seed();
    }

    /// <summary>
    /// Runs open, which shows modal windows. Each of the add-in's windows that appears goes to the
    /// next step and is then closed if still open (a step's failure is thrown after); message boxes are closed at once. Gives the
    /// add-in's windows in the order they appeared.
    /// </summary>
    static List<Form> WhileModal(Action open, params Action<Form>[] steps)
    {
        // handled records every visible form the timer has already dealt with, so each form gets
        // one action; windows holds only the add-in's forms, in the order they appeared.
        List<Form> handled = new List<Form>(), windows = new List<Form>();
        Exception failure = null;
        // A Windows Forms timer ticks through the message loop, which keeps running inside the
        // modal loops that open starts, so ticks still arrive while open is blocked.
        Timer timer = new Timer { Interval = 100 };
        timer.Tick += delegate
        {
            // The last visible unhandled form is the one opened most recently, that is, the modal
            // window currently on top.
            Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && !handled.Contains(f));
            if (top == null)
                return;
            handled.Add(top);
            if (top.GetType().Assembly != typeof(Connect).Assembly)
            {
                top.Close();
                return;
            }
            windows.Add(top);
            // The nth add-in window gets steps[n-1]; windows beyond the given steps get no step
            // and are only closed.
            Action<Form> step = windows.Count <= steps.Length ? steps[windows.Count - 1] : null;
            // The step runs outside this tick, so that the timer also closes the message boxes it shows.
            top.BeginInvoke(new Action(delegate
            {
                try
                {
                    if (step != null)
                        step(top);
                }
                catch (Exception e)
                {
                    // Only the first failure is kept, so later errors do not hide the one that
                    // started it.
                    failure = failure ?? e;
                }
                // The step may already have closed the window (Save does), so Close is called only
                // if it is still shown.
                if (!top.IsDisposed && top.Visible)
                    top.Close();
            }));
        };
        timer.Start();
        try
        {
            open();
        }
        finally
        {
            // The timer is stopped before the forms are disposed, so no tick can reach a disposed
            // form.
            timer.Dispose();
            handled.ForEach(form => form.Dispose());
        }
        // The failure is rethrown only after cleanup, so a failing step fails the test without
        // leaving forms or the timer behind.
        if (failure != null)
            throw failure;
        return windows;
    }

    static T Find<T>(Form form, string name) where T : Control
    {
        // The search includes nested controls; [0] throws when no control has that name.
        return (T)form.Controls.Find(name, true)[0];
    }

    /// <summary>Starts the add-in in the stand-in host and gives its toolbar's buttons.</summary>
    static CommandBarButton[] Start(object application, ext_ConnectMode mode)
    {
        Connect addIn = new Connect();
        Array custom = new object[0];
        // Connecting runs under WhileModal, so any window the add-in shows at startup is closed
        // rather than blocking the test.
        WhileModal(delegate
        {
            addIn.OnConnection(application, mode, null, ref custom);
            if (mode == ext_ConnectMode.ext_cm_Startup)
                addIn.OnStartupComplete(ref custom);
        });
        // Outlook keeps command bars on its explorer, while Word and Excel keep them on the
        // application; the CommandBars property is then read by reflection whatever the host type.
        object barHost = application is Microsoft.Office.Interop.Outlook.Application
            ? ((Microsoft.Office.Interop.Outlook.Application)application).ActiveExplorer() : application;
        CommandBars bars = (CommandBars)barHost.GetType().GetProperty("CommandBars").GetValue(barHost);
        // The add-in must have added exactly one bar; its controls are the buttons.
        return Assert.Single(bars).Controls.Cast<CommandBarButton>().ToArray();
    }

    [Theory]
    [InlineData("word", ext_ConnectMode.ext_cm_Startup)]
    [InlineData("excel", ext_ConnectMode.ext_cm_AfterStartup)]
    [InlineData("outlook", ext_ConnectMode.ext_cm_Startup)]
    public void AddInStartAddsThreeButtonsEachOpeningItsScreen(string host, ext_ConnectMode mode)
    {
        CommandBarButton[] buttons = Start(Fixtures.Host(host, "x"), mode);

        Assert.Equal(new[] { "OTP", "Time Card", "Save Document" }, buttons.Select(b => b.Caption));
        // Each button's Execute must open exactly one add-in window, of the type given at the same
        // position.
        Assert.Equal(new[] { typeof(frmSplashScreen), typeof(frmTimeCard), typeof(frmDoc) },
            buttons.Select(b => Assert.Single(WhileModal(b.Execute)).GetType()));
    }

    [Fact]
    public void GearsButtonShowsTheSplashScreen()
    {
        string shown = null;
        WhileModal(Start(Fixtures.Host("excel", "x"), ext_ConnectMode.ext_cm_Startup)[0].Execute,
            form => shown = Find<Label>(form, "lblTitle").Text);
        Assert.Equal("OTP Add-In" + Environment.NewLine + "Version 1.0.0.0", shown);
    }

    [Theory]
    [InlineData(true, "1")]
    [InlineData(false, "")]
    public void TimeCardScreenStoresTheTimeCard(bool withProject, string project)
    {
        DateTime monday = new DateTime(2026, 12, 14);
        WhileModal(Start(Fixtures.Host("excel", "x"), ext_ConnectMode.ext_cm_Startup)[1].Execute, form =>
        {
            Find<ComboBox>(form, "cboClient").SelectedIndex = 0;
            // Index 1 is the first real project, because index 0 is the "(no project)"
            // placeholder.
            Find<ComboBox>(form, "cboProject").SelectedIndex = withProject ? 1 : 0;
            Find<ComboBox>(form, "cboWorkCode").SelectedIndex = 0;
            Find<DateTimePicker>(form, "dtpDate").Value = monday;
            Find<DateTimePicker>(form, "dtpStart").Value = monday.AddHours(9);
            Find<DateTimePicker>(form, "dtpEnd").Value = monday.AddHours(11.5);
            Find<TextBox>(form, "txtNote").Text = "Field work";
            Find<Button>(form, "btnSave").PerformClick();
        });
        // concat_ws joins the columns with '|', and coalesce turns a null project id into an empty
        // string, so the case without a project expects an empty last field.
        Assert.Equal("Field work|2.3|120|2.3|2026-12-14|2026-12-18|" + project, Fixtures.Exec(
            "SELECT concat_ws('|', fldNote, fldTotalTime, fldRate, fldBillableTime, fldDate, fldPayPeriodEnd, coalesce(fldProjectID::text, '')) FROM tblTimeCards"));
    }

    [Theory]
    [InlineData("word", "Letter.doc")]
    [InlineData("excel", "Budget.xlsx")]
    [InlineData("outlook", "Hello 26.14.12.9.05.msg")]
    public void SaveDocumentScreenFilesTheActiveItem(string host, string name)
    {
        string shown = null;
        WhileModal(Start(Fixtures.Host(host, "Contents"), ext_ConnectMode.ext_cm_Startup)[2].Execute, form =>
        {
            Assert.Equal(name, Find<TextBox>(form, "txtFileName").Text);
            Find<ComboBox>(form, "cboClient").SelectedIndex = 0;
            ComboBox years = Find<ComboBox>(form, "cboYear");
            // The year list holds Year objects, so the index of the one whose value is 2020 is
            // looked up.
            years.SelectedIndex = years.Items.Cast<Year>().ToList().FindIndex(y => y.YearValue == 2020);
            Find<ComboBox>(form, "cboProject").SelectedIndex = 0;
            Find<ComboBox>(form, "cboSubFolder").SelectedIndex = 0;
            Find<TextBox>(form, "txtNote").Text = "filed";
            // The path label is read before Save, which closes the window.
            shown = Find<Label>(form, "lblPath").Text;
            Find<Button>(form, "btnSave").PerformClick();
        });
        Assert.Equal(Fixtures.Root + @"Acme\2020\Audit\Letters\" + name, shown);
        // Backslashes become forward slashes so the shown path also opens where '/' is the
        // separator.
        Assert.Contains("Contents", File.ReadAllText(shown.Replace('\\', '/')));
        Assert.Equal(name + "|filed", Fixtures.Exec("SELECT concat_ws('|', fldFileName, fldNote) FROM tblDocuments"));
    }
}
