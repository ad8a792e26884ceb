-- Stand-in for the tournament program's per-tournament database tn-01.mdb (tournament 1), made as an
-- SQLite file under the same name (the format the OleDb stand-in opens). The tournament program
-- itself is not available here. Tables and columns as in shared/reference/sql.md section 6; sample
-- data following section 7. Build with: stubs/data/make-sample.sh <folder>

-- ===== tn-XX.mdb (XX = toernooiID, 2 digits; opened by WS_Main.cmbToernooi_SelectedIndexChanged and cmdStartComm_Click) =====
CREATE TABLE toernooiTKW ( -- exactly one row; only the first row is ever read
  Naam TEXT COLLATE NOCASE,
  organisator TEXT COLLATE NOCASE,
  GUID_Toernooi TEXT COLLATE NOCASE,
  Start DATETIME NOT NULL,
  finale DATETIME NOT NULL,
  banen INTEGER NOT NULL, -- number of courts (1..12)
  Veldaanduiding INTEGER NOT NULL DEFAULT 0, -- 1 = courts shown as letters
  WT_Toernooitype INTEGER NOT NULL DEFAULT 0, -- -1 unset, 0 Kyorugi, 4 Para
  catgroep1 TEXT, -- '/01/03/...' two-digit leeftijdcategorien ids
  catgroep2 TEXT,
  catgroep3 TEXT,
  catgroep4 TEXT,
  Daedoconnection BOOLEAN NOT NULL DEFAULT 0,
  PSSWTProtocolDaedo BOOLEAN NOT NULL DEFAULT 0,
  KPPconnection BOOLEAN NOT NULL DEFAULT 0,
  PSSWTProtocolKPP BOOLEAN NOT NULL DEFAULT 0,
  VRQuota INTEGER NOT NULL DEFAULT 1,
  taal INTEGER DEFAULT 1, -- only modRondeNaam.maak_ronde_naam (never called)
  land INTEGER -- only modWTProtocol (never called); joins landen.landcode
);

CREATE TABLE dagen (
  datum DATETIME NOT NULL -- one row per tournament day, 'yyyy-MM-dd'
);

CREATE TABLE banen ( -- one row per court
  baan INTEGER PRIMARY KEY,
  EBP INTEGER NOT NULL DEFAULT 0, -- 3 = Daedo, 5 = KP&P
  DaedoGEN INTEGER NOT NULL DEFAULT 1, -- 1 or 2
  currentmatch TEXT COLLATE NOCASE, -- written: speeltijd code
  currentmatchdate DATETIME -- written: now()
);

CREATE TABLE leeftijdcategorien (
  id INTEGER PRIMARY KEY, -- 1..15 are queried by WS_Main.maak_catgroepen
  omschrijving TEXT COLLATE NOCASE NOT NULL, -- 'Children','Cadets','Juniors','Seniors',... 
  actief BOOLEAN NOT NULL DEFAULT 1,
  measurement INTEGER NOT NULL DEFAULT 0 -- 0 = kg, 1 = cm (table inferred, see 3.5)
);

CREATE TABLE lftcatklasserondes (
  id INTEGER PRIMARY KEY,
  lftcat INTEGER NOT NULL, -- = leeftijdcategorien.id = poule_indeling.leeftijdcategorie + 1
  klasse INTEGER NOT NULL, -- = poule_indeling.klasse + 1
  rondes INTEGER NOT NULL,
  tijd INTEGER NOT NULL, -- units of 15 s (8 = 2:00)
  rondeshalvefinale INTEGER NOT NULL,
  tijdhalvefinale INTEGER NOT NULL,
  rondesfinale INTEGER NOT NULL,
  tijdfinale INTEGER NOT NULL,
  pauze INTEGER NOT NULL,
  blessure INTEGER NOT NULL,
  Maxpenalties INTEGER NOT NULL DEFAULT 5, -- 0 is rejected
  GDPenabled BOOLEAN NOT NULL DEFAULT 1,
  tijdGDP INTEGER NOT NULL DEFAULT 4,
  PTG INTEGER, -- NULL allowed only for regular rounds
  UsePTG_SFF INTEGER, -- 1 = use PTG in SF/F; NOT a BOOLEAN (code tests = 1)
  rules INTEGER, -- NULL/0 = CONVENTIONAL, other = BESTOF3
  GUID_lftklasserondes TEXT COLLATE NOCASE,
  GUID_lftklasserondesHF TEXT COLLATE NOCASE,
  GUID_lftklasserondesF TEXT COLLATE NOCASE
);

CREATE TABLE speelklasse ( -- weight classes; table of the Daedo/KPP columns inferred
  speelklasseid INTEGER PRIMARY KEY,
  Daedovest INTEGER,
  daedobody INTEGER,
  daedohead INTEGER,
  Daedovest2 INTEGER,
  daedobody2 INTEGER,
  daedohead2 INTEGER,
  KPPVest INTEGER,
  KPPBody INTEGER,
  KPPHead INTEGER
);

