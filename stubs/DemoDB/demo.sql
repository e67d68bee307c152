-- Stand-in for the demo database (an Access .mdb file) that the DemoDB integration
-- opens: the same tables as SQLite SQL, for the Access-engine stand-in stubs/JetOleDb.
-- Make a fresh database file (from the repository root):
--   rm -f demo.mdb && sqlite3 demo.mdb < stubs/DemoDB/demo.sql
-- Declared types give the CLR types the code expects from Jet: INT = Int32, INTEGER = Int64
-- (AutoNumber, read through MAX/CStr only), TEXT = String, DATETIME = DateTime, BIT = Boolean,
-- BLOB = Byte(). Text keys compare case-insensitively, as in Jet (COLLATE NOCASE).

-- Stored profiles (ProfilDaten = the profile's ConfigurationData).
CREATE TABLE RENNOVEX_Profil (
  ProfilName  TEXT COLLATE NOCASE NOT NULL PRIMARY KEY,
  ProfilDaten TEXT,
  InsertID    TEXT,
  InsertDatum DATETIME,
  UpdateID    TEXT,
  UpdateDatum DATETIME
);

-- Settings; the framework's sections are stored as "rennovex." & section.
CREATE TABLE Schalter (
  Sektion     TEXT COLLATE NOCASE NOT NULL,
  Schalter    TEXT COLLATE NOCASE NOT NULL,
  Wert        TEXT,
  InsertID    TEXT,
  InsertDatum DATETIME,
  UpdateID    TEXT,
  UpdateDatum DATETIME,
  PRIMARY KEY (Sektion, Schalter)
);

-- Database keys and the numbers given to them in an export.
CREATE TABLE RENNOVEX_Key (
  Tabelle     TEXT COLLATE NOCASE NOT NULL,
  DBKey       INT NOT NULL,
  RennovexKey INT NULL,
  PRIMARY KEY (Tabelle, DBKey)
);

-- Annex documents of the current run; IdentId names the temporary file.
CREATE TABLE RENNOVEX_Dokument (
  IdentId    INTEGER PRIMARY KEY AUTOINCREMENT,
  Name       TEXT,
  MimeType   TEXT,
  Groesse    INT,
  Herkunft   TEXT,
  HerkunftID TEXT
);

-- Scratch table filled by mapping SQL (SQLVorher/SQLNachher); ID holds PatientNr values.
CREATE TABLE RENNOVEX_TempTabelle (
  ID INT
);

-- RennovexId -> database element, plus the SQL of each table.
CREATE TABLE RENNOVEX_IDMapping (
  RennovexId  TEXT NOT NULL PRIMARY KEY,
  ElementName TEXT NOT NULL,
  ElementJoin TEXT,
  SQLVorher   TEXT,
  SQLNachher  TEXT,
  SQLCheck    TEXT,
  SQLInsert   TEXT,
  SQLUpdate   TEXT
);

-- One row per export or import run.
CREATE TABLE RENNOVEX_Protokoll (
  ID          INTEGER PRIMARY KEY AUTOINCREMENT,
  Vorgang     TEXT,
  Profil      TEXT,
  Start       DATETIME,
  Ende        DATETIME,
  Erfolgreich BIT
);

-- Log rows written by the StorageHandler trace listener; DatumZeit is text ("G", invariant).
CREATE TABLE RENNOVEX_Log (
  ID         INTEGER PRIMARY KEY AUTOINCREMENT,
  DatumZeit  TEXT,
  Kategorie  TEXT,
  Quelle     TEXT,
  Meldung    TEXT,
  StackTrace TEXT
);

-- Demo data. Bild is an Access attachment field; its sub-fields are the columns
-- "Bild.FileName" and "Bild.FileData" (FileData: byte 0 is the offset where the file starts).
CREATE TABLE Patient (
  ID              INT NOT NULL PRIMARY KEY,
  PatientNr       INT NOT NULL,
  Name            TEXT,
  Vorname         TEXT,
  Geburtsdatum    DATETIME,
  Geschlecht      TEXT,
  "Bild.FileName" TEXT,
  "Bild.FileData" BLOB
);

INSERT INTO Patient (ID, PatientNr, Name, Vorname, Geburtsdatum, Geschlecht, "Bild.FileName", "Bild.FileData") VALUES
  (1, 1001, 'Muster', 'Hans', '1961-04-12 00:00:00', 'M',
   'muster.png', X'0400000089504E470D0A1A0A0000000D4948445200000001000000010802000000907753DE0000000C49444154789C63F8CFC0000003010100C9FE92EF0000000049454E44AE426082'),
  (2, 1002, 'Beispiel', 'Anna', '1975-09-30 00:00:00', 'W', NULL, NULL),
  (3, 1003, 'Probe', 'Peter', '1988-01-05 00:00:00', 'M', NULL, NULL);

-- Mapping of the demo data structure "Patienten mit Image" (table 2.16.756.5.30.1.106.1.10.10.103.108;
-- its key column has the table's id and is read as ID). SQLCheck/SQLInsert/SQLUpdate take the
-- row's values as [column id]; SQLVorher lists the patients whose image becomes an annex.
INSERT INTO RENNOVEX_IDMapping (RennovexId, ElementName, ElementJoin, SQLVorher, SQLNachher, SQLCheck, SQLInsert, SQLUpdate) VALUES
  ('2.16.756.5.30.1.106.1.10.10.103.108', 'Patient', NULL,
   'INSERT INTO RENNOVEX_TempTabelle (ID) SELECT PatientNr FROM Patient WHERE (NOT Bild.FileName IS NULL)',
   NULL,
   'SELECT ID FROM Patient WHERE (ID = [2.16.756.5.30.1.106.1.10.10.103.108])',
   'INSERT INTO Patient (ID, PatientNr, Name, Vorname, Geburtsdatum, Geschlecht) VALUES ([2.16.756.5.30.1.106.1.10.10.103.108], [2.16.756.5.30.1.106.1.10.10.103.100], [2.16.756.5.30.1.106.1.10.10.103.101], [2.16.756.5.30.1.106.1.10.10.103.102], [2.16.756.5.30.1.106.1.10.10.103.103], [2.16.756.5.30.1.106.1.10.10.103.104])',
   'UPDATE Patient SET PatientNr = [2.16.756.5.30.1.106.1.10.10.103.100], Name = [2.16.756.5.30.1.106.1.10.10.103.101], Vorname = [2.16.756.5.30.1.106.1.10.10.103.102], Geburtsdatum = [2.16.756.5.30.1.106.1.10.10.103.103], Geschlecht = [2.16.756.5.30.1.106.1.10.10.103.104] WHERE (ID = [2.16.756.5.30.1.106.1.10.10.103.108])'),
  ('2.16.756.5.30.1.106.1.10.10.103.100', 'PatientNr', NULL, NULL, NULL, NULL, NULL, NULL),
  ('2.16.756.5.30.1.106.1.10.10.103.101', 'Name', NULL, NULL, NULL, NULL, NULL, NULL),
  ('2.16.756.5.30.1.106.1.10.10.103.102', 'Vorname', NULL, NULL, NULL, NULL, NULL, NULL),
  ('2.16.756.5.30.1.106.1.10.10.103.103', 'Geburtsdatum', NULL, NULL, NULL, NULL, NULL, NULL),
  ('2.16.756.5.30.1.106.1.10.10.103.104', 'Geschlecht', NULL, NULL, NULL, NULL, NULL, NULL);

-- The stored demo profile "Demo" (ProfilDaten = Core's ProfileConfiguration XML: sections of
-- key/value items). Its DataStructure (the XML Archive.LoadStructure reads) names the table and
-- columns mapped above; export and import use the default plug-ins, and FileCommunicator delivers
-- or picks up the archive file <Path>/<FileName>. Path is "." (the current folder) unless the
-- host gives another folder, e.g. "export Demo Path=/tmp/out".
INSERT INTO RENNOVEX_Profil (ProfilName, ProfilDaten, InsertID, InsertDatum) VALUES ('Demo',
  '<ProfileConfiguration>
  <Section name="General">
    <Item key="Name">Demo</Item>
    <Item key="Description">Exports the demo patients (Patient, with their images as annexes) into an archive file, and imports them back.</Item>
    <Item key="DataStructure">
&lt;structure&gt;
  &lt;table name="Patient" friendlyName="Patienten mit Image" rennovexId="2.16.756.5.30.1.106.1.10.10.103.108" comment="Demo-Patienten"&gt;
    &lt;column name="ID" friendlyName="Id" rennovexId="2.16.756.5.30.1.106.1.10.10.103.108" type="Int" allowNull="false" /&gt;
    &lt;column name="PatientNr" friendlyName="Patientennummer" rennovexId="2.16.756.5.30.1.106.1.10.10.103.100" type="Int" allowNull="false" /&gt;
    &lt;column name="Name" friendlyName="Name" rennovexId="2.16.756.5.30.1.106.1.10.10.103.101" type="String" length="50" /&gt;
    &lt;column name="Vorname" friendlyName="Vorname" rennovexId="2.16.756.5.30.1.106.1.10.10.103.102" type="String" length="50" /&gt;
    &lt;column name="Geburtsdatum" friendlyName="Geburtsdatum" rennovexId="2.16.756.5.30.1.106.1.10.10.103.103" type="DateTime" /&gt;
    &lt;column name="Geschlecht" friendlyName="Geschlecht" rennovexId="2.16.756.5.30.1.106.1.10.10.103.104" type="String" length="1" /&gt;
  &lt;/table&gt;
&lt;/structure&gt;
    </Item>
    <Item key="Communicators">Jalnoto.Rennovex.Framework.PlugIn.FileCommunicator</Item>
  </Section>
  <Section name="Parameters">
    <Item key="FileName">Demo.smx</Item>
    <Item key="Path">.</Item>
  </Section>
</ProfileConfiguration>',
  'rennovex', datetime('now','localtime'));

