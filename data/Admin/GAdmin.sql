-- GAdmin database (GCurrentPath\Admin\GAdmin.mdb, DSN GAdmin): the admin login (one row of
-- Config) and the seasons (Status 1 preparing, 2 current, 3 closed; Path: the folder that holds
-- the season's folder <Code> once it is not the current one).
CREATE TABLE Config (
    Administrator TEXT,
    Password TEXT
);
CREATE TABLE Season (
    Code TEXT PRIMARY KEY,
    Label TEXT,
    StartDate DATETIME,
    EndDate DATETIME,
    Path TEXT,
    Zipped BOOLEAN,
    Status INTEGER
);
INSERT INTO Config (Administrator, Password) VALUES ('admin', '');
INSERT INTO Season (Code, Label, StartDate, EndDate, Path, Zipped, Status) VALUES ('S1', 'Season', '2025-12-01 00:00:00', '2026-04-30 23:59:59', '', 0, 2);