CREATE TABLE poule_indeling ( -- one row per pool / event
  pouledln INTEGER PRIMARY KEY, -- also suffix of [deelnemers-N] and [schema-N]
  naam TEXT COLLATE NOCASE, -- text after the last space is the weight label, e.g. 'Cadets -45'
  fullname TEXT COLLATE NOCASE, -- searched with instr(fullname,'-45Kg')
  wtfname TEXT COLLATE NOCASE, -- table inferred
  geslacht INTEGER NOT NULL DEFAULT 0, -- 0 male
  leeftijdcategorie INTEGER NOT NULL, -- = leeftijdcategorien.id - 1
  klasse INTEGER NOT NULL, -- = lftcatklasserondes.klasse - 1
  gewichtsklasse INTEGER, -- -> speelklasse.speelklasseid
  pouletype INTEGER NOT NULL DEFAULT 0, -- 0 elimination, 1 = 'F'/pool; table inferred
  GUID_poule TEXT COLLATE NOCASE
);

CREATE TABLE landen (
  landcode INTEGER PRIMARY KEY, -- join key only (type free, must match verenigingen.landcode)
  afkorting TEXT COLLATE NOCASE NOT NULL,-- IOC code, also flag key and = toernooideelnemers.nationaliteit
  landnaam TEXT COLLATE NOCASE
);

CREATE TABLE verenigingen (
  verenigingsnummer INTEGER PRIMARY KEY,
  naam TEXT COLLATE NOCASE NOT NULL,
  landcode INTEGER -- -> landen.landcode
);

CREATE TABLE toernooideelnemers (
  startnummer INTEGER PRIMARY KEY,
  naam TEXT COLLATE NOCASE NOT NULL, -- family name
  roepnaam TEXT COLLATE NOCASE NOT NULL, -- given name
  naam_in_toernooi TEXT COLLATE NOCASE NOT NULL,
  GAL TEXT COLLATE NOCASE, -- e.g. 'NED-1234' (needs a '-', >= 4 chars)
  nationaliteit TEXT COLLATE NOCASE, -- = landen.afkorting
  geslacht INTEGER NOT NULL DEFAULT 0, -- 0 male
  geboortedatum DATETIME,
  verenigingsnummer INTEGER, -- -> verenigingen
  onderdeel_1 INTEGER, -- -> poule_indeling.pouledln
  wtfrankingorder INTEGER
);

CREATE TABLE foto_officials (
  id INTEGER PRIMARY KEY,
  officialnaam TEXT COLLATE NOCASE NOT NULL,
  GOL TEXT COLLATE NOCASE,
  functie INTEGER, -- 14 = coach
  verenigingsnummer INTEGER
);

CREATE TABLE official_data (
  GOL TEXT COLLATE NOCASE,
  verenigingsnummer INTEGER
);

CREATE TABLE toernooiindex ( -- one row per match
  volgnummer INTEGER PRIMARY KEY,
  categorie TEXT COLLATE NOCASE NOT NULL, -- '1'..'4' = category group (cmbCategorie index + 1)
  speeldatum DATETIME NOT NULL, -- 'yyyy-MM-dd'
  speeltijd TEXT COLLATE NOCASE NOT NULL, -- 'CC:NN' or 'CCxNN' (CC court, NN match, x sub-slot letter)
  speelveld INTEGER NOT NULL, -- court = first two chars of speeltijd
  dln INTEGER NOT NULL, -- -> poule_indeling.pouledln
  rondenaam TEXT COLLATE NOCASE NOT NULL, -- R1..R5, KF, HF, F, 34, ...
  speler1 INTEGER NOT NULL DEFAULT 0, -- startnummer, 0 = not yet known
  speler2 INTEGER NOT NULL DEFAULT 0,
  winnaar TEXT COLLATE NOCASE NOT NULL DEFAULT '0', -- '1' blue/home, '2' red/away
  uitslag TEXT COLLATE NOCASE NOT NULL DEFAULT '00-00', -- chars 1-2 home, 4-5 away
  wintype TEXT COLLATE NOCASE NOT NULL DEFAULT '',
  partijstart TEXT COLLATE NOCASE, -- 'HH:mm' or NULL
  origfightno TEXT COLLATE NOCASE,
  call1 BOOLEAN NOT NULL DEFAULT 0,
  call2 BOOLEAN NOT NULL DEFAULT 0,
  itemdata TEXT, -- selected, never read
  FinalResultAt TEXT COLLATE NOCASE -- written only
);

