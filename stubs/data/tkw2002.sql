-- Stand-in for the tournament program's tournament list tkw2002.mdb, made as an SQLite file under
-- the same name (the format the OleDb stand-in opens). The tournament program itself is not
-- available here. Table as in shared/reference/sql.md section 6.1. Only tournament 1 has a
-- tournament file (tn-01.mdb). Build with: stubs/data/make-sample.sh <folder>

-- ===== tkw2002.mdb (opened by WS_Main.CmdApply_Click) =====
CREATE TABLE toernooi (
  toernooiID INTEGER PRIMARY KEY, -- 0..99; file name tn-<2 digits>.mdb
  Naam TEXT COLLATE NOCASE, -- may be NULL (row listed as 'Unknown ...')
  Start DATETIME, -- 'yyyy-MM-dd'; NOT NULL when Naam is set
  finale DATETIME -- 'yyyy-MM-dd'; NOT NULL when Naam is set
);

INSERT INTO toernooi (toernooiID, Naam, Start, finale) VALUES (1, 'Amsterdam Taekwondo Open 2026', '2026-12-15', '2026-12-16');
INSERT INTO toernooi (toernooiID, Naam, Start, finale) VALUES (2, 'Flanders Taekwondo Cup 2027', '2027-03-06', '2027-03-06');
INSERT INTO toernooi (toernooiID, Naam, Start, finale) VALUES (3, 'Rhein-Ruhr Open 2027', '2027-05-22', '2027-05-23');
