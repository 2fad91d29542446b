-- The definitions database (TAVM.tsf): virus definitions, the URL list and the firewall list.
CREATE TABLE vdb_virus_collection_head (id INTEGER PRIMARY KEY, virus_name TEXT DEFAULT '', systems_affected TEXT DEFAULT '');
CREATE TABLE vdb_virus_collection_detail (id INTEGER REFERENCES vdb_virus_collection_head (id), id_virus INTEGER PRIMARY KEY,
  virus_alias TEXT DEFAULT '', virus_type TEXT DEFAULT '', removal_script TEXT DEFAULT '', virus_crc_check TEXT DEFAULT '',
  default_action TEXT DEFAULT '', virus_date TEXT DEFAULT '',
  virus_like0 TEXT DEFAULT '', virus_like1 TEXT DEFAULT '', virus_like2 TEXT DEFAULT '', virus_like3 TEXT DEFAULT '', virus_like4 TEXT DEFAULT '',
  virus_like5 TEXT DEFAULT '', virus_like6 TEXT DEFAULT '', virus_like7 TEXT DEFAULT '', virus_like8 TEXT DEFAULT '', virus_like9 TEXT DEFAULT '');
CREATE TABLE url_tb (url_ID INTEGER PRIMARY KEY, Url_String TEXT DEFAULT '', Url_Access TEXT DEFAULT '', Url_Error TEXT DEFAULT '', Url_Navigate TEXT DEFAULT '');
CREATE TABLE firewall_virus (VirusName TEXT DEFAULT '');
CREATE TABLE virus_definitions_date (vdf_date DATETIME);