CREATE TABLE toernooiindexPSS (
  volgnummer INTEGER PRIMARY KEY,
  matchid TEXT COLLATE NOCASE,
  Wintype TEXT COLLATE NOCASE,
  PointsBlue INTEGER NOT NULL DEFAULT 0,
  PointsRed INTEGER NOT NULL DEFAULT 0,
  WarningsBlue INTEGER,
  WarningsRed INTEGER,
  FinalResultAt TEXT COLLATE NOCASE,
  wintyperound1 TEXT COLLATE NOCASE,
  intermediate1Blue INTEGER,
  intermediate1Red INTEGER,
  Warnings1Blue INTEGER NOT NULL DEFAULT 0,
  Warnings1Red INTEGER NOT NULL DEFAULT 0,
  Wintype1Blue TEXT COLLATE NOCASE,
  Wintype1Red TEXT COLLATE NOCASE,
  punch1Blue INTEGER NOT NULL DEFAULT 0,
  punch1Red INTEGER NOT NULL DEFAULT 0,
  body1Blue INTEGER NOT NULL DEFAULT 0,
  body1Red INTEGER NOT NULL DEFAULT 0,
  tbody1Blue INTEGER NOT NULL DEFAULT 0,
  tbody1Red INTEGER NOT NULL DEFAULT 0,
  head1Blue INTEGER NOT NULL DEFAULT 0,
  head1Red INTEGER NOT NULL DEFAULT 0,
  thead1Blue INTEGER NOT NULL DEFAULT 0,
  thead1Red INTEGER NOT NULL DEFAULT 0,
  VideoReplayRequested1Blue INTEGER NOT NULL DEFAULT 0,
  VideoReplayRequested1Red INTEGER NOT NULL DEFAULT 0,
  VideoReplayAccepted1Blue INTEGER NOT NULL DEFAULT 0,
  VideoReplayAccepted1Red INTEGER NOT NULL DEFAULT 0,
  VideoReplayRejected1Blue INTEGER NOT NULL DEFAULT 0,
  VideoReplayRejected1Red INTEGER NOT NULL DEFAULT 0,
  wintyperound2 TEXT COLLATE NOCASE,
  intermediate2Blue INTEGER,
  intermediate2Red INTEGER,
  Warnings2Blue INTEGER NOT NULL DEFAULT 0,
  Warnings2Red INTEGER NOT NULL DEFAULT 0,
  Wintype2Blue TEXT COLLATE NOCASE,
  Wintype2Red TEXT COLLATE NOCASE,
  punch2Blue INTEGER NOT NULL DEFAULT 0,
  punch2Red INTEGER NOT NULL DEFAULT 0,
  body2Blue INTEGER NOT NULL DEFAULT 0,
  body2Red INTEGER NOT NULL DEFAULT 0,
  tbody2Blue INTEGER NOT NULL DEFAULT 0,
  tbody2Red INTEGER NOT NULL DEFAULT 0,
  head2Blue INTEGER NOT NULL DEFAULT 0,
  head2Red INTEGER NOT NULL DEFAULT 0,
  thead2Blue INTEGER NOT NULL DEFAULT 0,
  thead2Red INTEGER NOT NULL DEFAULT 0,
  VideoReplayRequested2Blue INTEGER NOT NULL DEFAULT 0,
  VideoReplayRequested2Red INTEGER NOT NULL DEFAULT 0,
  VideoReplayAccepted2Blue INTEGER NOT NULL DEFAULT 0,
  VideoReplayAccepted2Red INTEGER NOT NULL DEFAULT 0,
  VideoReplayRejected2Blue INTEGER NOT NULL DEFAULT 0,
  VideoReplayRejected2Red INTEGER NOT NULL DEFAULT 0,
  wintyperound3 TEXT COLLATE NOCASE,
  intermediate3Blue INTEGER,
  intermediate3Red INTEGER,
  Warnings3Blue INTEGER NOT NULL DEFAULT 0,
  Warnings3Red INTEGER NOT NULL DEFAULT 0,
  Wintype3Blue TEXT COLLATE NOCASE,
  Wintype3Red TEXT COLLATE NOCASE,
  punch3Blue INTEGER NOT NULL DEFAULT 0,
  punch3Red INTEGER NOT NULL DEFAULT 0,
  body3Blue INTEGER NOT NULL DEFAULT 0,
  body3Red INTEGER NOT NULL DEFAULT 0,
  tbody3Blue INTEGER NOT NULL DEFAULT 0,
  tbody3Red INTEGER NOT NULL DEFAULT 0,
  head3Blue INTEGER NOT NULL DEFAULT 0,
  head3Red INTEGER NOT NULL DEFAULT 0,
  thead3Blue INTEGER NOT NULL DEFAULT 0,
  thead3Red INTEGER NOT NULL DEFAULT 0,
  VideoReplayRequested3Blue INTEGER NOT NULL DEFAULT 0,
  VideoReplayRequested3Red INTEGER NOT NULL DEFAULT 0,
  VideoReplayAccepted3Blue INTEGER NOT NULL DEFAULT 0,
  VideoReplayAccepted3Red INTEGER NOT NULL DEFAULT 0,
  VideoReplayRejected3Blue INTEGER NOT NULL DEFAULT 0,
  VideoReplayRejected3Red INTEGER NOT NULL DEFAULT 0
);
-- optional round-4 (golden point) columns, only needed if the scoring system sends round 4: the round-3 set again with 4,
-- each added with ALTER TABLE toernooiindexPSS ADD COLUMN …: wintyperound4, Wintype4Blue, Wintype4Red TEXT COLLATE NOCASE;
-- intermediate4Blue, intermediate4Red INTEGER; Warnings4*, punch4*, body4*, tbody4*, head4*, thead4*, VideoReplayRequested4*,
-- VideoReplayAccepted4*, VideoReplayRejected4* (* = Blue, Red) INTEGER NOT NULL DEFAULT 0.

