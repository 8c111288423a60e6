-- PELLERIACom database, version 1: every table and view the program reads and writes.
-- Run by ZENMEFEN.Data.DBUpgrade (MainModule.UpgradeDB); the last statement stores the version.

-- Version rows read by DBUpgrade.GetStandardDBVersion (MAX(VersioneDB)).
CREATE TABLE DBUpgrades (
    VersioneDB INTEGER NOT NULL PRIMARY KEY
);

-- Settings (DB.GetConfig/SetConfig); every key has a default in the code, so no rows are needed.
CREATE TABLE Config (
    Name  TEXT NOT NULL PRIMARY KEY,  -- key of SetConfig's INSERT OR REPLACE
    Value TEXT
);

-- Terminals (DB.LoadTerms/SaveTerm, DBTermInfo).
CREATE TABLE Devices (
    ID                 INTEGER PRIMARY KEY AUTOINCREMENT,
    URI                TEXT NOT NULL UNIQUE,  -- SaveTerm finds a new row again by URI
    Name               TEXT,
    Code               TEXT,
    Active             BOOLEAN NOT NULL DEFAULT 1,
    Pin                INTEGER,
    Model              TEXT,
    SerialNumber       TEXT,
    Platform           TEXT,
    UsercodeMaxLen     INTEGER,
    ExportFilename     TEXT,              -- NULL = no export
    ExportRecordFormat TEXT,
    PushCommands       TEXT,
    MACAddress         TEXT,
    DiscardTimbs       BOOLEAN NOT NULL DEFAULT 0,
    DebugMode          BOOLEAN NOT NULL DEFAULT 0,
    LastOnline         DATETIME,          -- push terminals (TermInfoPanel)
    IsPush             BOOLEAN GENERATED ALWAYS AS (URI LIKE 'PUSH://%') VIRTUAL
);

-- User groups; TermIDs is "ALL" or a comma list of Devices.ID.
CREATE TABLE UsersGroups (
    ID      INTEGER PRIMARY KEY AUTOINCREMENT,
    Code    TEXT NOT NULL UNIQUE,
    Name    TEXT,
    TermIDs TEXT
);

-- Employees (DB.GetUserFromDR/SaveUser).
CREATE TABLE Users (
    ID                INTEGER PRIMARY KEY AUTOINCREMENT,
    Active            BOOLEAN NOT NULL DEFAULT 1,
    Code              TEXT NOT NULL,
    Name              TEXT NOT NULL DEFAULT '',
    Surname           TEXT NOT NULL DEFAULT '',
    RFID              INTEGER,
    Password          TEXT,
    UserType          INTEGER NOT NULL DEFAULT 0,
    ExportCode        TEXT,
    DateModified      DATETIME,
    EncryptedPassword TEXT,
    PermissionMask    INTEGER,            -- NULL reads as 65535
    WebLastAccess     DATETIME,
    WebLastAccessIP   TEXT,
    [Group]           INTEGER,            -- UsersGroups.ID; NULL or 0 = none
    Picture           BLOB
);
CREATE INDEX IX_Users_Code ON Users (Code);

CREATE TABLE Fingerprints (
    ID          INTEGER PRIMARY KEY AUTOINCREMENT,
    User        INTEGER NOT NULL,
    FingerIndex INTEGER NOT NULL,
    Data        BLOB NOT NULL
);
CREATE INDEX IX_Fingerprints_User ON Fingerprints (User);

CREATE TABLE UsersDevices (
    User   INTEGER NOT NULL,
    Device INTEGER NOT NULL,
    PRIMARY KEY (User, Device)
);

CREATE TABLE DownloadBatches (
    ID          INTEGER PRIMARY KEY AUTOINCREMENT,
    DateTime    DATETIME NOT NULL,
    IsAuto      BOOLEAN NOT NULL DEFAULT 0,
    Description TEXT NOT NULL DEFAULT '',
    OKDevices   TEXT,
    KODevices   TEXT,
    TimbCount   INTEGER NOT NULL DEFAULT 0
);

