-- ConfGeneral.mdb: the workstation settings. The start command adds the active row (ok = -1),
-- whose Disco & WinDir & ".mdb" is the main database.
CREATE TABLE ConfPuesto (ok INTEGER, Disco TEXT, WinDir TEXT, licencia TEXT);