CREATE TABLE PSS_Acties ( -- insert-only log of scoring actions
  volgnummer INTEGER,
  actie TEXT COLLATE NOCASE,
  positie INTEGER,
  ronde INTEGER,
  rondetijd TEXT COLLATE NOCASE, -- 'mm:ss' (zero-padded to 5 chars)
  scoreblauw INTEGER,
  scorerood INTEGER,
  penaltiesblauw INTEGER,
  penaltiesrood INTEGER,
  hitlevel INTEGER,
  description TEXT COLLATE NOCASE
);

-- one pair per pool (N = poule_indeling.pouledln), needed for every pool that has matches
-- or competitors (onderdeel_1):
CREATE TABLE [deelnemers-1] (
  startnummer INTEGER NOT NULL, -- every competitor with onderdeel_1 = N needs a row
  plaatsing INTEGER NOT NULL DEFAULT 99, -- seed, 99 = unseeded
  gewichtok BOOLEAN NOT NULL DEFAULT 1 -- table inferred (could be toernooideelnemers)
);
CREATE TABLE [schema-1] (
  rondenummer INTEGER NOT NULL,
  speler1 TEXT COLLATE NOCASE, -- draw slot code; 'D...' counted in round 1
  speler2 TEXT COLLATE NOCASE
);
CREATE TABLE [deelnemers-2] (
  startnummer INTEGER NOT NULL, -- every competitor with onderdeel_1 = N needs a row
  plaatsing INTEGER NOT NULL DEFAULT 99, -- seed, 99 = unseeded
  gewichtok BOOLEAN NOT NULL DEFAULT 1 -- table inferred (could be toernooideelnemers)
);
CREATE TABLE [schema-2] (
  rondenummer INTEGER NOT NULL,
  speler1 TEXT COLLATE NOCASE, -- draw slot code; 'D...' counted in round 1
  speler2 TEXT COLLATE NOCASE
);
CREATE TABLE [deelnemers-3] (
  startnummer INTEGER NOT NULL, -- every competitor with onderdeel_1 = N needs a row
  plaatsing INTEGER NOT NULL DEFAULT 99, -- seed, 99 = unseeded
  gewichtok BOOLEAN NOT NULL DEFAULT 1 -- table inferred (could be toernooideelnemers)
);
CREATE TABLE [schema-3] (
  rondenummer INTEGER NOT NULL,
  speler1 TEXT COLLATE NOCASE, -- draw slot code; 'D...' counted in round 1
  speler2 TEXT COLLATE NOCASE
);
CREATE TABLE [deelnemers-4] (
  startnummer INTEGER NOT NULL, -- every competitor with onderdeel_1 = N needs a row
  plaatsing INTEGER NOT NULL DEFAULT 99, -- seed, 99 = unseeded
  gewichtok BOOLEAN NOT NULL DEFAULT 1 -- table inferred (could be toernooideelnemers)
);
CREATE TABLE [schema-4] (
  rondenummer INTEGER NOT NULL,
  speler1 TEXT COLLATE NOCASE, -- draw slot code; 'D...' counted in round 1
  speler2 TEXT COLLATE NOCASE
);

-- ===================================================================================
-- Sample data: "Amsterdam Taekwondo Open 2026" (toernooiID 1), Tuesday 2026-12-15 and
-- Wednesday 2026-12-16, two courts. The snapshot is taken during day 1: a few matches
-- are finished, the rest are still to be fought. Booleans are stored 1/0 and date-only
-- values as 'yyyy-MM-dd'.
-- ===================================================================================

INSERT INTO toernooiTKW (Naam, organisator, GUID_Toernooi, Start, finale, banen, Veldaanduiding,
  WT_Toernooitype, catgroep1, catgroep2, catgroep3, catgroep4, Daedoconnection, PSSWTProtocolDaedo,
  KPPconnection, PSSWTProtocolKPP, VRQuota, taal, land)
VALUES ('Amsterdam Taekwondo Open 2026', 'Stichting Taekwondo Amsterdam',
  '2fd80582-79f1-485b-8d69-2b3158ef2cc2', '2026-12-15', '2026-12-16', 2, 0,
  0, '/03/04', '/05', NULL, NULL, 0, 0,
  0, 0, 1, 1, 1);

INSERT INTO dagen (datum) VALUES ('2026-12-15');
INSERT INTO dagen (datum) VALUES ('2026-12-16');

INSERT INTO banen (baan, EBP, DaedoGEN, currentmatch, currentmatchdate) VALUES (1, 0, 1, NULL, NULL);
INSERT INTO banen (baan, EBP, DaedoGEN, currentmatch, currentmatchdate) VALUES (2, 0, 1, NULL, NULL);

-- Age categories. Group 1 (catgroep1 '/03/04') = Cadets/Juniors, group 2 (catgroep2 '/05') = Seniors.
INSERT INTO leeftijdcategorien (id, omschrijving, actief, measurement) VALUES (1, 'Children', 0, 0);
INSERT INTO leeftijdcategorien (id, omschrijving, actief, measurement) VALUES (2, 'Kids', 0, 0);
INSERT INTO leeftijdcategorien (id, omschrijving, actief, measurement) VALUES (3, 'Cadets', 1, 0);
INSERT INTO leeftijdcategorien (id, omschrijving, actief, measurement) VALUES (4, 'Juniors', 1, 0);
INSERT INTO leeftijdcategorien (id, omschrijving, actief, measurement) VALUES (5, 'Seniors', 1, 0);
INSERT INTO leeftijdcategorien (id, omschrijving, actief, measurement) VALUES (6, 'Masters', 0, 0);

