// Test helper shared by the C# test projects: seeds the PostgreSQL database named by OTP_CONNECTION
// and makes the stand-in Office applications.
using System;
using System.IO;
using Npgsql;
using Word = Microsoft.Office.Interop.Word;
using Excel = Microsoft.Office.Interop.Excel;
using Outlook = Microsoft.Office.Interop.Outlook;

static class Fixtures
{
    /// <summary>IDs of the seeded rows: the client Acme, its 2020 project Audit and the work codes.</summary>
    public const int Acme = 1, Beta = 2, Audit = 1, Consulting = 1, Review = 2;
    public static readonly string Root = Path.Combine(Path.GetTempPath(), "otp-tests") + "\\";

    /// <summary>
    /// Empties the data tables, puts the settings rows back (weekly pay period ending Friday; the
    /// document folders as given) and adds two clients, their projects, two work codes, a file type,
    /// and two employees, the first of them the current user.
    /// </summary>
    public static void Seed(int selection = 3, bool useSubFolders = true)
    {
        Exec("TRUNCATE tblContacts, tblProjects, tblWorkCodes, tblProjectRates, tblBillingTierRates, tblInvoiceCodes, tblFileTypes, " +
             "tblEmployees, tblTimeCards, tblDocuments RESTART IDENTITY");
        Exec("UPDATE tblPayPeriodInfo SET fldPayPeriodID = 1, fldPeriodEndingWeekDay = 5, fldPayrollEndDate = NULL, fldPeriod1stBegin = 1, fldPeriod2ndBegin = 16");
        Exec("UPDATE tblDocumentSettings SET fldDocumentManageFoldersPath = @p0, fldDocumentManageFoldersSelection = @p1, fldDocManageFileType = @p2",
             Root, selection, useSubFolders);
        Exec("INSERT INTO tblContacts (fldCompanyName, fldBillingTierID, fldBillingMultiplier) VALUES ('Acme  ', 1, 1.5), ('Beta', NULL, 0)");
        Exec("INSERT INTO tblProjects (fldContactID, fldProjectYear, fldLongDesc) VALUES (1, 2020, 'Audit'), (1, 2021, 'Tax')");
        Exec("INSERT INTO tblWorkCodes (fldWorkCodeNumeric, fldWorkCodeDesc, fldWorkCodeRate) VALUES ('100', 'Consulting', 80), (NULL, 'Review', 0)");
        Exec("INSERT INTO tblFileTypes (fldFileTypeDescription) VALUES ('Letters')");
        Exec("INSERT INTO tblEmployees (fldFirstName, fldLastName, fldLogin, fldMessengerLoggedIn) VALUES ('Ann', 'Lee', @p0, true), ('Bob', 'Ray', 'bray', false)",
             Environment.UserName);
    }

    /// <summary>Runs the statement and gives the first column of its first row.</summary>
    public static object Exec(string sql, params object[] values)
    {
        using (NpgsqlConnection connection = new NpgsqlConnection(Environment.GetEnvironmentVariable("OTP_CONNECTION")))
        {
            connection.Open();
            NpgsqlCommand command = new NpgsqlCommand(sql, connection);
            for (int i = 0; i < values.Length; i++)
                command.Parameters.AddWithValue("p" + i, values[i] ?? DBNull.Value);
            return command.ExecuteScalar();
        }
    }

    /// <summary>The stand-in Office application with one active item holding the given content.</summary>
    public static object Host(string host, string content)
    {
        switch (host)
        {
            case "word":
                Environment.SetEnvironmentVariable("OTP_WORD_VERSION", "14.0");
                return new Word.Application { ActiveDocument = new Word.Document { Name = "Letter.doc", Content = content } };
            case "excel":
                return new Excel.Application { ActiveWorkbook = new Excel.Workbook { Name = "Budget.xlsx", Content = content } };
            default:
                Outlook.Application outlook = new Outlook.Application();
                outlook.ActiveExplorer().Selection.Add(new Outlook.MailItem { Subject = "Hello", ReceivedTime = new DateTime(2026, 12, 14, 9, 5, 0), Body = content });
                return outlook;
        }
    }
}
