-- The tables and columns of the shop database that TalvoZo reads (plain T-SQL that SQLite also takes).
CREATE TABLE FormatMaster (
    FormatID INT NOT NULL PRIMARY KEY,
    FormatType NVARCHAR(50) NOT NULL
);

CREATE TABLE OPOSMaster (
    OPOSId INT NOT NULL PRIMARY KEY,
    OPOSName NVARCHAR(50) NOT NULL,
    DriverType INT NOT NULL DEFAULT 211,
    DevicePort INT NOT NULL DEFAULT 0,
    PrintFormat INT NOT NULL DEFAULT 284,
    PNoOfCols INT NOT NULL DEFAULT 40,
    PCutPaperAfterPrint BIT NOT NULL DEFAULT 0,
    OpenDrawer INT NOT NULL DEFAULT 58,
    PrintLogo INT NOT NULL DEFAULT 0,
    NumberOfCopy INT NOT NULL DEFAULT 1,
    PNoOfLinesAfterPrint INT NOT NULL DEFAULT 0,
    LDDisplayMode NVARCHAR(50) NOT NULL DEFAULT '',
    LDBlinkRate INT NOT NULL DEFAULT 0,
    LDNoOfLine INT NOT NULL DEFAULT 0,
    LDNoOfCharacter INT NOT NULL DEFAULT 0,
    HTMLCSSSTyle NVARCHAR(4000) NOT NULL DEFAULT ''
);

CREATE TABLE BarcodePrinterMaster (
    BCPrinterID INT NOT NULL PRIMARY KEY,
    BCPrinterName NVARCHAR(50) NOT NULL,
    PortID INT NOT NULL,
    StationID INT NOT NULL,
    isFixed BIT NOT NULL DEFAULT 0
);

CREATE TABLE StationMaster (
    StationID INT NOT NULL PRIMARY KEY,
    StationName NVARCHAR(50) NOT NULL,
    CashDrawer INT NULL,
    BCPrinterID INT NULL
);

CREATE TABLE Server (
    ServerName NVARCHAR(50) NOT NULL
);