-- Round settings per (age category, class). tijd etc. in units of 15 s (6 = 1:30, 8 = 2:00, 4 = 1:00).
-- Cadets: conventional rules, PTG also in SF/F (UsePTG_SFF 1); Juniors: best of 3, UsePTG_SFF unset;
-- Seniors: best of 3, no PTG in SF/F (UsePTG_SFF 0 -> 99).
INSERT INTO lftcatklasserondes (id, lftcat, klasse, rondes, tijd, rondeshalvefinale, tijdhalvefinale,
  rondesfinale, tijdfinale, pauze, blessure, Maxpenalties, GDPenabled, tijdGDP, PTG, UsePTG_SFF, rules,
  GUID_lftklasserondes, GUID_lftklasserondesHF, GUID_lftklasserondesF)
VALUES (1, 3, 1, 3, 6, 3, 6, 3, 6, 4, 4, 10, 1, 4, 12, 1, 0,
  'fbfcaf9f-5f10-4700-8cee-3c4d6d59d6c7', 'dac6fb54-3b02-45d5-9b35-18abdcb3b9b7', '049c6c79-e63f-4e27-ab5c-27a403fc5c68');
INSERT INTO lftcatklasserondes (id, lftcat, klasse, rondes, tijd, rondeshalvefinale, tijdhalvefinale,
  rondesfinale, tijdfinale, pauze, blessure, Maxpenalties, GDPenabled, tijdGDP, PTG, UsePTG_SFF, rules,
  GUID_lftklasserondes, GUID_lftklasserondesHF, GUID_lftklasserondesF)
VALUES (2, 4, 1, 3, 8, 3, 8, 3, 8, 4, 4, 5, 1, 4, 12, NULL, 1,
  'b35d4a50-2da9-4456-b927-ba7a606b01d9', 'f4382646-c6eb-4c54-8ffe-233289fd70d4', '6221aad1-0dcd-4035-a027-b2567726375d');
INSERT INTO lftcatklasserondes (id, lftcat, klasse, rondes, tijd, rondeshalvefinale, tijdhalvefinale,
  rondesfinale, tijdfinale, pauze, blessure, Maxpenalties, GDPenabled, tijdGDP, PTG, UsePTG_SFF, rules,
  GUID_lftklasserondes, GUID_lftklasserondesHF, GUID_lftklasserondesF)
VALUES (3, 5, 1, 3, 8, 3, 8, 3, 8, 4, 4, 5, 1, 4, 12, 0, 1,
  'cba0d0cd-4f26-4d55-aaae-4de11c708bfc', 'f67421db-3cfb-4e7d-8fcc-5a3510e8edfa', 'db6e03d2-50bf-4c92-8220-6740e620b8ba');

-- Weight classes, one per pool, with Daedo GEN1/GEN2 and KP&P thresholds (unused while banen.EBP = 0).
INSERT INTO speelklasse (speelklasseid, Daedovest, daedobody, daedohead, Daedovest2, daedobody2, daedohead2, KPPVest, KPPBody, KPPHead)
VALUES (1, 2, 18, 8, 2, 20, 8, 2, 12, 3);
INSERT INTO speelklasse (speelklasseid, Daedovest, daedobody, daedohead, Daedovest2, daedobody2, daedohead2, KPPVest, KPPBody, KPPHead)
VALUES (2, 1, 16, 7, 1, 18, 7, 1, 11, 3);
INSERT INTO speelklasse (speelklasseid, Daedovest, daedobody, daedohead, Daedovest2, daedobody2, daedohead2, KPPVest, KPPBody, KPPHead)
VALUES (3, 3, 22, 10, 3, 24, 10, 3, 15, 4);
INSERT INTO speelklasse (speelklasseid, Daedovest, daedobody, daedohead, Daedovest2, daedobody2, daedohead2, KPPVest, KPPBody, KPPHead)
VALUES (4, 3, 21, 9, 3, 23, 9, 3, 14, 4);

