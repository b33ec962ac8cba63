-- Printer data of PrinterController, an SQLite file at
-- <CommonApplicationData>\IxviLor\IxviLorWebApp\MMRestDB, created from this file by the self-host Main when missing.
CREATE TABLE IF NOT EXISTS MMPrinter (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name TEXT,
    IPAddress TEXT,
    Description TEXT
);
CREATE TABLE IF NOT EXISTS MMMedia (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name TEXT,
    Width INTEGER,
    Height INTEGER,
    Description TEXT
);
CREATE TABLE IF NOT EXISTS MMLabel (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Name TEXT,
    Width REAL,
    Height REAL,
    Description TEXT,
    LabelZPL TEXT,
    DPI INTEGER,
    ItemIDPresent TEXT, LocationIDPresent TEXT, BinIDPresent TEXT, SLNoPresent TEXT, JobIDPresent TEXT,
    BOMREVPresent TEXT, MOIDPresent TEXT, WOIDPresent TEXT, SupplierNoPresent TEXT, ExpPresent TEXT,
    RecvdPresent TEXT, LineNoPresent TEXT, RoutePresent TEXT, POIDPresent TEXT, ItemDescPresent TEXT,
    ItemPickSeqPresent TEXT, ItemLocPickSeqPresent TEXT
);
