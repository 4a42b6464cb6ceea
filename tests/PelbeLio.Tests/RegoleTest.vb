Imports Xunit
Imports PelbeLio.Tests.Programma

''' <summary>
''' The rules the transfers rest on: which key decides between adding and updating, the quotes
''' doubled for SQL, the price that is not a number, and the rows that are not transferred.
''' </summary>
Public Class RegoleTest

    ''' <summary>
    ''' A second transfer of the same rows updates both rows by key and adds none, and the Ids stay
    ''' 1 and 2. The changed cell holds an apostrophe, which the transfer's SQL must carry through.
    ''' </summary>
    <Theory>
    <InlineData("Elenco clienti", "Clienti", 2, "Indirizzo")>
    <InlineData("Elenco articoli", "Articoli", 1, "Descrizione")>
    Public Sub ImportareDiNuovoAggiornaLaRigaConLaStessaChiave(ByVal tipoDati As String, ByVal tabella As String, ByVal cella As Integer, ByVal colonna As String)
        Dim f As frmMain = Elenca("Importa", tipoDati)
        Trasferisci(f)
        Esegui(Sub() f.lvwElencoDati.Items(0).SubItems(cella).Text = "Dell'Angelo")
        Assert.Equal(String.Format(Fatto, 0, 2), Trasferisci(f))
        Assert.Equal({"1", "2"}, Sql("SELECT Id FROM " & tabella))
        ' The lookup passes the value as a parameter, so the test's own query needs no doubled
        ' quote.
        Assert.Equal({"1"}, Sql(String.Format("SELECT Id FROM {0} WHERE {1} = ?", tabella, colonna), "Dell'Angelo"))
    End Sub

    <Fact>
    Public Sub ImportareDiNuovoUnaTabellaDescrittivaNonDuplicaLaDescrizione()
        ' Francia already exists locally, so it is updated in place and keeps first position,
        ' while Italia and Germania are appended: 2 added, 1 updated.
        Dim f As frmMain = Elenca("Importa", "Nazioni", "INSERT INTO Nazioni (Descrizione) VALUES ('Francia')")
        Assert.Equal(String.Format(Fatto, 2, 1), Trasferisci(f))
        Assert.Equal({"Francia", "Italia", "Germania"}, Sql("SELECT Descrizione FROM Nazioni"))
    End Sub

    <Fact>
    Public Sub UnPrezzoNonNumericoDiventaZero()
        Dim f As frmMain = Elenca("Importa", "Elenco articoli")
        ' The second article's price cell is set to text that is not a number, and it is stored as
        ' 0,00.
        Esegui(Sub() f.lvwElencoDati.Items(1).SubItems(3).Text = "n.d.")
        Trasferisci(f)
        Assert.Equal({"A001|0,35", "A002|0,00"}, Sql("SELECT Codice, PrezzoAcquisto FROM Articoli"))
    End Sub

    <Theory>
    <InlineData("Importa")>
    <InlineData("Esporta")>
    Public Sub LeRigheNonSelezionateNonSonoTrasferite(ByVal operazione As String)
        ' With every row unchecked, neither direction writes anything: the local table keeps only
        ' Spagna, and the management data, read afresh, keeps its three countries.
        Dim f As frmMain = Elenca(operazione, "Nazioni", "INSERT INTO Nazioni (Descrizione) VALUES ('Spagna')")
        Esegui(Sub() f.cmdDeselezionaTutto.PerformClick())
        Assert.Equal(String.Format(Fatto, 0, 0), Trasferisci(f))
        Assert.Equal({"Spagna"}, Sql("SELECT Descrizione FROM Nazioni"))
        Assert.Equal({"Italia", "Francia", "Germania"}, Gestionale(Lanterex.Data.DataProvider.DataKeys.Nazioni, "Nome"))
    End Sub

    <Fact>
    Public Sub UnElencoVuotoNonTrasferisceNulla()
        ' Company 2 lists no clients, so the transfer shows no message at all, not even the
        ' closing one.
        Dim f As frmMain = Apri("Importa", "Elenco clienti")
        Esegui(Sub()
                   f.cmbAzienda.SelectedValue = 2
                   f.cmdCaricaAzienda.PerformClick()
                   Assert.Empty(f.lvwElencoDati.Items)
               End Sub)
        Assert.Equal("", Trasferisci(f))
        Assert.Empty(Sql("SELECT Id FROM Clienti"))
    End Sub

    <Fact>
    Public Sub UnCodiceNonNumericoSegnalaLErroreEAggiungeIlCliente()
        Dim f As frmMain = Elenca("Importa", "Elenco clienti")
        ' The client code is the item's first cell. A code that is not a number adds an error
        ' message before the closing one, yet both clients are still added.
        Esegui(Sub() f.lvwElencoDati.Items(0).Text = "C-01")
        Dim messaggi As String = Trasferisci(f)
        Assert.EndsWith(" / " & String.Format(Fatto, 2, 0), messaggi)
        Assert.Equal({"Rossi Mario", "Dell'Orto S.p.A."}, Sql("SELECT Cognome FROM Clienti"))
    End Sub

    <Fact>
    Public Sub UnaScritturaFallitaVieneSegnalataESiProsegue()
        ' With Fornitori dropped, four messages naming the table come first, and the closing
        ' message still counts both rows as added.
        Dim f As frmMain = Elenca("Importa", "Elenco fornitori", "DROP TABLE Fornitori")
        Dim messaggi As String() = Trasferisci(f).Split({" / "}, StringSplitOptions.None)
        Assert.Equal(5, messaggi.Length)
        Assert.All(messaggi.Take(4), Sub(m) Assert.Contains("Fornitori", m))
        Assert.Equal(String.Format(Fatto, 2, 0), messaggi(4))
    End Sub

End Class
