#Region " Imports Section "

Imports Elegant.Ui
Imports Lanterex.Data


#End Region

Public Class frmMain
    ''' <summary>
    ''' The first field of the configuration file is also stored in Me.Tag, alongside this field.
    ''' </summary>
    Dim ConnString As String
    ''' <summary>
    ''' This is set only from the configuration file and decides between the import and export paths
    ''' in both the Aggiorna and transfer handlers.
    ''' </summary>
    Dim tipoOperazione As String
    ''' <summary>
    ''' This is set only from the configuration file and selects which loader and which transfer
    ''' routine run.
    ''' </summary>
    Dim tipoDati As String

    ''' <summary>
    ''' The provider is created with the form. DatabasePath has to be set on it before any loading.
    ''' </summary>
    Public WithEvents DataProvider As New Lanterex.Data.DataProvider()

    Sub New()

        ' The license key is assigned before InitializeComponent so it is already set when the
        ' Elegant UI controls are created.
        RibbonLicenser.LicenseKey = "XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX" ' Put Elegant UI Ribbon Control license key here.

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' voglio caricare database access
            ' sulla cartella in cui installo l'app ci deve essere una cartella di nome Database e lì dentro ci saranno i file con i dati di Access

            ' metto il Database path in code
            DataProvider.DatabasePath = Application.StartupPath & "\Database"

            ' setto il cursore a clessidra
            Cursor.Current = Cursors.WaitCursor

            ' DatabasePath must already be set here, since LoadConfigData reads the company list
            ' from it.
            SetStatus("Caricamento dati di configurazione in corso...")

            ' Carica i dati di configurazione (Aziende)
            DataProvider.LoadConfigData()


            ' Ripristino il cursore
            Cursor.Current = Cursors.Default

            ' setto le proprieta' sul combo delle aziende
            cmbAzienda.ValueMember = "Id"
            ' ValueMember and DisplayMember are set before DataSource so the binding uses them
            ' from the start.
            cmbAzienda.DisplayMember = "Nome"

            ' carica nel combo delle aziende i valori dal database con id e nome azienda
            cmbAzienda.DataSource = DataProvider.GetData(Lanterex.Data.DataProvider.DataKeys.Companies)


            ' imposto il focus sul cmbAzienda
            cmbAzienda.Enabled = True
            ' Focus goes to the load button, which is the first action the status message asks
            ' for.
            cmdCaricaAzienda.Select()

            ' Imposto lo stato della checkbox 
            Me.ckbVisCaricaDati.Checked = True

            'Leggi il file di configurazione del programma
            LeggiFileLanterexHospitality()

            ' Ripristino lo stato della statusbar
            SetStatus("Per caricare i dati premere sul pulsante 'Carica dati Azienda'.")

        Catch ex As Exception
            ' After showing the message, the exception is rethrown to the caller of Load.
            MessageBox.Show(ex.Message, "Hospitality Solution 3", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' lancio l'eccezione.
            Throw ex
        End Try
    End Sub

#Region " CaricaAzienda "

    Private Sub cmdCaricaAzienda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCaricaAzienda.Click
        ' selezionata azienda
        If cmbAzienda.SelectedValue IsNot Nothing Then
            Try
                ' setto il cursore a clessidra
                Cursor.Current = Cursors.WaitCursor

                ' SelectedValue is the bound Id, not the name. For example, company Id 3 shows
                ' "Caricamento azienda 3 in corso...".
                SetStatus(String.Format("Caricamento azienda {0} in corso...", cmbAzienda.SelectedValue.ToString()))

                ' Carica i dati dell'azienda selezionata
                ' setto l'id dell'azienda da leggere attiva
                DataProvider.ActiveCompanyId = CType(cmbAzienda.SelectedValue, Integer)

                ' ActiveCompanyId has to be assigned before this call, which loads the data of
                ' that company.
                DataProvider.LoadCompanyData()

                ' ripristino la statusbar
                SetStatus()

                ' Abilito il pulsante per l'aggiornamento dei dati
                cmdAggiornaDati.Enabled = True

                ' inserito su richiesta del cliente
                cmdAggiornaDati.PerformClick()


                ' Ripristino il cursore
                Cursor.Current = Cursors.Default

            Catch ex As Exception
                ' The message is shown and the exception is rethrown, so the Aggiorna button stays
                ' as it was before the failure.
                MessageBox.Show("Si è verifcato un errore durante il caricamento dei dati aziendali", "LoadCompanyData Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                ' throw the exception.
                Throw ex
            End Try
        Else
            ' Non ci sono dati da caricare
            Beep()

        End If
    End Sub
#End Region

#Region " CaricaLvw "

    ''' <summary>
    ''' Refresh repaints the label at once, because the work that follows runs on the UI thread and
    ''' would otherwise delay painting until it ends. Calling with no argument clears the message.
    ''' </summary>
    Public Sub SetStatus(Optional ByVal status As String = "")
        ' Imposta il messaggio di stato dell'applicazione
        ' visualizzato nella finestra di stato (in basso)
        Me.lblMessaggio.Text = status
        Me.lblMessaggio.Refresh()

    End Sub

#End Region

#Region " LeggiConfigurazioneHospitality3 "
    Private Sub LeggiFileLanterexHospitality()

        Try
            ' The array holds three fields (indices 0 to 2): connection string, operation type and
            ' data type, in that order. Input reads comma- or line-delimited fields, so a value
            ' containing a comma must be quoted in the file.
            Dim strconnstring(2) As String

            ' Verifico se esiste il file di configurazione
            If System.IO.File.Exists(Application.StartupPath + "\Lanterex.Hospitality.txt") Then

                ' Apre il file di testo con i dati di configurazione
                FileOpen(1, Application.StartupPath & "\Lanterex.Hospitality.txt", OpenMode.Input)

                ' Legge il file di testo con i dati di configurazione
                Dim i As Integer = 0
                ' End Of File funzione di VB.NET ritorna true se si è raggiunta la fine del file
                While Not EOF(1)

                    ' Legge una linea del file di testo con i dati di configurazione
                    ' ed assegna il dato all'elemento dell'array
                    Input(1, strconnstring(i))

                    ' Incrementa l'array
                    i = i + 1

                End While

                ' When the file has fewer than three fields, the missing ones stay Nothing. When
                ' the file does not exist, none of these fields is assigned and the designer texts
                ' remain.
                Me.Tag = strconnstring(0)
                ConnString = strconnstring(0)
                tipoOperazione = strconnstring(1)
                tipoDati = strconnstring(2)

                ' Verifica che tipo di operazione verrà effettuata
                If tipoOperazione = "Importa" Then
                    Me.Text = "Hospitality Solution 3 -  Importazione dati dal Gestionale Lanterex"
                    Me.grbElencoDati.Text = "Elenco dati che verranno importati in Hospitality Solution 3"
                Else
                    Me.Text = "Hospitality Solution 3 -  Esportazione dati nel Gestionale Lanterex"
                    Me.grbElencoDati.Text = "Elenco dati che verranno esportati nel Gestionale Lanterex"
                End If

                ' Carica il testo dopo il carattere & nella nome chiave di accesso rapido sul pulsante
                Me.cmdTrasferisciDati.Text = "&" & tipoOperazione


            End If
        Catch ex As Exception
            ' A read error is only reported. The fields read before the error keep their values,
            ' and Load goes on.
            MessageBox.Show(ex.Message, "Hospitality Solution 3", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Chiude il file di testo
            FileClose(1)
        End Try

    End Sub

#End Region

#Region " Frame con le varie opzioni di caricamento  "

    ''' <summary>
    ''' The dialog flag always follows the checkbox, including the change made during Load.
    ''' </summary>
    Private Sub ckbVisCaricaDati_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbVisCaricaDati.CheckedChanged
        'set the dataProvider.ShouldShowLoadingDialog flag to the checkbox Checked property.
        DataProvider.ShouldShowLoadingDialog = ckbVisCaricaDati.Checked
    End Sub

    ' Seleziona Tutto
    Private Sub cmdSelezionaTutto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelezionaTutto.Click
        Try
            ' Each change of Checked raises the list view's item-check events once per row.
            For i As Integer = 0 To lvwElencoDati.Items.Count - 1
                '' Selezione Riga
                lvwElencoDati.Items(i).Checked = True

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hospitality Solution 3", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ' Deseleziona Tutto
    Private Sub cmdDeselezionaTutto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeselezionaTutto.Click
        Try

            ' Each row is unchecked one by one; with no rows the loop body never runs.
            For i As Integer = 0 To lvwElencoDati.Items.Count - 1
                '' Selezione Riga
                lvwElencoDati.Items(i).Checked = False

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hospitality Solution 3", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try


    End Sub

    ' Clikka su aggiorna
    Private Sub cmdAggiornaDati_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAggiornaDati.Click
        ' Every loader receives the same list view and fills it for the configured data type.
        ' Select all, deselect all and transfer become available only after this point.
        Try

            ' verifica che tipo di operazione effettuare
            If tipoOperazione = "Importa" Then

                ' Verifica quali dati visualizzare
                Select Case UCase(tipoDati)

                    Case "DATI GENERALI AZIENDA"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaDatiAziendaAmica(Me.lvwElencoDati)

                    Case "ELENCO CLIENTI"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaClientiAmica(Me.lvwElencoDati)

                    Case "ELENCO FORNITORI"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaFornitoriAmica(Me.lvwElencoDati)

                    Case "ELENCO AZIENDE"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaAziendeClientiAmica(Me.lvwElencoDati)

                    Case "ELENCO ARTICOLI"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaArticoliAmica(Me.lvwElencoDati)

                    Case "PRIMA NOTA"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaPrimaNotaAmica(Me.lvwElencoDati)

                    Case "NAZIONI"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaNazioniAmica(Me.lvwElencoDati)

                    Case "ATTIVITÀ"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaAttivitàAmica(Me.lvwElencoDati)

                    Case "CATEGORIE MERCEOLOGICHE"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaCategorieMerceAmica(Me.lvwElencoDati)

                    Case "TIPO PAGAMENTO"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaModPagamentoAmica(Me.lvwElencoDati)

                    Case "MAGAZZINI"

                        ' Carica i dati nella listview caso di import del gestionale Lanterex verso Hs3
                        Call CaricaMagazziniAmica(Me.lvwElencoDati)

                End Select


            Else


                ' Verifica quali dati visualizzare
                Select Case UCase(tipoDati)

                    Case "DATI GENERALI AZIENDA"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaDatiAziendaHs(Me.lvwElencoDati)

                    Case "ELENCO CLIENTI"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaClientiHs(Me.lvwElencoDati)

                    Case "ELENCO FORNITORI"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaFornitoriHs(Me.lvwElencoDati)

                    Case "ELENCO AZIENDE"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaAziendeClientiHs(Me.lvwElencoDati)

                    Case "ELENCO ARTICOLI"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaArticoliHs(Me.lvwElencoDati)

                    Case "PRIMA NOTA"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaPrimaNotaHs(Me.lvwElencoDati)

                    Case "NAZIONI"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaNazioniHs(Me.lvwElencoDati)

                    Case "ATTIVITÀ"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaAttivitàHs(Me.lvwElencoDati)

                    Case "CATEGORIE MERCEOLOGICHE"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaCategorieMerceHs(Me.lvwElencoDati)

                    Case "TIPO PAGAMENTO"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaModPagamentoHs(Me.lvwElencoDati)

                    Case "MAGAZZINI"

                        ' Carica i dati nella listview caso di export dell'applicativo Hospitality Solution 3
                        Call CaricaMagazziniHs(Me.lvwElencoDati)

                End Select

            End If

            ' abilita il pulsante seleziona tutto
            Me.cmdSelezionaTutto.Enabled = True

            ' abilita il pulsante deseleziona tutto
            Me.cmdDeselezionaTutto.Enabled = True

            ' abilita il pulsante trasferisci dati
            Me.cmdTrasferisciDati.Enabled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hospitality Solution 3", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    'Trasferisce i dati da un ambiente all'altro
    Private Sub cmdTrasferisciDati_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTrasferisciDati.Click
        ' The import cases leave with Exit Sub and the export cases fall out of the Select. Both
        ' end the same way because nothing follows End If.
        Try

            ' verifica che tipo di operazione effettuare
            If tipoOperazione = "Importa" Then

                ' Verifica quali dati visualizzare
                Select Case UCase(tipoDati)

                    Case "DATI GENERALI AZIENDA"

                        ' esportazione del gestionale Lanterex verso Hs3
                        Call ImportaDatiAziendaAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "ELENCO CLIENTI"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaClientiAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "ELENCO FORNITORI"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaFornitoriAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "ELENCO AZIENDE"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaAziendeClientiAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "ELENCO ARTICOLI"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaArticoliAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "PRIMA NOTA"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaPrimaNotaAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "NAZIONI"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaNazioniAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "ATTIVITÀ"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaAttivitàAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "CATEGORIE MERCEOLOGICHE"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaCategorieMerceAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "TIPO PAGAMENTO"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaModPagamentoAmica(Me.lvwElencoDati)
                        Exit Sub

                    Case "MAGAZZINI"

                        ' Esportazione del gestionale Lanterex verso Hs3
                        Call ImportaMagazziniAmica(Me.lvwElencoDati)
                        Exit Sub

                End Select


            Else


                ' Verifica quali dati visualizzare
                Select Case UCase(tipoDati)

                    Case "DATI GENERALI AZIENDA"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaDatiAziendaHs(Me.lvwElencoDati)

                    Case "ELENCO CLIENTI"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaClientiHs(Me.lvwElencoDati)

                    Case "ELENCO FORNITORI"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaFornitoriHs(Me.lvwElencoDati)

                    Case "ELENCO AZIENDE"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaAziendeClientiHs(Me.lvwElencoDati)

                    Case "ELENCO ARTICOLI"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaArticoliHs(Me.lvwElencoDati)

                    Case "PRIMA NOTA"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaPrimaNotaHs(Me.lvwElencoDati)

                    Case "NAZIONI"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaNazioniHs(Me.lvwElencoDati)

                    Case "ATTIVITÀ"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaAttivitàHs(Me.lvwElencoDati)

                    Case "CATEGORIE MERCEOLOGICHE"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaCategorieMerceHs(Me.lvwElencoDati)

                    Case "TIPO PAGAMENTO"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaModPagamentoHs(Me.lvwElencoDati)

                    Case "MAGAZZINI"

                        ' esportazione dall'applicativo Hospitality Solution 3 verso il gestionale Lanterex
                        Call EsportaMagazziniHs(Me.lvwElencoDati)

                End Select

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Hospitality Solution 3", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
#End Region

End Class