-- Pools (events). leeftijdcategorie = leeftijdcategorien.id - 1, klasse = lftcatklasserondes.klasse - 1.
INSERT INTO poule_indeling (pouledln, naam, fullname, wtfname, geslacht, leeftijdcategorie, klasse, gewichtsklasse, pouletype, GUID_poule)
VALUES (1, 'Cadets Male -45', 'Cadets Male -45Kg', 'Cadet Male -45kg', 0, 2, 0, 1, 0, 'c5af95c1-3358-497e-8e70-d0d8a61f37d1');
INSERT INTO poule_indeling (pouledln, naam, fullname, wtfname, geslacht, leeftijdcategorie, klasse, gewichtsklasse, pouletype, GUID_poule)
VALUES (2, 'Cadets Female -44', 'Cadets Female -44Kg', 'Cadet Female -44kg', 1, 2, 0, 2, 0, '2da23506-d5ae-45c2-8b6b-f6dc8d1ad00b');
INSERT INTO poule_indeling (pouledln, naam, fullname, wtfname, geslacht, leeftijdcategorie, klasse, gewichtsklasse, pouletype, GUID_poule)
VALUES (3, 'Juniors Male -55', 'Juniors Male -55Kg', 'Junior Male -55kg', 0, 3, 0, 3, 0, '6a973a4a-d108-4999-8b3d-5970e4e0c88a');
INSERT INTO poule_indeling (pouledln, naam, fullname, wtfname, geslacht, leeftijdcategorie, klasse, gewichtsklasse, pouletype, GUID_poule)
VALUES (4, 'Seniors Female -57', 'Seniors Female -57Kg', 'Senior Female -57kg', 1, 4, 0, 4, 1, '22408ef4-8806-4a62-8b35-7eeb9446b15d');

-- Countries (afkorting = IOC code) and clubs.
INSERT INTO landen (landcode, afkorting, landnaam) VALUES (1, 'NED', 'Netherlands');
INSERT INTO landen (landcode, afkorting, landnaam) VALUES (2, 'BEL', 'Belgium');
INSERT INTO landen (landcode, afkorting, landnaam) VALUES (3, 'GER', 'Germany');
INSERT INTO landen (landcode, afkorting, landnaam) VALUES (4, 'FRA', 'France');
INSERT INTO landen (landcode, afkorting, landnaam) VALUES (5, 'ESP', 'Spain');
INSERT INTO landen (landcode, afkorting, landnaam) VALUES (6, 'GBR', 'Great Britain');
INSERT INTO landen (landcode, afkorting, landnaam) VALUES (7, 'DEN', 'Denmark');

INSERT INTO verenigingen (verenigingsnummer, naam, landcode) VALUES (1, 'Taekwondo Centrum Amsterdam', 1);
INSERT INTO verenigingen (verenigingsnummer, naam, landcode) VALUES (2, 'TKD Academie Eindhoven', 1);
INSERT INTO verenigingen (verenigingsnummer, naam, landcode) VALUES (3, 'Taekwondo Club Gent', 2);
INSERT INTO verenigingen (verenigingsnummer, naam, landcode) VALUES (4, 'TKD Team Dortmund', 3);
INSERT INTO verenigingen (verenigingsnummer, naam, landcode) VALUES (5, 'Club Taekwondo Lyon', 4);
INSERT INTO verenigingen (verenigingsnummer, naam, landcode) VALUES (6, 'Club Taekwondo Valencia', 5);
INSERT INTO verenigingen (verenigingsnummer, naam, landcode) VALUES (7, 'Leeds Taekwondo Academy', 6);

-- Competitors (onderdeel_1 = pool).
INSERT INTO toernooideelnemers (startnummer, naam, roepnaam, naam_in_toernooi, GAL, nationaliteit, geslacht, geboortedatum, verenigingsnummer, onderdeel_1, wtfrankingorder) VALUES
  (1,  'de Vries', 'Daan',   'Daan de Vries',  'NED-2341', 'NED', 0, '2012-03-14', 1, 1, 3),
  (2,  'Janssens', 'Lucas',  'Lucas Janssens', 'BEL-1187', 'BEL', 0, '2013-07-02', 3, 1, 5),
  (3,  'Schmidt',  'Jonas',  'Jonas Schmidt',  'GER-3055', 'GER', 0, '2012-11-21', 4, 1, NULL),
  (4,  'Martin',   'Hugo',   'Hugo Martin',    'FRA-4410', 'FRA', 0, '2013-01-09', 5, 1, NULL),
  (5,  'Bakker',   'Sem',    'Sem Bakker',     'NED-2378', 'NED', 0, '2012-05-30', 2, 1, NULL),
  (6,  'Visser',   'Emma',   'Emma Visser',    'NED-2402', 'NED', 1, '2013-02-17', 1, 2, 2),
  (7,  'Garcia',   'Lucia',  'Lucia Garcia',   'ESP-5120', 'ESP', 1, '2012-09-05', 6, 2, 4),
  (8,  'Peeters',  'Noor',   'Noor Peeters',   'BEL-1213', 'BEL', 1, '2013-04-23', 3, 2, NULL),
  (9,  'Taylor',   'Olivia', 'Olivia Taylor',  'GBR-6034', 'GBR', 1, '2012-12-11', 7, 2, NULL),
  (10, 'Smit',     'Milan',  'Milan Smit',     'NED-2290', 'NED', 0, '2010-06-08', 2, 3, 1),
  (11, 'Dubois',   'Louis',  'Louis Dubois',   'FRA-4388', 'FRA', 0, '2009-10-14', 5, 3, 6),
  (12, 'Weber',    'Felix',  'Felix Weber',    'GER-3021', 'GER', 0, '2010-01-27', 4, 3, NULL),
  (13, 'Lopez',    'Pablo',  'Pablo Lopez',    'ESP-5097', 'ESP', 0, '2009-08-19', 6, 3, NULL),
  (14, 'Jansen',   'Sanne',  'Sanne Jansen',   'NED-1876', 'NED', 1, '2001-05-12', 1, 4, 7),
  (15, 'Evans',    'Chloe',  'Chloe Evans',    'GBR-5988', 'GBR', 1, '1999-11-03', 7, 4, NULL),
  (16, 'Claes',    'Lotte',  'Lotte Claes',    'BEL-1102', 'BEL', 1, '2002-02-28', 3, 4, NULL);

