-- Schema of the empty default database track2000.mdb (a SQLite file on this build; the
-- installer makes it). Dates are stored as ISO text, read back as DateTime.
-- Columns are those the SQL in Config and InFocus3 uses. setupdata is read by position
-- (SELECT *: 0 folder, 1 storeid, 2 entryid), so its id comes last; project is read by
-- position too (SELECT *: proj_id, name, originator, ... completed).

CREATE TABLE setupdata (
    folder TEXT,
    storeid TEXT,
    entryid TEXT,
    setup_id INTEGER PRIMARY KEY AUTOINCREMENT
);

CREATE TABLE company (
    comp_id INTEGER PRIMARY KEY AUTOINCREMENT,
    name TEXT
);

CREATE TABLE project (
    proj_id INTEGER PRIMARY KEY AUTOINCREMENT,
    name TEXT,
    originator TEXT,
    status TEXT,
    turnover DOUBLE,
    opportunity INTEGER,
    description TEXT,
    startdate DATETIME,
    enddate DATETIME,
    completed INTEGER
);

CREATE TABLE email (
    mail_id INTEGER PRIMARY KEY AUTOINCREMENT,
    comp_id INTEGER,
    proj_id INTEGER DEFAULT 0,
    subject TEXT,
    sender TEXT,
    recipient TEXT,
    mail_date DATETIME,
    incoming INTEGER,
    entryid TEXT,
    orig_entryid TEXT
);

CREATE TABLE appointment (
    app_id INTEGER PRIMARY KEY AUTOINCREMENT,
    comp_id INTEGER,
    proj_id INTEGER DEFAULT 0,
    subject TEXT,
    creator TEXT,
    contact TEXT,
    start_date DATETIME,
    end_date DATETIME,
    entryid TEXT,
    orig_entryid TEXT
);

CREATE TABLE task (
    task_id INTEGER PRIMARY KEY AUTOINCREMENT,
    comp_id INTEGER,
    proj_id INTEGER DEFAULT 0,
    subject TEXT,
    owner TEXT,
    contact TEXT,
    start_date DATETIME,
    due_date DATETIME,
    entryid TEXT,
    orig_entryid TEXT
);

CREATE TABLE notitie (
    note_id INTEGER PRIMARY KEY AUTOINCREMENT,
    comp_id INTEGER,
    proj_id INTEGER DEFAULT 0,
    creator TEXT,
    note_text TEXT,
    note_date DATETIME
);

CREATE TABLE document (
    doc_id INTEGER PRIMARY KEY AUTOINCREMENT,
    comp_id INTEGER,
    proj_id INTEGER,
    author TEXT,
    contact TEXT,
    title TEXT,
    location TEXT,
    doc_date DATETIME,
    type TEXT
);
