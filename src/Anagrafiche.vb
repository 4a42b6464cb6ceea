Namespace Anagrafiche

    ''' <summary>
    ''' What a client (Clienti) and a company (Fornitori, Aziende) record have in common. Each
    ''' property goes to the column that CaricaClientiHs, CaricaFornitoriHs and
    ''' CaricaAziendeClientiHs read back; one that no loader reads goes to a column of its own name.
    ''' The key is the Id.
    ''' </summary>
    Public MustInherit Class Anagrafica
        Inherits Record

        ''' <summary>
        ''' Every property is a String, DataNascita and Sconto included. Campi hands them on
        ''' unchanged, so Record.Scrivi binds each one as text and turns one left Nothing into
        ''' DBNull.
        ''' </summary>
        Public Property Titolo As String
        Public Property DataNascita As String
        Public Property PIva As String
        Public Property CodFisc As String
        ''' <summary>
        ''' Indirizzo1 is written to the column "Indirizzo", PIva to "Piva" and Cap to "CAP"; the
        ''' column names in Campi decide where each value goes, not the property names.
        ''' </summary>
        Public Property Indirizzo1 As String
        Public Property Città As String
        Public Property Cap As String
        Public Property Provincia As String
        Public Property Regione As String
        Public Property Nazione As String
        Public Property TipoCliente As String
        Public Property NumeroDoc As String
        Public Property Sconto As String
        Public Property Iva As String
        Public Property TelCasa As String
        Public Property TelUfficio As String
        Public Property Cell As String
        Public Property Fax As String
        Public Property Email As String
        Public Property Internet As String
        Public Property Immagine As String
        Public Property Note As String
        Public Property Privacy As String

        ''' <summary>
        ''' Only the derived Cliente and AziendaCliente call this. It fixes the key column to "Id",
        ''' which ModificaDati puts in its WHERE clause.
        ''' </summary>
        Protected Sub New(ByVal strConn As String)
            MyBase.New(strConn, "Id")
        End Sub

        ''' <summary>
        ''' A new dictionary is built on each call, so an override can Add its own columns to the
        ''' result without affecting another call. Keys and Values come from the same dictionary, so
        ''' column names and bound values stay paired. Its 23 entries mean a Cliente writes 25
        ''' columns: its INSERT has 25 placeholders, and its UPDATE binds 26 values once the key is
        ''' added.
        ''' </summary>
        Protected Overrides Function Campi() As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object) From {
                {"Titolo", Titolo}, {"DataNascita", DataNascita}, {"Piva", PIva}, {"CodFisc", CodFisc},
                {"Indirizzo", Indirizzo1}, {"Città", Città}, {"CAP", Cap}, {"Provincia", Provincia},
                {"Regione", Regione}, {"Nazione", Nazione}, {"TipoCliente", TipoCliente},
                {"NumeroDoc", NumeroDoc}, {"Sconto", Sconto}, {"Iva", Iva}, {"TelCasa", TelCasa},
                {"TelUfficio", TelUfficio}, {"Cell", Cell}, {"Fax", Fax}, {"Email", Email},
                {"Internet", Internet}, {"Immagine", Immagine}, {"Note", Note}, {"Privacy", Privacy}}
        End Function
    End Class

    ''' <summary>
    ''' A local client, written into Clienti.
    ''' </summary>
    Public Class Cliente
        Inherits Anagrafica

        ''' <summary>
        ''' Cognome and Nome are stored in separate columns.
        ''' </summary>
        Public Property Cognome As String
        Public Property Nome As String

        Public Sub New(ByVal strConn As String)
            MyBase.New(strConn)
        End Sub

        ''' <summary>
        ''' Dictionary.Add throws on a name already present. A column added here must therefore
        ''' differ from the 23 of Anagrafica.Campi: adding "Note" again would fail before any SQL
        ''' runs.
        ''' </summary>
        Protected Overrides Function Campi() As Dictionary(Of String, Object)
            Dim colonne As Dictionary(Of String, Object) = MyBase.Campi()
            colonne.Add("Cognome", Cognome)
            colonne.Add("Nome", Nome)
            Return colonne
        End Function
    End Class

    ''' <summary>
    ''' A local company, a supplier or a company client, written into Fornitori or Aziende, which
    ''' have the same columns.
    ''' </summary>
    Public Class AziendaCliente
        Inherits Anagrafica

        ''' <summary>
        ''' The bank coordinates are strings, so leading zeros in codes such as ABI or CAB are kept
        ''' as typed.
        ''' </summary>
        Public Property RagSociale As String
        Public Property Contatto As String
        Public Property Banca As String
        Public Property Abi As String
        Public Property Cab As String
        Public Property Cc As String
        Public Property Cin As String
        Public Property Iban As String

        ''' <summary>
        ''' One class serves both Fornitori and Aziende: the table is the argument the caller passes
        ''' to InserisciDati or ModificaDati.
        ''' </summary>
        Public Sub New(ByVal strConn As String)
            MyBase.New(strConn)
        End Sub

        ''' <summary>
        ''' The base's 23 columns plus these 8 give 31. The bank columns are written upper-case here
        ''' ("ABI", "CAB", "CC", "CIN", "IBAN"), while Azienda writes "Abi", "Cab", "Cc", "Cin",
        ''' "Iban".
        ''' </summary>
        Protected Overrides Function Campi() As Dictionary(Of String, Object)
            Dim colonne As Dictionary(Of String, Object) = MyBase.Campi()
            colonne.Add("RagSociale", RagSociale)
            colonne.Add("Contatto", Contatto)
            colonne.Add("Banca", Banca)
            colonne.Add("ABI", Abi)
            colonne.Add("CAB", Cab)
            colonne.Add("CC", Cc)
            colonne.Add("CIN", Cin)
            colonne.Add("IBAN", Iban)
            Return colonne
        End Function
    End Class

    ''' <summary>
    ''' The general data of the local company, the one record of Azienda, keyed by its Id.
    ''' Immagine holds the logo's bytes.
    ''' </summary>
    Public Class Azienda
        Inherits Record

        ''' <summary>
        ''' Codice has no entry in Campi, so neither InserisciDati nor ModificaDati writes it; the
        ''' row is addressed through the key passed to ModificaDati.
        ''' </summary>
        Public Property Codice As Integer
        Public Property RagSociale As String
        Public Property Piva As String
        Public Property Indirizzo As String
        Public Property Città As String
        Public Property Provincia As String
        Public Property Cap As String
        Public Property Telefono As String
        Public Property Fax As String
        Public Property Email As String
        Public Property Internet As String
        Public Property Descrizione As String
        Public Property CodFisc As String
        Public Property Rea As String
        Public Property Iri As String
        Public Property Nazione As String
        Public Property PercorsoImg As String
        Public Property Attività As String
        Public Property PercorsoDB As String
        Public Property TipoPagamento As String
        Public Property Banca As String
        Public Property Cin As String
        Public Property Abi As String
        Public Property Cab As String
        Public Property Cc As String
        Public Property Iban As String
        ''' <summary>
        ''' Only String values get their doubled quotes undone in Scrivi. The byte array is bound as
        ''' it is, and an image left Nothing is written as DBNull.
        ''' </summary>
        Public Property Immagine As Byte()

        Public Sub New(ByVal strConn As String)
            MyBase.New(strConn, "Id")
        End Sub

        ''' <summary>
        ''' Several columns differ from their properties: RagSociale goes to RagSoc, Piva to Iva,
        ''' Provincia to Prov, Telefono to Tel and Email to Mail. With 26 entries, an UPDATE binds
        ''' 27 values, the Id last.
        ''' </summary>
        Protected Overrides Function Campi() As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object) From {
                {"RagSoc", RagSociale}, {"Iva", Piva}, {"Indirizzo", Indirizzo}, {"Città", Città},
                {"Prov", Provincia}, {"Cap", Cap}, {"Tel", Telefono}, {"Fax", Fax}, {"Mail", Email},
                {"Internet", Internet}, {"Descrizione", Descrizione}, {"CodFisc", CodFisc},
                {"Rea", Rea}, {"Iri", Iri}, {"Nazione", Nazione}, {"PercorsoImg", PercorsoImg},
                {"Attività", Attività}, {"PercorsoDB", PercorsoDB}, {"TipoPagamento", TipoPagamento},
                {"Banca", Banca}, {"Cin", Cin}, {"Abi", Abi}, {"Cab", Cab}, {"Cc", Cc},
                {"Iban", Iban}, {"Immagine", Immagine}}
        End Function
    End Class

End Namespace
