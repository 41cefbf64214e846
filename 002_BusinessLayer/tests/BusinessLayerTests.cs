/*
 * Checks the business layer against the seeded PostgreSQL database: list loading, the fallback
 * order of billing rates, how time cards are stored and dated, and where documents are filed.
 * Tests add rows or change settings on top of the seed. They then read results back with direct
 * SQL through Fixtures.Exec, often as one '|'-joined string per row.
 */
using System;
using System.IO;
using BusinessLayer;
using Xunit;

public class BusinessLayerTests
{
    const int acme = Fixtures.Acme, audit = Fixtures.Audit, consulting = Fixtures.Consulting, review = Fixtures.Review;
    static readonly string Root = Fixtures.Root;

    public BusinessLayerTests()
    {
        // xUnit builds a new instance for each test, so this reseed runs before every test and
        // changes made by one test never reach the next.
        Fixtures.Seed();
    }

    /// <summary>
    /// Takes item 0 through the non-generic IList view and casts it, so it throws when the
    /// collection is empty.
    /// </summary>
    static T First<T>(System.Collections.CollectionBase list)
    {
        return (T)((System.Collections.IList)list)[0];
    }

    [Fact]
    public void ListsLoadFromTheDatabase()
    {
        ClientManager clients = new ClientManager();
        clients.AddAll();
        // The seed stores 'Acme  ' with trailing spaces, so this expects the client list to trim
        // names, with Acme sorting before Beta.
        Assert.Equal(new[] { "Acme", "Beta" }, new[] { clients[0].clientName, clients[1].clientName });
        Assert.Equal(acme, clients[0].clientID);

        ProjectManager all = new ProjectManager();
        all.AddAll(acme);
        ProjectManager year = new ProjectManager();
        year.AddAll(acme, 2021);
        // yearProject joins year and project name with ' - '. The client-only overload lists 2020
        // before 2021, while the year overload keeps only 2021's Tax.
        Assert.Equal(new[] { "2020 - Audit", "2021 - Tax" }, new[] { all[0].yearProject, all[1].yearProject });
        Assert.Equal("Tax", ((Project)Assert.Single(year)).projectName);

        WorkCodeManager codes = new WorkCodeManager();
        codes.AddAll();
        Assert.Equal(new[] { "100", "" }, new[] { codes[0].workCodeNumeric, codes[1].workCodeNumeric });
        SubFolderManager folders = new SubFolderManager();
        folders.AddAll();
        Assert.Equal("Letters", ((SubFolder)Assert.Single(folders)).subFolderName);

        EmployeeManager staff = new EmployeeManager(), loggedIn = new EmployeeManager(), loggedOut = new EmployeeManager();
        staff.AddAll();
        loggedIn.AddLoggedIn();
        loggedOut.AddLoggedOut();
        Assert.Equal(2, staff.Count);
        Assert.Equal("Ann Lee", First<Employee>(loggedIn).FullName);
        Assert.Equal("Bob Ray", First<Employee>(loggedOut).FullName);

        YearManager years = new YearManager();
        years.AddAll();
        Assert.Equal(35, years.Count);
        Assert.Equal(1991, years[0].YearValue);
    }

    [Fact]
    public void BillingRateTakesProjectThenTierThenWorkCodeRateTimesMultiplier()
    {
        Client acmeClient = new Client { clientID = acme }, beta = new Client { clientID = Fixtures.Beta };
        Project project = new Project { projectID = audit };
        WorkCode code = new WorkCode { workCodeID = consulting };
        BillingRate rate = new BillingRate();

        // Review has a work code rate of 0 and no project or tier rate exists yet, so 0 × 1.5
        // gives 0.
        Assert.Equal(0f, rate.getBillingRate(acmeClient, project, new WorkCode { workCodeID = review }));
        // With no project or tier rate, Acme falls back to Consulting's work code rate: 80 × 1.5 =
        // 120.
        Assert.Equal(120f, rate.getBillingRate(acmeClient, project, code));
        Assert.Equal(80f, rate.getBillingRate(beta, code));  // a multiplier of 0 counts as 1
        Fixtures.Exec("INSERT INTO tblBillingTierRates VALUES (1, @p0, 100)", consulting);
        // A tier rate of 100 then outranks the work code rate, giving 100 × 1.5 = 150. A project
        // rate of 200 outranks both, giving 300, while without a project the tier still gives 150.
        Assert.Equal(150f, rate.getBillingRate(acmeClient, project, code));
        Fixtures.Exec("INSERT INTO tblProjectRates VALUES (@p0, @p1, 200)", audit, consulting);
        Assert.Equal(300f, rate.getBillingRate(acmeClient, project, code));
        Assert.Equal(150f, rate.getBillingRate(acmeClient, code));
    }