-- Punches. User 0 with UserCode set = punch of an unknown code.
CREATE TABLE Timbs (
    ID            INTEGER PRIMARY KEY AUTOINCREMENT,
    Device        INTEGER,
    DateTime      DATETIME NOT NULL,
    User          INTEGER NOT NULL DEFAULT 0,
    UserCode      TEXT,
    FunctionKey   INTEGER,
    Source        INTEGER,
    WorkCode      INTEGER NOT NULL DEFAULT 0,
    ReceiveDate   DATETIME NOT NULL,
    Exported      BOOLEAN NOT NULL DEFAULT 0,
    DownloadBatch INTEGER,
    Direction     TEXT,                   -- 'I', 'O' or NULL
    RefDate       DATE
);
-- The key InsertTimb's INSERT OR IGNORE relies on: the same punch read twice is skipped.
CREATE UNIQUE INDEX UX_Timbs_Punch ON Timbs (Device, User, IFNULL(UserCode, ''), DateTime);
CREATE INDEX IX_Timbs_User_DateTime ON Timbs (User, DateTime);
CREATE INDEX IX_Timbs_DateTime ON Timbs (DateTime);

-- Manual corrections; OriginalID = Timbs.ID changed or deleted, 0 = added punch.
CREATE TABLE TimbEdits (
    ID           INTEGER PRIMARY KEY AUTOINCREMENT,
    OriginalID   INTEGER NOT NULL DEFAULT 0,
    Operation    TEXT NOT NULL,           -- 'C' change, 'D' delete
    DateTime     DATETIME NOT NULL,
    User         INTEGER NOT NULL,
    FunctionKey  INTEGER,
    EditDateTime DATETIME NOT NULL,
    Device       INTEGER
);
-- InsertTimbEdit's INSERT OR REPLACE: one correction per original punch.
CREATE UNIQUE INDEX UX_TimbEdits_Original ON TimbEdits (OriginalID) WHERE OriginalID > 0;
CREATE INDEX IX_TimbEdits_User_DateTime ON TimbEdits (User, DateTime);

CREATE TABLE Workcodes (
    Code        INTEGER NOT NULL PRIMARY KEY,
    Description TEXT NOT NULL DEFAULT '',
    Active      BOOLEAN NOT NULL DEFAULT 1
);

-- Changes queued for push terminals (INSERT OR REPLACE: the latest change per key wins).
CREATE TABLE DipChanges (
    TermID  INTEGER NOT NULL,
    DipID   INTEGER NOT NULL,
    DipCode TEXT,
    Change  TEXT NOT NULL,                -- 'U' update, 'D' delete
    PRIMARY KEY (TermID, DipID)
);
CREATE TABLE FPChanges (
    FPID        INTEGER NOT NULL,
    UserCode    TEXT,
    FingerIndex INTEGER,
    DeviceID    INTEGER NOT NULL,
    Change      TEXT NOT NULL,
    PRIMARY KEY (FPID, DeviceID)
);

-- Punch list of TimbsPanel; UserTableCode NULL marks a punch of no known user.
CREATE VIEW TimbsView AS
SELECT T.ID AS ID, T.DateTime AS DateTime, T.User AS UserID, U.Code AS UserTableCode, T.UserCode AS UserCode,
       CASE WHEN U.ID IS NULL THEN NULL ELSE TRIM(U.Surname || ' ' || U.Name) END AS UserName,
       U.[Group] AS [Group], T.FunctionKey AS FunctionKey, T.WorkCode AS Workcode, T.Device AS DeviceID,
       D.Name AS DeviceName, T.Source AS Source, T.DownloadBatch AS DownloadBatchID,
       B.DateTime AS DownloadBatchDateTime, B.IsAuto AS DownloadBatchIsAuto, T.Exported AS Exported,
       T.ReceiveDate AS ReceiveDate, T.Direction AS Direction, T.RefDate AS RefDate
FROM Timbs T
LEFT JOIN Users U ON U.ID = T.User
LEFT JOIN Devices D ON D.ID = T.Device
LEFT JOIN DownloadBatches B ON B.ID = T.DownloadBatch;

-- Months that can be archived (Archive.GetDatabaseMonths): Month is "YYYY-MM".
CREATE VIEW TimbsPerMonth AS
SELECT strftime('%Y-%m', DateTime) AS Month, COUNT(*) AS TimbsCount
FROM Timbs GROUP BY strftime('%Y-%m', DateTime);

CREATE VIEW NewTimbEditsPerMonth AS
SELECT strftime('%Y-%m', DateTime) AS Month, COUNT(*) AS TimbsCount
FROM TimbEdits WHERE OriginalID = 0 GROUP BY strftime('%Y-%m', DateTime);

INSERT INTO DBUpgrades (VersioneDB) VALUES (1);
