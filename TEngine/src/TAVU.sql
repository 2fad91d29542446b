-- The user's database (TAVU.tsf): threat history, URL history, saved folders and USB drives.
CREATE TABLE tblHistory (ThreatID INTEGER PRIMARY KEY AUTOINCREMENT, Filename TEXT, FilePath TEXT, VirusID TEXT, VirusAlias TEXT,
  VirusType TEXT, VirusAction TEXT, VirusClean TEXT, tDate TEXT, tTime TEXT, VirusPakin TEXT, FileBackup TEXT, isZipFile BOOLEAN DEFAULT 0);
CREATE TABLE tblUrlHistory (UrlID INTEGER PRIMARY KEY AUTOINCREMENT, Url_String TEXT, Url_Access TEXT, Url_Error TEXT, Url_Navigate TEXT,
  Borwser TEXT, tDate TEXT, tTime TEXT);
CREATE TABLE tblLocate (ID INTEGER PRIMARY KEY AUTOINCREMENT, Path TEXT);
CREATE TABLE tblUSB (DeviceSerial TEXT, DiskLetter TEXT, DeviceName TEXT, Scan BOOLEAN DEFAULT 0, tDate TEXT);
