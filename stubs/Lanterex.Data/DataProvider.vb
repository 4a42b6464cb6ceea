' Stand-in for the management program's data library (Lanterex.Data), which no registry serves.
' It keeps the company list in Aziende.xml and each company's tables in Azienda<Id>.xml under
' DatabasePath, as DataSet XML with its schema: the Load calls read them, UpdateCompany writes the
' active company back.
Imports System.IO

Public Class DataProvider

    Public Enum DataKeys
        Companies
        ClientiAnagrafiche
        AziendeInterne
        Nazioni
        Attività
        CategorieMerciologiche
        ModalitàPagamento
        Magazzini
        MovimentiContabili
        Articoli
    End Enum

    Public Property DatabasePath As String
    Public Property ActiveCompanyId As Integer
    ''' <summary>
    ''' When True, a small loading window shows while LoadConfigData or LoadCompanyData runs.
    ''' </summary>
    Public Property ShouldShowLoadingDialog As Boolean

    Private config As New DataSet
    Private company As New DataSet

    Public Sub LoadConfigData()
        config = Read("Aziende.xml")
    End Sub

    Public Sub LoadCompanyData()
        company = Read(CompanyFile())
    End Sub

    ''' <summary>
    ''' A new view over the loaded table, so a filter or sort set by one caller does not reach the
    ''' next; rows added through it land in the table.
    ''' </summary>
    Public Function GetData(ByVal key As DataKeys) As DataView
        Dim ds As DataSet = If(key = DataKeys.Companies, config, company)
        Return New DataView(ds.Tables(key.ToString()))
    End Function

    ''' <summary>
    ''' Saves the active company's data, the table of key among it. The second argument is not
    ''' used by the stand-in.
    ''' </summary>
    Public Sub UpdateCompany(ByVal key As DataKeys, ByVal reload As Boolean)
        company.AcceptChanges()
        Using f As New FileStream(Path.Combine(DatabasePath, CompanyFile()), FileMode.Create)
            company.WriteXml(f, XmlWriteMode.WriteSchema)
        End Using
    End Sub

    Private Function CompanyFile() As String
        Return "Azienda" & ActiveCompanyId & ".xml"
    End Function

    Private Function Read(ByVal file As String) As DataSet
        Dim window As Form = Nothing
        If ShouldShowLoadingDialog Then
            window = New Form With {.Text = "Caricamento dati in corso...", .ClientSize = New Size(280, 40),
                .StartPosition = FormStartPosition.CenterScreen, .ControlBox = False, .ShowInTaskbar = False}
            window.Controls.Add(New Label With {.Text = window.Text, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
            window.Show()
            window.Refresh()
        End If
        Try
            Dim ds As New DataSet
            Using f As New FileStream(Path.Combine(DatabasePath, file), FileMode.Open, FileAccess.Read)
                ds.ReadXml(f, XmlReadMode.ReadSchema)
            End Using
            Return ds
        Finally
            If window IsNot Nothing Then window.Close()
        End Try
    End Function

End Class