-- One coach (functie 14) and the same GOL in official_data.
INSERT INTO foto_officials (id, officialnaam, GOL, functie, verenigingsnummer) VALUES (1, 'Mark de Boer', 'NED-C123', 14, 1);
INSERT INTO official_data (GOL, verenigingsnummer) VALUES ('NED-C123', 1);

-- Per pool: entrants with seed (plaatsing, 99 = unseeded) and the draw ([schema-N]; Dn = draw slot n,
-- 'BYE' = empty slot, Wn = winner of draw match n).
-- Pool 1, Cadets Male -45 (5 entrants, bracket of 8): D1 = 1, D2 = 2, D3 = 3, D4 = 4, D5 = 5.
INSERT INTO [deelnemers-1] (startnummer, plaatsing, gewichtok) VALUES (1, 1, 1), (2, 2, 1), (3, 99, 1), (4, 99, 1), (5, 99, 1);
INSERT INTO [schema-1] (rondenummer, speler1, speler2) VALUES
  (1, 'D1', 'BYE'), (1, 'D4', 'D5'), (1, 'D3', 'BYE'), (1, 'D2', 'BYE'),
  (2, 'W1', 'W2'), (2, 'W3', 'W4'),
  (3, 'W5', 'W6');
-- Pool 2, Cadets Female -44 (4 entrants): D1 = 6, D2 = 7, D3 = 8, D4 = 9.
INSERT INTO [deelnemers-2] (startnummer, plaatsing, gewichtok) VALUES (6, 1, 1), (7, 2, 1), (8, 99, 1), (9, 99, 1);
INSERT INTO [schema-2] (rondenummer, speler1, speler2) VALUES (1, 'D1', 'D4'), (1, 'D3', 'D2'), (2, 'W1', 'W2');
-- Pool 3, Juniors Male -55 (4 entrants): D1 = 10, D2 = 11, D3 = 12, D4 = 13.
INSERT INTO [deelnemers-3] (startnummer, plaatsing, gewichtok) VALUES (10, 1, 1), (11, 2, 1), (12, 99, 1), (13, 99, 1);
INSERT INTO [schema-3] (rondenummer, speler1, speler2) VALUES (1, 'D1', 'D4'), (1, 'D3', 'D2'), (2, 'W1', 'W2');
-- Pool 4, Seniors Female -57 (pouletype 1: round robin of 3): D1 = 14, D2 = 15, D3 = 16.
INSERT INTO [deelnemers-4] (startnummer, plaatsing, gewichtok) VALUES (14, 1, 1), (15, 99, 1), (16, 99, 1);
INSERT INTO [schema-4] (rondenummer, speler1, speler2) VALUES (1, 'D1', 'D2'), (2, 'D1', 'D3'), (3, 'D2', 'D3');

-- Matches. categorie = category group ('1' Cadets/Juniors, '2' Seniors); speeltijd 'CC:NN' (court, number);
-- speler1 = blue/home, speler2 = red/away; open matches: winnaar '0', uitslag '00-00', wintype ''.
-- Day 1 (2026-12-15), group 1, court 1: 01:01 finished, 01:02-01:04 open (01:04 moved from 02:04).
-- Day 1, group 1, court 2: 02:01 and 02:02 finished, 02:03 open.
-- Day 1, group 2: 01:05 finished (court 1), 02:05 open (court 2).
-- Day 2 (2026-12-16), group 1: 01:01 (playable), 01:02 and 02:01 (finals, competitors not yet known).
-- Day 2, group 2: 01:03 (court 1); nothing for group 2 on court 2.
INSERT INTO toernooiindex (volgnummer, categorie, speeldatum, speeltijd, speelveld, dln, rondenaam, speler1, speler2,
  winnaar, uitslag, wintype, partijstart, origfightno, call1, call2, itemdata, FinalResultAt) VALUES
  (1,  '1', '2026-12-15', '01:01', 1, 1, 'KF', 4,  5,  '2', '09-20', 'PTF', '09:00', NULL,    0, 0, NULL, 'R3 00:00'),
  (2,  '1', '2026-12-15', '01:02', 1, 1, 'HF', 1,  5,  '0', '00-00', '',    '09:20', NULL,    0, 0, NULL, NULL),
  (3,  '1', '2026-12-15', '01:03', 1, 1, 'HF', 3,  2,  '0', '00-00', '',    '09:40', NULL,    0, 0, NULL, NULL),
  (4,  '1', '2026-12-16', '01:02', 1, 1, 'F',  0,  0,  '0', '00-00', '',    '10:20', NULL,    0, 0, NULL, NULL),
  (5,  '1', '2026-12-15', '02:01', 2, 2, 'HF', 6,  9,  '1', '17-05', 'PTG', '09:00', NULL,    0, 0, NULL, 'R3 00:41'),
  (6,  '1', '2026-12-15', '02:02', 2, 2, 'HF', 8,  7,  '2', '09-11', 'GDP', '09:20', NULL,    0, 0, NULL, 'R4 00:23'),
  (7,  '1', '2026-12-16', '01:01', 1, 2, 'F',  6,  7,  '0', '00-00', '',    '10:00', NULL,    0, 0, NULL, NULL),
  (8,  '1', '2026-12-15', '01:04', 1, 3, 'HF', 10, 13, '0', '00-00', '',    '10:00', '02:04', 0, 0, NULL, NULL),
  (9,  '1', '2026-12-15', '02:03', 2, 3, 'HF', 12, 11, '0', '00-00', '',    '09:40', NULL,    0, 0, NULL, NULL),
  (10, '1', '2026-12-16', '02:01', 2, 3, 'F',  0,  0,  '0', '00-00', '',    '10:00', NULL,    0, 0, NULL, NULL),
  (11, '2', '2026-12-15', '01:05', 1, 4, 'R1', 14, 15, '2', '01-02', 'PTF', '13:00', NULL,    0, 0, NULL, 'R3 00:00'),
  (12, '2', '2026-12-15', '02:05', 2, 4, 'R2', 14, 16, '0', '00-00', '',    '13:00', NULL,    0, 0, NULL, NULL),
  (13, '2', '2026-12-16', '01:03', 1, 4, 'R3', 15, 16, '0', '00-00', '',    '13:00', NULL,    0, 0, NULL, NULL);

