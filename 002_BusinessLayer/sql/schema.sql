-- The tables that BusinessLayer reads and writes, and the single settings rows it reads as Rows[0].
CREATE TABLE tblContacts (
    fldContactID serial PRIMARY KEY,
    fldCompanyName text NOT NULL,
    fldBillingTierID integer,
    fldBillingMultiplier real NOT NULL DEFAULT 0
);

CREATE TABLE tblProjects (
    fldProjectID serial PRIMARY KEY,
    fldContactID integer NOT NULL,
    fldProjectYear integer NOT NULL,
    fldLongDesc text NOT NULL
);

CREATE TABLE tblWorkCodes (
    fldWorkCodeID serial PRIMARY KEY,
    fldWorkCodeNumeric text,
    fldWorkCodeDesc text NOT NULL,
    fldWorkCodeRate real NOT NULL DEFAULT 0
);

CREATE TABLE tblProjectRates (
    fldProjectID integer NOT NULL,
    fldWorkCodeID integer NOT NULL,
    fldRate real NOT NULL
);

CREATE TABLE tblBillingTierRates (
    fldBillingTierID integer NOT NULL,
    fldWorkCodeID integer NOT NULL,
    fldRate real NOT NULL
);

CREATE TABLE tblInvoiceCodes (
    fldInvoiceCodeID serial PRIMARY KEY,
    fldContactID integer NOT NULL,
    fldProjectID integer,
    fldWorkCodeID integer NOT NULL
);

CREATE TABLE tblFileTypes (
    fldFileTypeID serial PRIMARY KEY,
    fldFileTypeDescription text NOT NULL
);

CREATE TABLE tblEmployees (
    fldEmployeeID serial PRIMARY KEY,
    fldFirstName text NOT NULL,
    fldLastName text NOT NULL,
    fldLogin text UNIQUE,
    fldMessengerLoggedIn boolean NOT NULL DEFAULT false
);

CREATE TABLE tblPayPeriodInfo (
    fldPayPeriodID integer NOT NULL,          -- 1 weekly, 2 biweekly, 3 semimonthly, 4 monthly
    fldPeriodEndingWeekDay integer NOT NULL,  -- 0 Sunday to 6 Saturday
    fldPayrollEndDate date,
    fldPeriod1stBegin integer,
    fldPeriod2ndBegin integer
);
INSERT INTO tblPayPeriodInfo VALUES (1, 5, NULL, 1, 16);

CREATE TABLE tblTimeCards (
    fldTimeCardID serial PRIMARY KEY,
    fldEmployeeID integer,
    fldContactID integer NOT NULL,
    fldNote text,
    fldStartTime timestamp NOT NULL,
    fldEndTime timestamp NOT NULL,
    fldProjectID integer,
    fldWorkCodeID integer NOT NULL,
    fldTotalTime real NOT NULL,
    fldDate date NOT NULL,
    fldRate real NOT NULL,
    fldBillable boolean NOT NULL,
    fldInvoiceCodeID integer NOT NULL,
    fldBillableTime real NOT NULL,
    fldPayPeriodEnd date NOT NULL
);

CREATE TABLE tblDocumentSettings (
    fldDocumentManageFoldersPath text NOT NULL,            -- root folder, ending in a backslash
    fldDocumentManageFoldersSelection integer NOT NULL,    -- 1 client, 2 client\project, 3 client\year\project
    fldDocManageFileType boolean NOT NULL                  -- true files under a subfolder of the file type
);
INSERT INTO tblDocumentSettings VALUES ('OTP Documents\', 3, true);

CREATE TABLE tblDocuments (
    fldDocumentID serial PRIMARY KEY,
    fldContactID integer NOT NULL,
    fldDocumentLink text NOT NULL,
    fldNote text,
    fldProjectID integer,
    fldDocumentType text NOT NULL,
    fldDateCreated date NOT NULL,
    fldDateModified date NOT NULL,
    fldFileTypeID integer,
    fldFileName text NOT NULL,
    fldExtension text NOT NULL,
    fldPath text NOT NULL,
    fldYear integer
);
