Imports Xunit
Imports PelbeLio.Tests.Programma

''' <summary>
''' Import: "Aggiorna" lists the management program's records, the transfer writes the checked
''' rows into the local database.
''' </summary>
Public Class ImportaTest

    ''' <summary>
    ''' A single company row is listed, and the transfer counts it as one updated row with none
    ''' added, even though the local database was just created from the schema.
    ''' </summary>
    <Fact>
    Public Sub DatiGeneraliAzienda()
        Dim f As frmMain = Elenca("Importa", "Dati generali azienda")
        Dim righe As String() = Lista(f)
        Assert.Equal({"Hotel Bellavista S.r.l.|01122334455|Lungarno Vespucci 20|Firenze|FI|50123|055 201020|055 201021|info@bellavista.example.it|www.bellavista.example.it"}, righe)
        Assert.Equal(String.Format(Fatto, 0, 1), Trasferisci(f))
        ' The SELECT lists the Azienda columns in the same order as the list's cells, so the list
        ' row and the stored row compare as identical "|"-joined strings.
        Assert.Equal(righe, Sql("SELECT RagSoc, Iva, Indirizzo, Città, Prov, Cap, Tel, Fax, Mail, Internet FROM Azienda"))
        Dim logo As String = IO.Path.Combine(Cartella, "Bianco.bmp")
        ' The Immagine column is checked only by its byte length, which must equal the size of
        ' Bianco.bmp in the test folder.
        Assert.Equal({IO.File.ReadAllBytes(logo).Length.ToString()}, Sql("SELECT length(Immagine) FROM Azienda"))
        ' The logo is opened for reading only, so a program that has it open for reading does not stop it.
        Sql("UPDATE Azienda SET Immagine = NULL")
        Using lettore As New IO.FileStream(logo, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Assert.Equal(String.Format(Fatto, 0, 1), Trasferisci(f))
        End Using
        ' The logo comes back after Immagine was cleared, so each transfer writes the image again
        ' rather than keeping the stored one.
        Assert.Equal({IO.File.ReadAllBytes(logo).Length.ToString()}, Sql("SELECT length(Immagine) FROM Azienda"))
    End Sub

    <Fact>
    Public Sub ElencoClienti()
        Dim f As frmMain = Elenca("Importa", "Elenco clienti")
        ' The client list has 21 cells, while the Clienti table receives only part of them. The
        ' bank cells (bank, ABI, CAB, CC, CIN) end up in Aziende, as ElencoAziende shows. The last
        ' cell becomes Note.
        Assert.Equal({"1|Rossi Mario|Via Roma 12|Firenze|50123|FI|01234567890|RSSMRA70A01D612X|055 123456|333 1234567|055 123457|mario.rossi@example.it|www.rossi.example.it|Mario Rossi|Banca Toscana|03069|02800|000012345678|X||Cliente abituale",
                      "2|Dell'Orto S.p.A.|Viale Europa 5|Milano|20121|MI|09876543210|09876543210|02 987654||02 987655|info@dellorto.example.it|www.dellorto.example.it|Luca Dell'Orto|Banca Lombarda|05034|01600|000000098765|K||"}, Lista(f))
        Assert.Equal(String.Format(Fatto, 2, 0), Trasferisci(f))
        ' The list's name goes into Cognome and its contact into Nome, for example "Rossi Mario"
        ' and "Mario Rossi". Sconto 0,00 and Privacy No are not in the list and come from the
        ' table's defaults.
        Assert.Equal({"1|Rossi Mario|Mario Rossi|Via Roma 12|Firenze|50123|FI|01234567890|RSSMRA70A01D612X|055 123456|333 1234567|055 123457|mario.rossi@example.it|www.rossi.example.it|Cliente abituale|0,00|No",
                      "2|Dell'Orto S.p.A.|Luca Dell'Orto|Viale Europa 5|Milano|20121|MI|09876543210|09876543210|02 987654||02 987655|info@dellorto.example.it|www.dellorto.example.it||0,00|No"},
                     Sql("SELECT Id, Cognome, Nome, Indirizzo, Città, CAP, Provincia, Piva, CodFisc, TelCasa, TelUfficio, Fax, Email, Internet, Note, Sconto, Privacy FROM Clienti"))
    End Sub

    <Fact>
    Public Sub ElencoFornitori()
        Dim f As frmMain = Elenca("Importa", "Elenco fornitori")
        ' Only the first cell of each row is checked: the listed codes are 3 and 4, but the stored
        ' Ids come out as 1 and 2, so a supplier's code does not become its Id.
        Assert.Equal({"3", "4"}, Lista(f).Select(Function(r) r.Split("|"c)(0)))
        Assert.Equal(String.Format(Fatto, 2, 0), Trasferisci(f))
        Assert.Equal({"1|Forniture Alberghiere S.r.l.|Anna Neri|Via Po 8|Torino|10123|TO|05555555555|011 555555|ordini@forniture.example.it|Consegna il martedì",
                      "2|Caseificio Bianchi|Giuseppe Bianchi|Località Prato 3|Parma|43121|PR|07777777777|0521 777777|latte@bianchi.example.it|"},
                     Sql("SELECT Id, RagSociale, Contatto, Indirizzo, Città, CAP, Provincia, Piva, TelCasa, Email, Note FROM Fornitori"))
    End Sub

    <Fact>
    Public Sub ElencoAziende()
        Dim f As frmMain = Elenca("Importa", "Elenco aziende")
        Assert.Equal(2, Lista(f).Length)
        Assert.Equal(String.Format(Fatto, 2, 0), Trasferisci(f))
        ' The IBAN column holds IT, two check digits, then CIN, ABI, CAB and CC in a row. For
        ' example, IT60 + X + 03069 + 02800 + 000012345678 gives IT60X0306902800000012345678.
        Assert.Equal({"Rossi Mario|Banca Toscana|03069|02800|000012345678|X|IT60X0306902800000012345678",
                      "Dell'Orto S.p.A.|Banca Lombarda|05034|01600|000000098765|K|IT40K0503401600000000098765"},
                     Sql("SELECT RagSociale, Banca, ABI, CAB, CC, CIN, IBAN FROM Aziende"))
    End Sub

    <Fact>
    Public Sub ElencoArticoli()
        Dim f As frmMain = Elenca("Importa", "Elenco articoli")
        Assert.Equal({"A001|Acqua minerale 1 l|PZ|0,35|8001234567890||", "A002|Caffè in grani|KG|18,90|8009876543210||Miscela bar"}, Lista(f))
        Assert.Equal(String.Format(Fatto, 2, 0), Trasferisci(f))
        ' The list's sixth cell is empty and its seventh is the note. The stored Note takes
        ' "Miscela bar", and Categoria holds a single space.
        Assert.Equal({"A001|Acqua minerale 1 l|PZ|0,35|8001234567890|| ", "A002|Caffè in grani|KG|18,90|8009876543210|Miscela bar| "},
                     Sql("SELECT Codice, Descrizione, UnitàMisura, PrezzoAcquisto, CodBarre, Note, Categoria FROM Articoli"))
        ' Each unit of measure used by the articles is added once to UnitàMisura, and both
        ' articles share one shelf, stored once as " ".
        Assert.Equal({"PZ", "KG"}, Sql("SELECT Descrizione FROM UnitàMisura"))
        Assert.Equal({" "}, Sql("SELECT Descrizione FROM Scaffali"))
    End Sub

    <Fact>
    Public Sub PrimaNota()
        Dim f As frmMain = Elenca("Importa", "Prima nota")
        Assert.Equal({"05/03/2026|Incasso camere|1.250,50|||||", "16/03/2026|Acquisto forniture||320,00||||"}, Lista(f))
        Assert.Equal(String.Format(Fatto, 2, 0), Trasferisci(f))
        ' Empty amount cells are stored as 0,00. A value written with a thousands separator, such
        ' as 1.250,50, keeps its amount.
        Assert.Equal({"05/03/2026|Incasso camere|1.250,50|0,00|0,00|0,00|0,00|0,00", "16/03/2026|Acquisto forniture|0,00|320,00|0,00|0,00|0,00|0,00"},
                     Sql("SELECT Data, Descrizione, EntrateCassa, UsciteCassa, VersamentiBanca, PrelieviBanca, EntrateVarie, UsciteVarie FROM PrimaNota"))
    End Sub

    ''' <summary>
    ''' The list holds names, so a name containing a comma would break the Split used here. The
    ''' data-type label need not match the table name, for example "Tipo pagamento" goes into
    ''' ModPagamento.
    ''' </summary>
    <Theory>
    <InlineData("Nazioni", "Nazioni", "Italia,Francia,Germania")>
    <InlineData("Attività", "Attività", "Albergo,Ristorante")>
    <InlineData("Categorie merceologiche", "CategorieMerce", "Bevande,Alimentari")>
    <InlineData("Tipo pagamento", "ModPagamento", "Contanti,Ri.Ba. 30 giorni")>
    <InlineData("Magazzini", "Magazzini", "Magazzino centrale,Cantina")>
    Public Sub TabelleDescrittive(ByVal tipoDati As String, ByVal tabella As String, ByVal nomi As String)
        Dim f As frmMain = Elenca("Importa", tipoDati)
        Assert.Equal(nomi.Split(","c), Lista(f))
        ' The local table starts empty, so every listed name counts as added.
        Assert.Equal(String.Format(Fatto, Lista(f).Length, 0), Trasferisci(f))
        Assert.Equal(nomi.Split(","c), Sql("SELECT Descrizione FROM " & tabella))
    End Sub

End Class