    [Fact]
    public void TimeCardStoresOneRowWithAndWithoutProject()
    {
        int withProject = (int)Fixtures.Exec("INSERT INTO tblInvoiceCodes (fldContactID, fldProjectID, fldWorkCodeID) VALUES (@p0, @p1, @p2) RETURNING fldInvoiceCodeID", acme, audit, consulting);
        int withoutProject = (int)Fixtures.Exec("INSERT INTO tblInvoiceCodes (fldContactID, fldWorkCodeID) VALUES (@p0, @p1) RETURNING fldInvoiceCodeID", acme, consulting);
        TimeCard card = new TimeCard();
        Client client = new Client { clientID = acme };
        WorkCode code = new WorkCode { workCodeID = consulting };
        DateTime monday = new DateTime(2026, 12, 14);

        Assert.Equal("Ann Lee", card.getEmpName());
        // One card has the Audit project, one is unbillable without a project, and one runs from
        // 22:00 to 02:00 on the same date, which is expected to count as 4 hours across midnight.
        card.Create(client, new Project { projectID = audit }, code, "Field work", monday.AddHours(9), monday.AddHours(11.5), monday, true);
        card.Create(client, code, "Call", monday.AddHours(13), monday.AddHours(13.25), monday, false);
        card.Create(client, code, "Night", monday.AddHours(22), monday.AddHours(2), monday, true);  // overnight

        // Totals are expected as hours with minutes after the point: 9:00 to 11:30 gives 2.3, and
        // 15 minutes gives 0.15. Every card's rate is 80 × 1.5 = 120, and an unbillable card
        // stores 0 billable time. The weekly period ending Friday puts all three cards on 18
        // December.
        Assert.Equal("Field work|2.3|120|2.3|" + withProject + "|" + audit + "|2026-12-18|Ann", TimeCardRow("Field work"));
        Assert.Equal("Call|0.15|120|0|" + withoutProject + "||2026-12-18|Ann", TimeCardRow("Call"));
        Assert.Equal("Night|4|120|4|" + withoutProject + "||2026-12-18|Ann", TimeCardRow("Night"));
    }

    static string TimeCardRow(string note)
    {
        // The project is shown as an empty string when NULL, so cards without a project read '||'.
        return (string)Fixtures.Exec("SELECT concat_ws('|', fldNote, fldTotalTime, fldRate, fldBillableTime, fldInvoiceCodeID, coalesce(fldProjectID::text, ''), " +
            "fldPayPeriodEnd, (SELECT fldFirstName FROM tblEmployees e WHERE e.fldEmployeeID = t.fldEmployeeID)) FROM tblTimeCards t WHERE fldNote = @p0", note);
    }

