Imports Xunit
Imports Lanterex.Data
Imports PelbeLio.Tests.Programma

''' <summary>
''' Export: "Aggiorna" lists the local database's rows, the transfer writes the checked rows into
''' the management program's data, which a new load then reads back.
''' </summary>
Public Class EsportaTest

    <Fact>
    Public Sub DatiGeneraliAzienda()
        ' The SQL overwrites the existing Azienda row instead of adding one, so the listing has
        ' exactly one row.
        Dim f As frmMain = Elenca("Esporta", "Dati generali azienda",
            "UPDATE Azienda SET RagSoc = 'Hotel Bellavista S.r.l.', Iva = '99999999999', Indirizzo = 'Via Nuova 1', Città = 'Siena', Prov = 'SI', Cap = '53100', Tel = '0577 1', Fax = '0577 2', Mail = 'info@siena.example.it', Internet = 'www.siena.example.it'")
        ' Lista joins each listed row's columns with "|", in the order the window shows them.
        Assert.Equal({"Hotel Bellavista S.r.l.|99999999999|Via Nuova 1|Siena|SI|53100|0577 1|0577 2|info@siena.example.it|www.siena.example.it"}, Lista(f))
        ' Expects 0 and 1: the company's general data lands on the row already in the management
        ' data, and none is added.
        Assert.Equal(String.Format(Fatto, 0, 1), Trasferisci(f))
        ' Ten local fields become twelve: the city and CAP are written both to the
        ' registered-office columns and to SedeOperativaLocalità and SedeOperativaCap.
        Assert.Equal({"Hotel Bellavista S.r.l.|99999999999|Via Nuova 1|Siena|SI|53100|0577 1|0577 2|Siena|53100|info@siena.example.it|www.siena.example.it"},
                     Gestionale(DataProvider.DataKeys.AziendeInterne, "RagioneSociale1", "PartitaIVA", "SedeLegaleIndirizzo", "SedeLegaleLocalità", "SedeLegaleProvincia", "SedeLegaleCap", "SedeLegaleTelefono1", "SedeLegaleFax", "SedeOperativaLocalità", "SedeOperativaCap", "Email", "Http"))
    End Sub

    <Fact>
    Public Sub ElencoClienti()
        ' The second client has an empty Email.
        Dim f As frmMain = Elenca("Esporta", "Elenco clienti",
            "INSERT INTO Clienti (Id, Nome, Cognome, Indirizzo, Città, CAP, Email) VALUES (1, 'Anna', 'Verdi', 'Via Dante 3', 'Pisa', '56100', 'anna@verdi.example.it'), (7, 'Paolo', 'Gialli', 'Corso Italia 9', 'Lucca', '55100', '')")
        ' Only the first five columns are compared. Nome and Cognome show joined in one column as
        ' "Nome Cognome".
        Assert.Equal({"1|Anna Verdi|Via Dante 3|Pisa|56100", "7|Paolo Gialli|Corso Italia 9|Lucca|55100"}, Lista(f).Select(Function(r) String.Join("|", r.Split("|"c).Take(5))))
        ' Expects 1 and 1: code 7 is added as new, while code 1 matches the client already stored
        ' under that code.
        Assert.Equal(String.Format(Fatto, 1, 1), Trasferisci(f))
        ' Codes 2, 3 and 4 keep their values. The new code 7 gets IsCliente True and an empty
        ' IsFornitore, unlike code 1, which already held False. The joined name also fills
        ' Nominativo1Nome.
        Assert.Equal({"1|Anna Verdi|Via Dante 3|Pisa|Anna Verdi|True|False", "2|Dell'Orto S.p.A.|Viale Europa 5|Milano|Luca Dell'Orto|True|False", "3|Forniture Alberghiere S.r.l.|Via Po 8|Torino|Anna Neri|False|True",
                      "4|Caseificio Bianchi|Località Prato 3|Parma|Giuseppe Bianchi|False|True", "7|Paolo Gialli|Corso Italia 9|Lucca|Paolo Gialli|True|"},
                     Gestionale(DataProvider.DataKeys.ClientiAnagrafiche, "Codice", "RagioneSociale1", "Indirizzo", "Località", "Nominativo1Nome", "IsCliente", "IsFornitore"))
    End Sub

    <Fact>
    Public Sub ElencoFornitori()
        Dim f As frmMain = Elenca("Esporta", "Elenco fornitori",
            "INSERT INTO Fornitori (Id, RagSociale, Contatto, Città) VALUES (3, 'Forniture Riunite S.r.l.', 'Anna Neri', 'Torino'), (9, 'Vini Toscani', 'Carlo Blu', 'Siena')")
        ' Only the number of listed rows is checked here.
        Assert.Equal(2, Lista(f).Length)
        Assert.Equal(String.Format(Fatto, 1, 1), Trasferisci(f))
        ' Filtering on IsFornitore True shows that code 3 takes the new name and contact, code 4
        ' stays unchanged and code 9 is added.
        Assert.Equal({"3|Forniture Riunite S.r.l.|Anna Neri|True", "4|Caseificio Bianchi|Giuseppe Bianchi|True", "9|Vini Toscani|Carlo Blu|True"},
                     Gestionale(DataProvider.DataKeys.ClientiAnagrafiche, "Codice", "RagioneSociale1", "Nominativo1Nome", "IsFornitore").Where(Function(r) r.EndsWith("|True")))
    End Sub

    <Fact>
    Public Sub ElencoAziende()
        Dim f As frmMain = Elenca("Esporta", "Elenco aziende",
            "INSERT INTO Aziende (Id, RagSociale, Banca, ABI, CAB, CC, CIN, IBAN, Note) VALUES (12, 'Agenzia Viaggi Sole', 'Banca Etruria', '05390', '14100', '000000555555', 'B', 'IT22B0539014100000000555555', 'Convenzione 2026')")
        ' Expects 1 and 0: code 12 exists nowhere in the management data.
        Assert.Equal(String.Format(Fatto, 1, 0), Trasferisci(f))
        ' Contains rather than Equal, because the earlier rows remain. The Aziende bank fields go
        ' to the Banca columns, Note is carried over, and the row is marked as a client.
        Assert.Contains("12|Agenzia Viaggi Sole|Banca Etruria|05390|14100|000000555555|B|IT22B0539014100000000555555|Convenzione 2026|True",
                        Gestionale(DataProvider.DataKeys.ClientiAnagrafiche, "Codice", "RagioneSociale1", "BancaNome", "BancaABI", "BancaCAB", "BancaCC", "BancaCIN", "BancaIBAN", "Note", "IsCliente"))
    End Sub

    <Fact>
    Public Sub ElencoArticoli()
        Dim f As frmMain = Elenca("Esporta", "Elenco articoli",
            "INSERT INTO Articoli (Codice, Descrizione, UnitàMisura, PrezzoAcquisto, CodBarre) VALUES ('A001', 'Acqua frizzante 1 l', 'BT', '0,40', '8001234567890'), ('B100', 'Chianti classico', 'BT', '5,50', '8000000000100')")
        ' The two trailing empty fields are listed columns that the inserted rows leave unfilled.
        Assert.Equal({"A001|Acqua frizzante 1 l|BT|0,40|8001234567890||", "B100|Chianti classico|BT|5,50|8000000000100||"}, Lista(f))
        Assert.Equal(String.Format(Fatto, 1, 1), Trasferisci(f))
        ' UnitàMisura fills both UMMovimenti and UMInventario, and PrezzoAcquisto fills both
        ' CostoUltimo and CostoMedio. A002 was already present and stays as it was.
        Assert.Equal({"A001|Acqua frizzante 1 l|BT|BT|0,40|0,40", "A002|Caffè in grani|KG|KG|18,90|18,90", "B100|Chianti classico|BT|BT|5,50|5,50"},
                     Gestionale(DataProvider.DataKeys.Articoli, "Codice", "Nome", "UMMovimenti", "UMInventario", "CostoUltimo", "CostoMedio"))
    End Sub

    <Fact>
    Public Sub PrimaNotaPrendeIlPrimoImportoNonNulloDiEntrataEDiUscita()
        ' The first row's only nonzero amount is an exit. The second has a bank deposit and a
        ' withdrawal and nothing else.
        Dim f As frmMain = Elenca("Esporta", "Prima nota",
            "INSERT INTO PrimaNota (Data, Descrizione, EntrateCassa, UsciteCassa, VersamentiBanca, PrelieviBanca, EntrateVarie, UsciteVarie) VALUES ('20/04/2026', 'Caparra restituita', '0,00', '25,00', '0,00', '0,00', '0,00', '0,00'), ('21/04/2026', 'Versamento', '0,00', '0,00', '40,00', '10,00', '0,00', '0,00')")
        Assert.Equal({"20/04/2026|Caparra restituita|0,00|25,00|0,00|0,00|0,00|0,00", "21/04/2026|Versamento|0,00|0,00|40,00|10,00|0,00|0,00"}, Lista(f))
        Assert.Equal(String.Format(Fatto, 2, 0), Trasferisci(f))
        ' Each date gains a midnight time part. Row one has no nonzero entrata, so it keeps
        ' EntrateCassa's "0,00" with an uscita of 25,00. Row two takes VersamentiBanca 40,00 as
        ' entrata and PrelieviBanca 10,00 as uscita.
        Assert.Equal({"05/03/2026 00:00:00|Incasso camere|1250,50|", "16/03/2026 00:00:00|Acquisto forniture||320,00",
                      "20/04/2026 00:00:00|Caparra restituita|0,00|25,00", "21/04/2026 00:00:00|Versamento|40,00|10,00"},
                     Gestionale(DataProvider.DataKeys.MovimentiContabili, "Data", "Note", "ImportoEntrata", "ImportoUscita"))
    End Sub

    <Fact>
    Public Sub TipoPagamentoEsistenteConservaLaRiBa()
        Dim f As frmMain = Elenca("Esporta", "Tipo pagamento", "INSERT INTO ModPagamento (Descrizione) VALUES ('Ri.Ba. 30 giorni'), ('Bonifico')")
        Assert.Equal(String.Format(Fatto, 1, 1), Trasferisci(f))
        ' The existing payment type keeps its IsRiBa True, Bonifico is appended with False, and
        ' Contanti, already present, is left alone.
        Assert.Equal({"Contanti|False", "Ri.Ba. 30 giorni|True", "Bonifico|False"}, Gestionale(DataProvider.DataKeys.ModalitàPagamento, "Nome", "IsRiBa"))
    End Sub

    ''' <summary>
    ''' The label chosen in the window differs from the local table's name for two types,
    ''' CategorieMerce and ModPagamento.
    ''' </summary>
    <Theory>
    <InlineData("Nazioni", "Nazioni", DataProvider.DataKeys.Nazioni, "Italia", "Spagna")>
    <InlineData("Attività", "Attività", DataProvider.DataKeys.Attività, "Albergo", "Agriturismo")>
    <InlineData("Categorie merceologiche", "CategorieMerce", DataProvider.DataKeys.CategorieMerciologiche, "Bevande", "Surgelati")>
    <InlineData("Tipo pagamento", "ModPagamento", DataProvider.DataKeys.ModalitàPagamento, "Contanti", "Bonifico")>
    <InlineData("Magazzini", "Magazzini", DataProvider.DataKeys.Magazzini, "Cantina", "Dispensa")>
    Public Sub TabelleDescrittiveCercanoPerNome(ByVal tipoDati As String, ByVal tabella As String, ByVal chiave As DataProvider.DataKeys, ByVal esistente As String, ByVal nuovo As String)
        ' The names are read first so the expectation does not depend on the fixture. The existing
        ' name must be matched by Nome and not added again, and only the new one is appended at
        ' the end.
        Dim prima As String() = Gestionale(chiave, "Nome")
        Dim f As frmMain = Elenca("Esporta", tipoDati, String.Format("INSERT INTO {0} (Descrizione) VALUES ('{1}'), ('{2}')", tabella, esistente, nuovo))
        Assert.Equal({esistente, nuovo}, Lista(f))
        Assert.Equal(String.Format(Fatto, 1, 1), Trasferisci(f))
        Assert.Equal(prima.Concat({nuovo}), Gestionale(chiave, "Nome"))
    End Sub

End Class
