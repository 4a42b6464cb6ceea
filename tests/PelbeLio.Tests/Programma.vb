Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Mono.Data.Sqlite

' The tests share one window, one sample data folder and one local database.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's window on one thread of its own, as the program runs it, so that frmMain's
''' default instance is the same for the window and for Procedure. Each test starts from the sample
''' data and an empty local database made from the schema. The message boxes the code shows are
''' closed by a timer and their texts kept in Messaggi.
''' </summary>
Public NotInheritable Class Programma

    Public Shared ReadOnly Cartella As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly Database As String = Path.Combine(Cartella, "Hs3.db")
    Public Shared ReadOnly Messaggi As New List(Of String)
    ''' <summary>
    ''' The closing message of every transfer, with the counts of added and updated rows.
    ''' </summary>
    Public Const Fatto As String = "Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati."
    Private Shared ReadOnly lavori As New BlockingCollection(Of Action)

    Shared Sub New()
        Dim t As New Thread(AddressOf Ciclo) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
    End Sub

    Private Shared Sub Ciclo()
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, AddressOf ChiudiMessaggi
        timer.Start()
        For Each lavoro As Action In lavori.GetConsumingEnumerable()
            lavoro()
        Next
    End Sub

    Private Shared Sub ChiudiMessaggi(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            Dim testo As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If testo IsNot Nothing Then
                Messaggi.Add(CStr(testo.GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs azione on the window's thread and waits for it; its exception is thrown again here.
    ''' </summary>
    Public Shared Sub Esegui(ByVal azione As Action)
        Dim errore As Exception = Nothing
        Using fatto As New ManualResetEventSlim()
            lavori.Add(Sub()
                           Try
                               azione()
                           Catch ex As Exception
                               errore = ex
                           Finally
                               fatto.Set()
                           End Try
                       End Sub)
            fatto.Wait()
        End Using
        If errore IsNot Nothing Then Throw New TargetInvocationException(errore)
    End Sub

    ''' <summary>
    ''' Lays the sample data and an empty local database, writes Lanterex.Hospitality.txt (none
    ''' when operazione is Nothing) and opens a new window, as a start does.
    ''' </summary>
    Public Shared Function Apri(ByVal operazione As String, Optional ByVal tipoDati As String = "Nazioni") As frmMain
        For Each file As String In Directory.GetFiles(Path.Combine(Cartella, "Campione"))
            IO.File.Copy(file, Path.Combine(Cartella, "Database", Path.GetFileName(file)), True)
        Next
        IO.File.Delete(Database)
        Sql(IO.File.ReadAllText(Path.Combine(Cartella, "Hs3.sql")))
        Dim config As String = Path.Combine(Cartella, "Lanterex.Hospitality.txt")
        IO.File.Delete(config)
        If operazione IsNot Nothing Then
            IO.File.WriteAllLines(config, {"Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Database, operazione, tipoDati})
        End If
        Messaggi.Clear()
        Dim finestra As frmMain = Nothing
        Esegui(Sub()
                   Global.PelbeLio.My.MyProject.Forms.frmMain = Nothing
                   finestra = Global.PelbeLio.My.MyProject.Forms.frmMain
                   finestra.Show()
               End Sub)
        Return finestra
    End Function

    ''' <summary>
    ''' Opens the window, runs locali on the local database, loads the first company (which lists
    ''' the data type) and checks every row.
    ''' </summary>
    Public Shared Function Elenca(ByVal operazione As String, ByVal tipoDati As String, ParamArray ByVal locali As String()) As frmMain
        Dim finestra As frmMain = Apri(operazione, tipoDati)
        For Each testo As String In locali
            Sql(testo)
        Next
        Esegui(Sub()
                   finestra.cmdCaricaAzienda.PerformClick()
                   finestra.cmdSelezionaTutto.PerformClick()
               End Sub)
        Return finestra
    End Function

    ''' <summary>
    ''' Clicks the transfer button and gives back the closing message.
    ''' </summary>
    Public Shared Function Trasferisci(ByVal finestra As frmMain) As String
        Messaggi.Clear()
        Esegui(Sub() finestra.cmdTrasferisciDati.PerformClick())
        Return String.Join(" / ", Messaggi)
    End Function

    ''' <summary>
    ''' The texts of the list, a row a string, its cells joined by "|".
    ''' </summary>
    Public Shared Function Lista(ByVal finestra As frmMain) As String()
        Return finestra.lvwElencoDati.Items.Cast(Of ListViewItem)().Select(Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToArray()
    End Function

    ''' <summary>
    ''' Runs sql on the local database and gives back its rows, cells joined by "|".
    ''' </summary>
    Public Shared Function Sql(ByVal testo As String, ParamArray ByVal valori As Object()) As String()
        Dim righe As New List(Of String)
        Using cn As New SqliteConnection("Data Source=" & Database)
            cn.Open()
            Using cmd As New SqliteCommand(testo, cn)
                For Each valore As Object In valori
                    cmd.Parameters.Add(New SqliteParameter With {.Value = valore})
                Next
                Using dr As SqliteDataReader = cmd.ExecuteReader()
                    Do While dr.Read()
                        righe.Add(String.Join("|", Enumerable.Range(0, dr.FieldCount).Select(Function(i) dr(i).ToString())))
                    Loop
                End Using
            End Using
        End Using
        Return righe.ToArray()
    End Function

    ''' <summary>
    ''' The management program's table as the files hold it, read anew, rows as "|"-joined cells.
    ''' </summary>
    Public Shared Function Gestionale(ByVal tabella As Lanterex.Data.DataProvider.DataKeys, ParamArray ByVal colonne As String()) As String()
        Dim dp As New Lanterex.Data.DataProvider With {.DatabasePath = Path.Combine(Cartella, "Database"), .ActiveCompanyId = 1}
        dp.LoadCompanyData()
        Return dp.GetData(tabella).Cast(Of DataRowView)().Select(Function(r) String.Join("|", colonne.Select(Function(c) r(c).ToString()))).ToArray()
    End Function

End Class