    /// <summary>
    /// Biweekly periods end on the reference payroll date plus whole fortnights. From 11 December,
    /// the 7th falls in the period ending that day and the 14th in the one ending on the 25th.
    /// </summary>
    [Theory]
    [InlineData(1, null, "2026-12-19", "2026-12-25")]          // weekly, past the ending weekday
    [InlineData(2, "2026-12-11", "2026-12-14", "2026-12-25")]  // biweekly, odd weeks from the reference
    [InlineData(2, "2026-12-11", "2026-12-07", "2026-12-11")]  // biweekly, even weeks
    [InlineData(2, "2028-12-29", "2029-01-05", "2029-01-12")]  // biweekly, one week on into the next year
    [InlineData(3, "2026-11-15", "2026-12-10", "2026-12-15")]  // semimonthly
    [InlineData(3, "2025-11-15", "2026-12-10", "2026-12-15")]  // semimonthly, reference in an earlier year
    [InlineData(3, "2026-11-15", "2026-12-20", "2026-12-31")]  // semimonthly, second half
    [InlineData(4, null, "2026-12-10", "2026-12-15")]          // monthly, first half
    [InlineData(4, null, "2026-12-20", "2026-12-31")]          // monthly, second half
    public void TimeCardPayPeriodEndFollowsTheSettingsRow(int payPeriod, string payrollEnd, string date, string expected)
    {
        // Only the period type and reference date change here; the Friday ending weekday and the
        // 1st and 16th half starts stay as seeded.
        Fixtures.Exec("UPDATE tblPayPeriodInfo SET fldPayPeriodID = @p0, fldPayrollEndDate = @p1::date", payPeriod, payrollEnd);
        DateTime day = DateTime.Parse(date);
        new TimeCard().Create(new Client { clientID = acme }, new WorkCode { workCodeID = consulting }, "x", day.AddHours(8), day.AddHours(9), day, true);
        Assert.Equal(expected, Fixtures.Exec("SELECT fldPayPeriodEnd::text FROM tblTimeCards"));
    }

    [Theory]
    [InlineData("word", "Letter.doc", "Microsoft Word Document", ".doc")]
    [InlineData("excel", "Budget.xlsx", "Microsoft Excel Worksheet", ".xlsx")]
    [InlineData("outlook", "Hello 26.14.12.9.05.msg", "Outlook Item", ".msg")]
    public void DocManagerFilesTheActiveItemUnderTheManagedFolder(string host, string name, string type, string extension)
    {
        IDocument doc = First<IDocument>(new DocManager(Fixtures.Host(host, "Contents")));
        Assert.Equal(name, doc.fileName);
        doc.setDocument();
        doc.setClient = new Client { clientID = acme, clientName = "Acme" };
        doc.setYear = new Year { YearValue = 2020 };
        doc.setProject = new Project { projectID = audit, projectName = "Audit" };
        doc.setSubFolder = new SubFolder { subFolderID = 1, subFolderName = "Letters" };
        doc.docNote = "filed";
        string expected = Root + @"Acme\2020\Audit\Letters\" + name;
        Assert.Equal(expected, doc.filePath);

        Assert.True(doc.SaveToOTP());
        Assert.Contains("Contents", File.ReadAllText(expected.Replace('\\', '/')));
        // fldPath is the folder alone, everything before the last backslash, and the document type
        // and extension depend on the host.
        Assert.Equal(string.Join("|", acme, audit, type, name, extension, expected.Substring(0, expected.LastIndexOf('\\')), 2020, "filed"),
            Fixtures.Exec("SELECT concat_ws('|', fldContactID, fldProjectID, fldDocumentType, fldFileName, fldExtension, fldPath, fldYear, fldNote) FROM tblDocuments"));
    }

    [Theory]
    [InlineData(1, true, @"Acme\Letters\")]
    [InlineData(2, false, @"Acme\Audit\")]
    [InlineData(3, false, @"Acme\2020\Audit\")]
    public void SavePathFollowsTheFolderSettings(int selection, bool useSubFolders, string folders)
    {
        // Reseeds with a different folder layout. For example, selection 2 without subfolders
        // gives Acme\Audit\, which leaves out both the year and the subfolder.
        Fixtures.Seed(selection, useSubFolders);
        IDocument doc = First<IDocument>(new DocManager(Fixtures.Host("excel", "x")));
        doc.setDocument();
        doc.setClient = new Client { clientName = "Acme" };
        doc.setYear = new Year { YearValue = 2020 };
        doc.setProject = new Project { projectName = "Audit" };
        doc.setSubFolder = new SubFolder { subFolderName = "Letters" };
        Assert.Equal(Root + folders + "Budget.xlsx", doc.filePath);
    }
}
