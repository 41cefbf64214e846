// Test helper shared by the C# test projects: seeds the PostgreSQL database named by OTP_CONNECTION.
using System;
using Npgsql;

static class Db
{
    /// <summary>Empties the data tables and puts the settings rows back to the given values.</summary>
    public static void Reset(string documentRoot, int selection, bool useSubFolders)
    {
        Exec("TRUNCATE tblContacts, tblProjects, tblWorkCodes, tblProjectRates, tblBillingTierRates, tblInvoiceCodes, tblFileTypes, " +
             "tblEmployees, tblTimeCards, tblDocuments RESTART IDENTITY");
        Exec("UPDATE tblPayPeriodInfo SET fldPayPeriodID = 1, fldPeriodEndingWeekDay = 5, fldPayrollEndDate = NULL, fldPeriod1stBegin = 1, fldPeriod2ndBegin = 16");
        Exec("UPDATE tblDocumentSettings SET fldDocumentManageFoldersPath = @p0, fldDocumentManageFoldersSelection = @p1, fldDocManageFileType = @p2",
             documentRoot, selection, useSubFolders);
    }

    /// <summary>Runs the statement and gives the first column of its first row (use RETURNING for a new ID).</summary>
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
}
