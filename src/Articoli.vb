''' <summary>
''' A local article, written into Articoli on the module's ConnString and keyed by its Codice. Each
''' property goes to the column of its own name, which CaricaArticoliHs reads back.
''' </summary>
Public Class Articoli
    Inherits Record

    ''' <summary>
    ''' Codice is both a written column and the key. An UPDATE sets Codice = ? as well as matching
    ''' WHERE Codice = ?, so a key that differs from the property changes the row's code.
    ''' </summary>
    Public Property Codice As String
    Public Property Descrizione As String
    Public Property Fornitore As String
    Public Property UnitàMisura As String
    Public Property CodBarre As String
    Public Property Categoria As String
    Public Property Magazzino As String
    Public Property Ubicazione As String
    Public Property Scaffale As String
    ''' <summary>
    ''' The numeric properties default to 0, so any left unset are written as 0 rather than NULL.
    ''' PrezzoAcquisto is a string that keeps a decimal comma, such as "0,40".
    ''' </summary>
    Public Property SituazioneScorta As Integer
    Public Property PrezzoAcquisto As String
    Public Property Giacenza As Double
    Public Property Carico As Double
    Public Property Scarico As Double
    Public Property ScortaMin As Double
    Public Property ValCarico As Double
    Public Property ValScarico As Double
    Public Property ValAttuale As Double
    Public Property ProduttoreVino As String
    Public Property RegioneVino As String
    Public Property ZonaVino As String
    Public Property AnnoVino As String
    Public Property FormatoVino As String
    Public Property ScansiaVino As String
    Public Property Immagine As String
    Public Property Note As String

    ''' <summary>
    ''' ConnString is read when the object is built, so a later change to it does not reach an
    ''' existing instance.
    ''' </summary>
    Public Sub New()
        MyBase.New(ConnString, "Codice")
    End Sub

    ''' <summary>
    ''' There are 26 columns: an INSERT carries 26 placeholders, and an UPDATE binds 27 values, the
    ''' key last.
    ''' </summary>
    Protected Overrides Function Campi() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"Codice", Codice}, {"Descrizione", Descrizione}, {"Fornitore", Fornitore},
            {"UnitàMisura", UnitàMisura}, {"CodBarre", CodBarre}, {"Categoria", Categoria},
            {"Magazzino", Magazzino}, {"Ubicazione", Ubicazione}, {"Scaffale", Scaffale},
            {"SituazioneScorta", SituazioneScorta}, {"PrezzoAcquisto", PrezzoAcquisto},
            {"Giacenza", Giacenza}, {"Carico", Carico}, {"Scarico", Scarico}, {"ScortaMin", ScortaMin},
            {"ValCarico", ValCarico}, {"ValScarico", ValScarico}, {"ValAttuale", ValAttuale},
            {"ProduttoreVino", ProduttoreVino}, {"RegioneVino", RegioneVino}, {"ZonaVino", ZonaVino},
            {"AnnoVino", AnnoVino}, {"FormatoVino", FormatoVino}, {"ScansiaVino", ScansiaVino},
            {"Immagine", Immagine}, {"Note", Note}}
    End Function

End Class
