-- The local database, in SQLite's dialect: sqlite3 Hs3.db < Hs3.sql
-- One table for each TAB_* constant of Procedure.vb, with the columns that its loader reads and its
-- writers write. Dates and amounts are kept as the text the list shows, e.g. 15/03/2026 and 12,50.
CREATE TABLE Clienti (Id INTEGER PRIMARY KEY AUTOINCREMENT, Cognome TEXT, Nome TEXT, Titolo TEXT, DataNascita TEXT, Piva TEXT, CodFisc TEXT, Indirizzo TEXT, Città TEXT, CAP TEXT, Provincia TEXT, Regione TEXT, Nazione TEXT, TipoCliente TEXT, NumeroDoc TEXT, Sconto TEXT, Iva TEXT, TelCasa TEXT, TelUfficio TEXT, Cell TEXT, Fax TEXT, Email TEXT, Internet TEXT, Immagine TEXT, Note TEXT, Privacy TEXT);
CREATE TABLE Fornitori (Id INTEGER PRIMARY KEY AUTOINCREMENT, RagSociale TEXT, Contatto TEXT, Banca TEXT, ABI TEXT, CAB TEXT, CC TEXT, CIN TEXT, IBAN TEXT, Titolo TEXT, DataNascita TEXT, Piva TEXT, CodFisc TEXT, Indirizzo TEXT, Città TEXT, CAP TEXT, Provincia TEXT, Regione TEXT, Nazione TEXT, TipoCliente TEXT, NumeroDoc TEXT, Sconto TEXT, Iva TEXT, TelCasa TEXT, TelUfficio TEXT, Cell TEXT, Fax TEXT, Email TEXT, Internet TEXT, Immagine TEXT, Note TEXT, Privacy TEXT);
CREATE TABLE Aziende (Id INTEGER PRIMARY KEY AUTOINCREMENT, RagSociale TEXT, Contatto TEXT, Banca TEXT, ABI TEXT, CAB TEXT, CC TEXT, CIN TEXT, IBAN TEXT, Titolo TEXT, DataNascita TEXT, Piva TEXT, CodFisc TEXT, Indirizzo TEXT, Città TEXT, CAP TEXT, Provincia TEXT, Regione TEXT, Nazione TEXT, TipoCliente TEXT, NumeroDoc TEXT, Sconto TEXT, Iva TEXT, TelCasa TEXT, TelUfficio TEXT, Cell TEXT, Fax TEXT, Email TEXT, Internet TEXT, Immagine TEXT, Note TEXT, Privacy TEXT);
CREATE TABLE Nazioni (Id INTEGER PRIMARY KEY AUTOINCREMENT, Descrizione TEXT);
CREATE TABLE Attività (Id INTEGER PRIMARY KEY AUTOINCREMENT, Descrizione TEXT);
CREATE TABLE CategorieMerce (Id INTEGER PRIMARY KEY AUTOINCREMENT, Descrizione TEXT);
CREATE TABLE ModPagamento (Id INTEGER PRIMARY KEY AUTOINCREMENT, Descrizione TEXT);
CREATE TABLE Magazzini (Id INTEGER PRIMARY KEY AUTOINCREMENT, Descrizione TEXT);
CREATE TABLE UnitàMisura (Id INTEGER PRIMARY KEY AUTOINCREMENT, Descrizione TEXT);
CREATE TABLE Ubicazioni (Id INTEGER PRIMARY KEY AUTOINCREMENT, Descrizione TEXT);
CREATE TABLE Scaffali (Id INTEGER PRIMARY KEY AUTOINCREMENT, Descrizione TEXT);
CREATE TABLE PrimaNota (Id INTEGER PRIMARY KEY AUTOINCREMENT, Data TEXT, Descrizione TEXT, EntrateCassa TEXT, UsciteCassa TEXT, VersamentiBanca TEXT, PrelieviBanca TEXT, EntrateVarie TEXT, UsciteVarie TEXT);
CREATE TABLE Articoli (Id INTEGER PRIMARY KEY AUTOINCREMENT, Codice TEXT, Descrizione TEXT, Fornitore TEXT, UnitàMisura TEXT, CodBarre TEXT, Categoria TEXT, Magazzino TEXT, Ubicazione TEXT, Scaffale TEXT, SituazioneScorta INTEGER, PrezzoAcquisto TEXT, Giacenza REAL, Carico REAL, Scarico REAL, ScortaMin REAL, ValCarico REAL, ValScarico REAL, ValAttuale REAL, ProduttoreVino TEXT, RegioneVino TEXT, ZonaVino TEXT, AnnoVino TEXT, FormatoVino TEXT, ScansiaVino TEXT, Immagine TEXT, Note TEXT);
CREATE TABLE Azienda (Id INTEGER PRIMARY KEY AUTOINCREMENT, RagSoc TEXT, Iva TEXT, Indirizzo TEXT, Città TEXT, Prov TEXT, Cap TEXT, Tel TEXT, Fax TEXT, Mail TEXT, Internet TEXT, Descrizione TEXT, CodFisc TEXT, Rea TEXT, Iri TEXT, Nazione TEXT, PercorsoImg TEXT, Attività TEXT, PercorsoDB TEXT, TipoPagamento TEXT, Banca TEXT, Cin TEXT, Abi TEXT, Cab TEXT, Cc TEXT, Iban TEXT, Immagine BLOB);
-- The company's one record, which the import of its general data updates.
INSERT INTO Azienda (Id) VALUES (1);