-- Scoring statistics of the finished matches. Conventional rules (cadets): intermediate scores are
-- cumulative; best of 3 (seniors, match 11): per-round scores, uitslag = rounds won.
-- Points: punch 1, body 2, turning body 4, head 3, turning head 5, opponent's penalty 1.
INSERT INTO toernooiindexPSS (volgnummer, matchid, Wintype, PointsBlue, PointsRed, WarningsBlue, WarningsRed, FinalResultAt,
  wintyperound1, intermediate1Blue, intermediate1Red, Warnings1Blue, Warnings1Red, Wintype1Blue, Wintype1Red,
  punch1Blue, punch1Red, body1Blue, body1Red, tbody1Blue, tbody1Red, head1Blue, head1Red, thead1Blue, thead1Red,
  wintyperound2, intermediate2Blue, intermediate2Red, Warnings2Blue, Warnings2Red, Wintype2Blue, Wintype2Red,
  punch2Blue, punch2Red, body2Blue, body2Red, tbody2Blue, tbody2Red, head2Blue, head2Red, thead2Blue, thead2Red,
  wintyperound3, intermediate3Blue, intermediate3Red, Warnings3Blue, Warnings3Red, Wintype3Blue, Wintype3Red,
  punch3Blue, punch3Red, body3Blue, body3Red, tbody3Blue, tbody3Red, head3Blue, head3Red, thead3Blue, thead3Red) VALUES
  (1, '101', 'PTF', 9, 20, 2, 1, 'R3 00:00',
   'R-PTF', 2, 7, 1, 0, 'LOSS', 'WIN',   2, 1, 0, 1, 0, 0, 0, 1, 0, 0,
   'R-PTF', 6, 13, 0, 1, 'LOSS', 'WIN',  1, 0, 1, 1, 0, 1, 0, 0, 0, 0,
   'R-PTF', 9, 20, 1, 0, 'LOSS', 'WIN',  0, 1, 0, 0, 0, 0, 1, 0, 0, 1),
  (5, '201', 'PTG', 17, 5, 1, 3, 'R3 00:41',
   'R-PTF', 7, 2, 0, 1, 'WIN', 'LOSS',   1, 0, 1, 1, 0, 0, 1, 0, 0, 0,
   'R-PTF', 11, 4, 1, 0, 'WIN', 'LOSS',  2, 1, 1, 0, 0, 0, 0, 0, 0, 0,
   'R-PTG', 17, 5, 0, 2, 'WIN', 'LOSS',  1, 1, 0, 0, 0, 0, 1, 0, 0, 0),
  (6, '202', 'GDP', 9, 11, 1, 1, 'R4 00:23',
   'R-PTF', 3, 4, 0, 0, 'LOSS', 'WIN',   1, 1, 1, 0, 0, 0, 0, 1, 0, 0,
   'R-SUP', 6, 6, 0, 0, '', '',          1, 0, 1, 1, 0, 0, 0, 0, 0, 0,
   'R-SUP', 9, 9, 1, 1, '', '',          2, 0, 0, 1, 0, 0, 0, 0, 0, 0),
  (11, '105', 'PTF', 1, 2, 2, 2, 'R3 00:00',
   'R-PTF', 9, 1, 0, 1, 'WIN', 'LOSS',   0, 1, 1, 0, 0, 0, 2, 0, 0, 0,
   'R-PTF', 3, 10, 1, 0, 'LOSS', 'WIN',  1, 2, 1, 0, 0, 1, 0, 1, 0, 0,
   'R-PTF', 3, 7, 1, 1, 'LOSS', 'WIN',   0, 1, 1, 1, 0, 0, 0, 1, 0, 0);
