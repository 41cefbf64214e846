/*
 * Maps each BusinessLayer query or save to one parameterized PostgreSQL statement. Every public
 * method hands its SQL and values to GetTable, GetValue (which GetFloat wraps) or Execute. Each of
 * these builds its command through Command, opens its own connection from OTP_CONNECTION and
 * disposes it before returning, so calls share no connection or state. Values bind by position to
 * @p0, @p1 and onward. Lookups that find nothing give 0 or an empty table rather than an error.
 */
using System;
using System.Data;
using Npgsql;

namespace DataAccessLayer
{
    /// <summary>
    /// Runs BusinessLayer's queries on PostgreSQL (tables in sql/schema.sql). The connection string
    /// is the setting OTP_CONNECTION. The current employee is the one whose login is the user's name.
    /// </summary>
    public class DataFactory
    {
        /// <summary>
        /// The setting is read from the environment on every call, so a change to OTP_CONNECTION
        /// takes effect on the next query without a new DataFactory.
        /// </summary>
        private static string ConnectionString
        {
            get { return Environment.GetEnvironmentVariable("OTP_CONNECTION"); }
        }

        #region <<Billing rates>>
        /// <summary>
        /// Gives 0 when the project has no rate for this work code, because GetFloat maps both no
        /// row and NULL to 0.
        /// </summary>
        public float dbGetProjectRate(int projectID, int workCodeID)
        {
            return GetFloat("SELECT fldRate FROM tblProjectRates WHERE fldProjectID = @p0 AND fldWorkCodeID = @p1", projectID, workCodeID);
        }

        public float dbGetBillingTierRate(int clientID, int workCodeID)
        {
            // The client's tier comes from its contact row, so a client with a NULL tier joins to
            // nothing and the result is 0.
            return GetFloat("SELECT r.fldRate FROM tblBillingTierRates r JOIN tblContacts c ON c.fldBillingTierID = r.fldBillingTierID " +
                "WHERE c.fldContactID = @p0 AND r.fldWorkCodeID = @p1", clientID, workCodeID);
        }

        public float dbGetWorkCodeRate(int workCodeID)
        {
            return GetFloat("SELECT fldWorkCodeRate FROM tblWorkCodes WHERE fldWorkCodeID = @p0", workCodeID);
        }

        public float dbGetBillingMultiplier(int clientID)
        {
            // A stored 0 and an unknown client both come back as 0 here, so the caller cannot tell
            // them apart.
            return GetFloat("SELECT fldBillingMultiplier FROM tblContacts WHERE fldContactID = @p0", clientID);
        }
        #endregion

        #region <<Lists>>
        public DataTable dbGetContactInfo()
        {
            return GetTable("SELECT fldContactID, fldCompanyName FROM tblContacts ORDER BY fldCompanyName");
        }

        public DataTable dbGetAllStaff()
        {
            return GetTable(StaffQuery + " ORDER BY FullName");
        }

        public DataTable dbGetMessengerLoggedInEmployeeList()
        {
            // The boolean column is the whole condition here, and the logged-out list uses NOT of
            // it, so a row holding NULL appears in neither list.
            return GetTable(StaffQuery + " WHERE fldMessengerLoggedIn ORDER BY FullName");
        }

        public DataTable dbGetMessengerLoggedOutEmployeeList()
        {
            return GetTable(StaffQuery + " WHERE NOT fldMessengerLoggedIn ORDER BY FullName");
        }

        public DataTable dbGetClientProjects(int clientID)
        {
            return GetTable(ProjectQuery + " ORDER BY fldProjectYear, fldLongDesc", clientID);
        }

        public DataTable dbGetClientProjects(int clientID, int year)
        {
            return GetTable(ProjectQuery + " AND fldProjectYear = @p1 ORDER BY fldLongDesc", clientID, year);
        }

        public DataTable dbGetSubFolders()
        {
            return GetTable("SELECT fldFileTypeID, fldFileTypeDescription FROM tblFileTypes ORDER BY fldFileTypeDescription");
        }

        public DataTable dbGetWorkCodes()
        {
            return GetTable("SELECT fldWorkCodeID, fldWorkCodeNumeric, fldWorkCodeDesc FROM tblWorkCodes ORDER BY fldWorkCodeNumeric, fldWorkCodeDesc");
        }

        /// <summary>
        /// This is the shared staff SELECT with no WHERE, so the list methods append their own
        /// filter and ORDER BY. FullName joins first and last name with one space.
        /// </summary>
        private const string StaffQuery = "SELECT fldEmployeeID, fldFirstName || ' ' || fldLastName AS FullName FROM tblEmployees";
        private const string ProjectQuery = "SELECT fldProjectID, fldProjectYear, fldLongDesc AS LongDesc FROM tblProjects WHERE fldContactID = @p0";
        #endregion

        #region <<Time cards>>
        /// <summary>
        /// It matches fldLogin against Environment.UserName, the same key the time card insert
        /// uses. With no matching employee, GetValue gives null and Convert.ToString turns that
        /// into an empty string.
        /// </summary>
        public string dbGetEmployeeName()
        {
            return Convert.ToString(GetValue("SELECT fldFirstName || ' ' || fldLastName FROM tblEmployees WHERE fldLogin = @p0", Environment.UserName));
        }

        public int dbGetInvoiceCodeID(int clientID, int projectID, int workCodeID)
        {
            return Convert.ToInt32(GetValue("SELECT fldInvoiceCodeID FROM tblInvoiceCodes WHERE fldContactID = @p0 AND fldProjectID = @p1 AND fldWorkCodeID = @p2",
                clientID, projectID, workCodeID) ?? 0);
        }

        public int dbGetInvoiceCodeID(int clientID, int workCodeID)
        {
            // It matches only the row whose project is NULL, so a project-specific invoice code
            // for the same client and work code is never picked here.
            return Convert.ToInt32(GetValue("SELECT fldInvoiceCodeID FROM tblInvoiceCodes WHERE fldContactID = @p0 AND fldProjectID IS NULL AND fldWorkCodeID = @p1",
                clientID, workCodeID) ?? 0);
        }

        public DataTable dbGetPayPeriodInfo()
        {
            return GetTable("SELECT fldPayPeriodID, fldPeriodEndingWeekDay, fldPayrollEndDate, fldPeriod1stBegin, fldPeriod2ndBegin FROM tblPayPeriodInfo");
        }

        public void dbCreateTimeCardRecord(int clientID, string note, DateTime startTime, DateTime endTime, int projectID, int workCodeID, float totalTime,
            DateTime date, float rate, bool billable, int invoiceCodeID, float billableTime, DateTime payPeriodEnd)
        {
            // The employee ID comes from the login inside the INSERT, so callers never pass it,
            // and with no matching login the subquery yields NULL. NULLIF stores a project ID of 0
            // as NULL. The thirteen values after the user name bind in order to @p1 through @p13,
            // so the argument order must follow the column list.
            Execute("INSERT INTO tblTimeCards (fldEmployeeID, fldContactID, fldNote, fldStartTime, fldEndTime, fldProjectID, fldWorkCodeID, fldTotalTime, " +
                "fldDate, fldRate, fldBillable, fldInvoiceCodeID, fldBillableTime, fldPayPeriodEnd) VALUES ((SELECT fldEmployeeID FROM tblEmployees WHERE fldLogin = @p0), " +
                "@p1, @p2, @p3, @p4, NULLIF(@p5, 0), @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13)", Environment.UserName, clientID, note, startTime, endTime,
                projectID, workCodeID, totalTime, date, rate, billable, invoiceCodeID, billableTime, payPeriodEnd);
        }

        /// <summary>A time card with no project; project 0 is stored as none.</summary>
        public void dbCreateTimeCardRecord(int clientID, string note, DateTime startTime, DateTime endTime, int workCodeID, float totalTime,
            DateTime date, float rate, bool billable, int invoiceCodeID, float billableTime, DateTime payPeriodEnd)
        {
            dbCreateTimeCardRecord(clientID, note, startTime, endTime, 0, workCodeID, totalTime, date, rate, billable, invoiceCodeID, billableTime, payPeriodEnd);
        }
        #endregion

        #region <<Documents>>
        public DataTable dbGetMyDocumentInfo()
        {
            return GetTable("SELECT fldDocumentManageFoldersPath, fldDocumentManageFoldersSelection, fldDocManageFileType FROM tblDocumentSettings");
        }

        public void dbCreateDocumentRecord(int clientID, string documentLink, string note, int projectID, string documentType, DateTime dateCreated,
            DateTime dateModified, int fileTypeID, string fileName, string extension, string path, int year)
        {
            Execute("INSERT INTO tblDocuments (fldContactID, fldDocumentLink, fldNote, fldProjectID, fldDocumentType, fldDateCreated, fldDateModified, " +
                "fldFileTypeID, fldFileName, fldExtension, fldPath, fldYear) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)",
                clientID, documentLink, note, projectID, documentType, dateCreated, dateModified, fileTypeID, fileName, extension, path, year);
        }
        #endregion

        #region <<Commands>>
        private static NpgsqlCommand Command(NpgsqlConnection connection, string sql, object[] values)
        {
            NpgsqlCommand command = new NpgsqlCommand(sql, connection);
            for (int i = 0; i < values.Length; i++)
                command.Parameters.AddWithValue("p" + i, values[i] ?? DBNull.Value);
            return command;
        }

        private DataTable GetTable(string sql, params object[] values)
        {
            // The adapter opens and closes the connection itself during Fill, so no Open call is
            // needed here. Both objects are disposed on return.
            using (NpgsqlConnection connection = new NpgsqlConnection(ConnectionString))
            using (NpgsqlDataAdapter adapter = new NpgsqlDataAdapter(Command(connection, sql, values)))
            {
                DataTable table = new DataTable();
                adapter.Fill(table);
                return table;
            }
        }

        /// <summary>The first column of the first row, or null when there is no row or it is NULL.</summary>
        private object GetValue(string sql, params object[] values)
        {
            using (NpgsqlConnection connection = new NpgsqlConnection(ConnectionString))
            {
                connection.Open();
                object value = Command(connection, sql, values).ExecuteScalar();
                return value is DBNull ? null : value;
            }
        }

        private float GetFloat(string sql, params object[] values)
        {
            return Convert.ToSingle(GetValue(sql, values) ?? 0f);
        }

        private void Execute(string sql, params object[] values)
        {
            using (NpgsqlConnection connection = new NpgsqlConnection(ConnectionString))
            {
                connection.Open();
                Command(connection, sql, values).ExecuteNonQuery();
            }
        }
        #endregion
    }
}
