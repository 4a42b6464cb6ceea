Imports System.IO
Imports System.Data.OleDb
Imports Lanterex.Data

''' <summary>
''' Shared helpers, plus one group of routines per kind of record. The routines ending in Hs read
''' this program's own tables through OleDb. Those ending in Amica read through
''' frmMain.DataProvider. Importa routines write checked list rows into the local tables, and
''' Esporta routines write them through the DataProvider. Every routine catches its own errors,
''' shows them in a message box and returns normally, so callers are never told that a step failed.
''' </summary>
Module Procedure

    'stringhe nome prodotto, messaggi
    Public Const NOME_PRODOTTO As String = "Hospitality Solution 3"
    ''' <summary>
    ''' Zero written with a comma decimal, matching FormattaEuro under Italian settings.
    ''' EsportaPrimaNotaHs compares amount text against this exact string to tell empty amounts.
    ''' </summary>
    Public Const VALORE_ZERO As String = "0,00"
    ''' <summary>
    ''' Every import and export routine below spells out these same opening words inside its own
    ''' String.Format text. Editing this constant therefore leaves their status text and message
    ''' boxes unchanged.
    ''' </summary>
    Public Const MsgDati As String = "Aggiornamento dati completato " & "con succeso!"
    ''' <summary>
    ''' Starts with a backslash because it is appended to Application.StartupPath, which has no
    ''' trailing separator.
    ''' </summary>
    Public Const PERCORSO_IMG_LOGO As String = "\Bianco.bmp"

    ''' <summary>
    ''' Read once, when the module is first touched, so frmMain.Tag must already hold the connection
    ''' string by then. A later change to the Tag does not reach ConnString, cn or the connections
    ''' the routines below build from it.
    ''' </summary>
    Public ConnString As String = frmMain.Tag
    ''' <summary>
    ''' Built once from ConnString and never rebuilt, so it keeps the connection string read when
    ''' the module was first touched. Only the one-field imports use it, passing it to
    ''' VerificaEsistenzaDescrizione. That function opens it when it is closed and closes it in its
    ''' Finally, so between calls it sits closed.
    ''' </summary>
    Dim cn As New OleDbConnection(ConnString)
    ''' <summary>
    ''' Field initializers run in declaration order, so sql (declared below) is still Nothing here
    ''' and cmd starts with no command text. cn and cmd are shared by the description-based imports,
    ''' which pass them to VerificaEsistenzaDescrizione. That function sets CommandText and
    ''' parameters on every call.
    ''' </summary>
    Dim cmd As New OleDbCommand(sql, cn)
    ''' <summary>
    ''' Shared by InserisciDati and InserisciDatiPrimaNota. Each call replaces it with the
    ''' transaction of its own new connection, so one call must finish before the next begins.
    ''' </summary>
    Private tr As OleDbTransaction
    ''' <summary>
    ''' InserisciDati, AggiornaTabella and InserisciDatiPrimaNota each declare a local sql that
    ''' hides this field inside them. Their query text therefore never lands here.
    ''' </summary>
    Private sql As String

    ''' <summary>
    ''' The table names below go into SQL text through String.Format or concatenation with no
    ''' brackets or quoting added. Each one must be valid in a statement exactly as written.
    ''' </summary>
    Public Const TAB_CLIENTI As String = "Clienti"
    Public Const TAB_FORNITORI As String = "Fornitori"
    Public Const TAB_AZIENDE As String = "Aziende"
    Public Const TAB_NAZIONI As String = "Nazioni"
    ''' <summary>
    ''' The accented letter is part of both the identifier and the table name. The name reaches the
    ''' SQL text unchanged, so the database must hold the table under that exact spelling.
    ''' </summary>
    Public Const TAB_ATTIVITÀ As String = "Attività"
    ''' <summary>
    ''' Used by the category import and by ImportaArticoliAmica, which makes sure a single-space row
    ''' exists here; TAB_CATEGORIE holds the same text.
    ''' </summary>
    Public Const TAB_CATEGORIE_MERCE As String = "CategorieMerce"
    Public Const TAB_MOD_PAGAMENTO As String = "ModPagamento"
    ''' <summary>
    ''' Besides the warehouse import, ImportaArticoliAmica passes this name to AggiornaTabella with
    ''' a single space for every checked article.
    ''' </summary>
    Public Const TAB_MAGAZZINI As String = "Magazzini"
    ''' <summary>
    ''' Passed as the tabella argument of InserisciDatiPrimaNota, which concatenates it straight
    ''' into its INSERT text.
    ''' </summary>
    Public Const TAB_PRIMA_NOTA As String = "PrimaNota"
    ''' <summary>
    ''' ImportaArticoliAmica uses it for the Codice existence check and as the table handed to the
    ''' Articoli object's insert and update calls.
    ''' </summary>
    Public Const TAB_ARTICOLI As String = "Articoli"
    ''' <summary>
    ''' Also used as the column name read in CaricaArticoliHs.
    ''' </summary>
    Public Const TAB_UM As String = "UnitàMisura"
    ''' <summary>
    ''' Same table as TAB_CATEGORIE_MERCE; both constants hold "CategorieMerce".
    ''' </summary>
    Public Const TAB_CATEGORIE As String = "CategorieMerce"
    ''' <summary>
    ''' Reached only through AggiornaTabella with a single space from ImportaArticoliAmica. The
    ''' count before each insert lets the table gain at most one blank row that way.
    ''' </summary>
    Public Const TAB_UBICAZIONI As String = "Ubicazioni"
    ''' <summary>
    ''' Treated like Ubicazioni: ImportaArticoliAmica asks AggiornaTabella for a single-space row
    ''' here for each checked article.
    ''' </summary>
    Public Const TAB_SCAFFALI As String = "Scaffali"
    ''' <summary>
    ''' Passed to the Azienda object's ModificaDati in ImportaDatiAziendaAmica. CaricaDatiAziendaHs
    ''' writes the table name Azienda into its own SELECT instead of using this constant.
    ''' </summary>
    Public Const TAB_AZIENDA As String = "Azienda"




    ''' <summary>
    ''' Two decimals plus a group separator, both taken from the current culture: 1234.5 gives
    ''' "1.234,50" under Italian settings and "1,234.50" under invariant settings. Callers often
    ''' pass strings, which Visual Basic converts to Double with the current culture before the
    ''' call. An empty or non-numeric string therefore raises at the call site, not inside this
    ''' function.
    ''' </summary>
    Public Function FormattaEuro(ByVal Numero As Double) As String
        Try
            ' In the custom pattern the comma asks for grouping and the period for a decimal
            ' point, and the current culture supplies the actual characters. At least one integer
            ' digit is always written. Under Italian settings 12.5 gives "12,50", 0.5 gives "0,50"
            ' and -1234 gives "-1.234,00".
            FormattaEuro = String.Format("{0:##,##0.00}", Numero)
        Catch ex As Exception
            ' After the message the function ends without assigning a result, so the caller
            ' receives Nothing in place of the formatted text.
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Day and month are padded to two digits: day 5 and month 3 become "05" and "03". They are
    ''' joined as day/month/year when formatoItal is True and as month/day/year otherwise. The year
    ''' is not padded. On an error the message is shown and Nothing is returned.
    ''' </summary>
    Public Function FormattaData(ByVal val As Date, ByVal formatoItal As Boolean) As String
        Try
            ' A new DateTimeFormatInfo is culture-independent, so the separator is always "/"
            ' whatever the machine settings.
            Dim formato As New System.Globalization.DateTimeFormatInfo

            Dim separatore As String = formato.DateSeparator
            ' Day, Month and Year are Integers that the assignment turns into text, so day 5
            ' becomes the one-character "5". The length tests below then pad it.
            Dim giorno As String = val.Day
            Dim mese As String = val.Month
            Dim anno As String = val.Year

            ' Len counts characters, so "5" gains a leading zero and becomes "05", while "12" is
            ' left alone. Day and month therefore always end up two characters long.
            If Len(giorno) = 1 Then
                giorno = "0" & giorno
            End If
            If Len(mese) = 1 Then
                mese = "0" & mese
            End If

            ' Both list loaders in this module pass True, so the Data column always reads day
            ' first. ImportaPrimaNotaAmica and EsportaPrimaNotaHs then pass that day-first text on
            ' unchanged.
            If formatoItal Then
                FormattaData = giorno & separatore & mese & separatore & anno
            Else
                FormattaData = mese & separatore & giorno & separatore & anno
            End If

        Catch ex As Exception
            ' The result is never assigned on this path, so the caller receives Nothing as the
            ' formatted date.
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a '...' SQL literal: "l'ora" becomes
    ''' "l''ora". Nothing and "" both return "", because in Visual Basic Nothing compares equal to
    ''' an empty string, so the first test fails and the second succeeds. Applying it twice doubles
    ''' the quotes twice.
    ''' </summary>
    Public Function FormattaApici(ByVal val As String) As String
        Try
            If val <> Nothing Then
                ' Replace acts on every occurrence, so "a'b'c" becomes "a''b''c", and text without
                ' quotes comes back with the same content.
                Return val.Replace("'", "''")
            ElseIf val = "" Then
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns how many rows of tabella have campo equal to val. Only "Id" (val converted with
    ''' CInt) and "Codice" (val bound as text) set a query. The value is bound as a positional "?"
    ''' parameter, while tabella and campo are placed into the SQL text. On any error the message is
    ''' shown and 0 is returned, which every caller reads as "not there" and answers with an insert.
    ''' A non-numeric val with "Id" ends that way.
    ''' </summary>
    Public Function VerificaEsistenzaCodice(ByVal tabella As String, ByVal cn As OleDbConnection, ByVal cmd As OleDbCommand, ByVal campo As String, ByVal val As String) As Integer
        Try
            ' A connection the caller already opened is reused as it is, not opened a second time.
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If

            ' The same cmd is reused for every row, so the parameter from the previous call must
            ' go before the new one is added.
            cmd.Parameters.Clear()
            ' The test is an exact string comparison. With "Id", a code text of "42" becomes the
            ' Integer 42 before binding, so the database compares numbers.
            If campo = "Id" Then
                ' For tabella "Clienti" this builds SELECT COUNT(*) FROM Clienti WHERE Id = ?, and
                ' only the value travels as a parameter.
                cmd.CommandText = String.Format("SELECT COUNT(*) FROM {0} WHERE " + campo + " = ?", tabella)
                cmd.Parameters.AddWithValue("?", CInt(val))
            ElseIf campo = "Codice" Then
                ' This branch serves ImportaArticoliAmica. The code text is bound unchanged, so a
                ' code containing an apostrophe is matched as written, with no FormattaApici.
                cmd.CommandText = String.Format("SELECT COUNT(*) FROM {0} WHERE " + campo + " = ?", tabella)
                cmd.Parameters.AddWithValue("?", val)
            End If

            ' COUNT(*) comes back as a number that CInt turns into an Integer. Callers test it
            ' only against 0, so 1 and any larger count both mean the record exists.
            Return CInt(cmd.ExecuteScalar)

        Catch ex As Exception
            ' The Return above is skipped on this path, so the Integer result keeps its default of
            ' 0.
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closed whatever its state on entry, so a caller that opened cn itself finds it
            ' closed afterwards.
            cn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Like VerificaEsistenzaCodice but always binds val as text, and campo goes into the SQL as
    ''' given. An error returns 0, so a failed check makes the caller insert.
    ''' </summary>
    Public Function VerificaEsistenzaDescrizione(ByVal tabella As String, ByVal cn As OleDbConnection, ByVal cmd As OleDbCommand, ByVal campo As String, ByVal val As String) As Integer
        Try
            ' The one-field imports pass the module-level cn, which the Finally closes after every
            ' call. This Open therefore runs once for each checked row they examine.
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If

            ' For the country import this gives SELECT COUNT(*) FROM Nazioni WHERE Descrizione =
            ' ?. In every call shown, tabella and campo come from constants or literals.
            cmd.CommandText = String.Format("SELECT COUNT(*) FROM {0} WHERE " + campo + " = ?", tabella)
            cmd.Parameters.Clear()
            ' The text is bound raw, since a parameter needs no doubled quotes. InserisciDati
            ' stores its text with single quotes intact, so "Costa d'Avorio" checked here matches
            ' the row InserisciDati wrote for it.
            cmd.Parameters.AddWithValue("?", val)
            ' As with VerificaEsistenzaCodice, callers read any count above zero as already
            ' present.
            Return CInt(cmd.ExecuteScalar)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closed on every path, which is why the next call must open it again.
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' A single "Descrizione" column for the one-field tables: Nazioni, Attività, CategorieMerce,
    ''' ModPagamento and Magazzini. Their import and export routines read only the item Text.
    ''' </summary>
    Public Sub CaricaColonneTabelle(ByVal lvwElenco As ListView)
        Try

            ' Clearing first leaves the single Descrizione header at index 0, even when the
            ' control last showed a wider layout such as the 21 client columns.
            lvwElenco.Columns.Clear()
            Dim chDescrizione As New ColumnHeader
            chDescrizione.Text = "Descrizione"
            lvwElenco.Columns.Add(chDescrizione)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts one row with only Descrizione filled, on a connection and transaction of its own.
    ''' val is escaped here, so callers pass raw text; text that is already escaped would be stored
    ''' with doubled quotes.
    ''' </summary>
    Public Sub InserisciDati(ByVal tabella As String, ByVal val As String)
        ' A fresh connection per call, separate from the module-level cn. The insert does not
        ' depend on the state the existence checks leave behind.
        Dim cn As New OleDbConnection(ConnString)
        val = FormattaApici(val)
        ' Reset before anything can fail. If Open throws, the Catch then finds Nothing here and
        ' never rolls back a transaction left by an earlier call.
        tr = Nothing
        Try
            cn.Open()
            tr = cn.BeginTransaction(IsolationLevel.ReadCommitted)
            ' The escaped value sits inside quotes in the SQL text. For tabella "Nazioni" and the
            ' raw text "Costa d'Avorio", the statement reads INSERT INTO Nazioni (Descrizione)
            ' VALUES('Costa d''Avorio').
            Dim sql = String.Format("INSERT INTO {0} (Descrizione) VALUES('{1}')", tabella, val)
            ' The command is given the transaction because OleDb refuses to run a command without
            ' it while its connection has a pending local transaction.
            Dim cmd As New OleDbCommand(sql, cn, tr)
            cmd.ExecuteNonQuery()
            ' Commit must run here, before the Finally closes the connection.
            tr.Commit()
        Catch ex As Exception
            ' tr is still Nothing when Open or BeginTransaction failed; only in that case is
            ' Rollback skipped.
            If tr IsNot Nothing Then tr.Rollback()
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Adds val to tabella's Descrizione column only when no row has that exact Descrizione.
    ''' Repeated calls with the same value add at most one row. The count runs outside the
    ''' transaction, which covers only the insert.
    ''' </summary>
    Public Sub AggiornaTabella(ByVal val As String, ByVal tabella As String)
        ' Connection, command and transaction are all local here, so this routine leaves the
        ' module-level cn, cmd and tr untouched.
        Dim cn As New OleDbConnection(ConnString)
        Dim sql As String
        ' sql is still Nothing at this point, so the command starts with no text and gets its
        ' query only after the blank check.
        Dim cmd As New OleDbCommand(sql, cn)
        ' Declared without a value, so it stays Nothing unless the insert branch starts a
        ' transaction. The Catch relies on that when it tests it.
        Dim tr As OleDbTransaction

        Try
            ' "", "  " and " " all map to the single-space row, so a blank unit and the
            ' placeholder entries share one row per table.
            If val.Trim = "" Then
                val = " "
            End If

            cn.Open()
            ' The value is escaped into the SQL text here, not bound. A unit "pz" gives SELECT
            ' COUNT(*) FROM UnitàMisura WHERE Descrizione = 'pz'.
            cmd.CommandText = String.Format("SELECT COUNT(*) FROM {0} WHERE Descrizione = '{1}'", tabella, FormattaApici(val))
            ' The count is read on the open connection before any transaction begins.
            Dim i As Integer = CInt(cmd.ExecuteScalar)

            ' Any count above zero skips the insert, including a table that already holds several
            ' rows with this text.
            If i = 0 Then

                ' A transaction starts only when an insert is needed. For a value already present,
                ' tr stays Nothing and nothing is committed.
                tr = cn.BeginTransaction(IsolationLevel.ReadCommitted)
                ' Escaped the same way as the count, so the inserted text equals the text just
                ' counted.
                sql = String.Format("INSERT INTO {0} (Descrizione) VALUES('{1}')", tabella, FormattaApici(val))
                Dim cmd1 As New OleDbCommand(sql, cn, tr)
                cmd1.ExecuteNonQuery()
                tr.Commit()
            End If
        Catch ex As Exception
            ' A failure in Open or in the count also lands here, with tr still Nothing, so only
            ' the message is shown.
            If tr IsNot Nothing Then tr.Rollback()
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the whole file into a byte array. A missing, locked or unreadable file shows a message
    ''' and returns Nothing. The file is opened for reading only, so a read-only file is read too.
    ''' A zero-length file gives an empty array, since the ReDim upper bound is -1.
    ''' </summary>
    Public Function CreaStream(ByVal percorsoFile As String) As Byte()
        Dim fs As FileStream
        Dim byt As Byte()

        Try
            ' FileMode.Open needs an existing file. A missing path raises here, before fs is
            ' assigned.
            fs = New FileStream(percorsoFile, FileMode.Open, FileAccess.Read)
            ' CInt limits the file to Integer.MaxValue bytes; a larger length overflows here and
            ' the function returns Nothing.
            ReDim byt(CInt(fs.Length) - 1)
            fs.Read(byt, 0, byt.Length)
            ' The Finally still runs after this Return, so the stream is closed before the caller
            ' gets the array.
            Return byt
        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' fs stays Nothing when the constructor throws, so it is checked before closing.
            If fs IsNot Nothing Then
                ' Close releases the file handle, so the logo file is not left locked between rows
                ' of ImportaDatiAziendaAmica.
                fs.Close()
            End If
        End Try
    End Function


#Region "Anagrafiche"

#Region "Clienti"

    ''' <summary>
    ''' This column order fixes the SubItems indexes used by ImportaClientiAmica and
    ''' EsportaClientiHs: 0 code, 1 company name, 2 address, 3 town, 4 CAP, 5 province, 6 VAT
    ''' number, 7 tax code, 8 and 9 phones, 10 fax, 11 email, 12 website, 13 contact, 14 to 18 bank
    ''' name, ABI, CAB, account and CIN, 19 image, 20 notes. Both client loaders must add exactly
    ''' these 21 values in this order.
    ''' </summary>
    Public Sub CaricaColonneClienti(ByVal lvwElenco As ListView)
        Try
            ' Clearing first makes the 21 headers start at index 0, whatever layout the control
            ' held before.
            lvwElenco.Columns.Clear()
            Dim chCodice As New ColumnHeader
            chCodice.Text = "Codice"
            lvwElenco.Columns.Add(chCodice)
            Dim chRagiSoc As New ColumnHeader
            chRagiSoc.Text = "Ragione Sociale"
            lvwElenco.Columns.Add(chRagiSoc)
            Dim chIndirizzo As New ColumnHeader
            chIndirizzo.Text = "Indirizzo"
            lvwElenco.Columns.Add(chIndirizzo)
            Dim chCittà As New ColumnHeader
            chCittà.Text = "Località"
            lvwElenco.Columns.Add(chCittà)
            Dim chCAP As New ColumnHeader
            chCAP.Text = "CAP"
            lvwElenco.Columns.Add(chCAP)
            Dim chProv As New ColumnHeader
            chProv.Text = "Provincia"
            lvwElenco.Columns.Add(chProv)
            Dim chPIva As New ColumnHeader
            chPIva.Text = "Partita IVA"
            lvwElenco.Columns.Add(chPIva)
            Dim chCodFisc As New ColumnHeader
            chCodFisc.Text = "Codice Fiscale"
            lvwElenco.Columns.Add(chCodFisc)
            Dim chTel As New ColumnHeader
            chTel.Text = "Telefono 1"
            lvwElenco.Columns.Add(chTel)
            Dim chTel2 As New ColumnHeader
            chTel2.Text = "Telefono 2"
            lvwElenco.Columns.Add(chTel2)
            Dim chFax As New ColumnHeader
            chFax.Text = "Fax"
            lvwElenco.Columns.Add(chFax)
            Dim chMail As New ColumnHeader
            chMail.Text = "Email"
            lvwElenco.Columns.Add(chMail)
            Dim chSito As New ColumnHeader
            chSito.Text = "Sito"
            lvwElenco.Columns.Add(chSito)
            Dim chContatto As New ColumnHeader
            chContatto.Text = "Nome Contatto"
            lvwElenco.Columns.Add(chContatto)
            Dim chBanca As New ColumnHeader
            chBanca.Text = "Banca"
            lvwElenco.Columns.Add(chBanca)
            Dim chAbi As New ColumnHeader
            chAbi.Text = "ABI"
            lvwElenco.Columns.Add(chAbi)
            Dim chCab As New ColumnHeader
            chCab.Text = "CAB"
            lvwElenco.Columns.Add(chCab)
            Dim chCc As New ColumnHeader
            chCc.Text = "Conto corrente"
            lvwElenco.Columns.Add(chCc)
            Dim chCin As New ColumnHeader
            chCin.Text = "CIN"
            lvwElenco.Columns.Add(chCin)
            Dim chImmagine As New ColumnHeader
            chImmagine.Text = "Immagine"
            lvwElenco.Columns.Add(chImmagine)
            Dim chNote As New ColumnHeader
            chNote.Text = "Note"
            lvwElenco.Columns.Add(chNote)
        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the local Clienti table. Column 0 holds the numeric Id.
    ''' </summary>
    Public Sub CaricaClientiHs(ByVal lvwElenco As ListView)
        ' Each listing opens its own connection, which the Finally closes whether the read
        ' succeeds or not.
        Dim cn As New OleDbConnection(ConnString)
        Try
            ' Set inside the Try so that the Finally always restores the default cursor, even
            ' after an error.
            Cursor.Current = Cursors.WaitCursor

            ' The headers are rebuilt before the query runs, so a failing SELECT still leaves the
            ' client headers in place.
            CaricaColonneClienti(lvwElenco)

            cn.Open()
            ' Rows come in Id order, and Id is the value column 0 shows.
            Dim cmd As New OleDbCommand("SELECT * FROM Clienti ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            ' Items are cleared only after the reader opens. A failing query therefore leaves the
            ' previous rows under the new headers.
            lvwElenco.Items.Clear()

            Do While dr.Read
                Dim lvw As New ListViewItem(dr.Item("Id").ToString)
                ' Nome and Cognome are joined with a space here and again in the contact column.
                ' An empty part leaves a leading or trailing space.
                lvw.SubItems.Add(dr.Item("Nome").ToString + " " + dr.Item("Cognome").ToString)
                lvw.SubItems.Add(dr.Item("Indirizzo").ToString)
                ' The local Città fills the column headed Località, and Piva and CodFisc below
                ' fill the VAT and tax code columns at 6 and 7.
                lvw.SubItems.Add(dr.Item("Città").ToString)
                lvw.SubItems.Add(dr.Item("CAP").ToString)
                lvw.SubItems.Add(dr.Item("Provincia").ToString)
                lvw.SubItems.Add(dr.Item("Piva").ToString)
                lvw.SubItems.Add(dr.Item("CodFisc").ToString)
                ' TelCasa and TelUfficio fill Telefono 1 and 2 at indexes 8 and 9, and Internet
                ' later fills the Sito column at 12.
                lvw.SubItems.Add(dr.Item("TelCasa").ToString)
                lvw.SubItems.Add(dr.Item("TelUfficio").ToString)
                lvw.SubItems.Add(dr.Item("Fax").ToString)
                lvw.SubItems.Add(dr.Item("Email").ToString)
                lvw.SubItems.Add(dr.Item("Internet").ToString)
                lvw.SubItems.Add(dr.Item("Nome").ToString + " " + dr.Item("Cognome").ToString)
                ' Five empty strings hold the bank columns 14 to 18, because Clienti supplies no
                ' bank data. Without them Immagine and Note would shift onto the wrong indexes.
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(dr.Item("Immagine").ToString)
                lvw.SubItems.Add(dr.Item("Note").ToString)
                lvwElenco.Items.Add(lvw)
            Loop
            ' HeaderSize fits each column to its header text, not to its contents, so long values
            ' can appear cut off in the view.
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

            ' The total is taken from the list after the loop, so it equals the number of rows
            ' read.
            frmMain.SetStatus("Totale Clienti trovati: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Lists the ClientiAnagrafiche records that have IsCliente set.
    ''' </summary>
    Public Sub CaricaClientiAmica(ByVal lvwElenco As ListView)
        Try
            ' The provider is read once into dp, and the DataView below comes from this reference.
            Dim dp As DataProvider = frmMain.DataProvider

            ' Beeps and returns without touching the list, so its previous contents stay.
            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            Dim strFiltro As New System.Text.StringBuilder
            strFiltro.Append("IsCliente = True OR ")

            ' GetData gives a DataView over ClientiAnagrafiche. The RowFilter set next narrows it
            ' to the records iterated below.
            Dim dv As DataView = dp.GetData(dp.DataKeys.ClientiAnagrafiche)
            ' TrimEnd takes a set of characters, not a suffix, so it strips any trailing space,
            ' capital O or capital R. "IsCliente = True OR " becomes "IsCliente = True". A
            ' condition appended last that itself ends in a space, O or R would lose those
            ' characters too.
            dv.RowFilter = strFiltro.ToString.TrimEnd(" OR ".ToCharArray)

            ' The wait cursor is set only after the filter, so an early exit or a GetData failure
            ' never shows it.
            Cursor.Current = Cursors.WaitCursor

            CaricaColonneClienti(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                ' Codice becomes the item Text, which ImportaClientiAmica compares with the local
                ' Id.
                Dim lvw As New ListViewItem(dr.Item("Codice").ToString)
                ' RagioneSociale1 fills the company-name column, which ImportaClientiAmica stores
                ' as Cognome.
                lvw.SubItems.Add(dr.Item("RagioneSociale1").ToString)
                lvw.SubItems.Add(dr.Item("Indirizzo").ToString)
                lvw.SubItems.Add(dr.Item("Località").ToString)
                lvw.SubItems.Add(dr.Item("CAP").ToString)
                lvw.SubItems.Add(dr.Item("Provincia").ToString)
                lvw.SubItems.Add(dr.Item("PartitaIVA").ToString)
                lvw.SubItems.Add(dr.Item("CodiceFiscale").ToString)
                lvw.SubItems.Add(dr.Item("Telefono1").ToString)
                lvw.SubItems.Add(dr.Item("Telefono2").ToString)
                lvw.SubItems.Add(dr.Item("Fax").ToString)
                lvw.SubItems.Add(dr.Item("Email").ToString)
                ' The source field http fills Sito at 12, and Nominativo1Nome below fills the
                ' contact column at 13.
                lvw.SubItems.Add(dr.Item("http").ToString)
                lvw.SubItems.Add(dr.Item("Nominativo1Nome").ToString)
                ' The five bank fields fill indexes 14 to 18, the same positions CaricaClientiHs
                ' pads with empty strings.
                lvw.SubItems.Add(dr.Item("BancaNome").ToString)
                lvw.SubItems.Add(dr.Item("BancaABI").ToString)
                lvw.SubItems.Add(dr.Item("BancaCAB").ToString)
                lvw.SubItems.Add(dr.Item("BancaCC").ToString)
                lvw.SubItems.Add(dr.Item("BancaCIN").ToString)
                lvw.SubItems.Add(dr.Item("Immagine").ToString)
                lvw.SubItems.Add(dr.Item("Note").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

            ' dv.Count counts only rows that pass the filter, which equals the number of items
            ' just added.
            frmMain.SetStatus("Totale Clienti trovati: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Writes the checked rows of a list filled by CaricaClientiAmica into the local Clienti table.
    ''' Column 0 is checked against the local Id. A match is updated through ModificaDati with that
    ''' key; an empty code, no match or a failed check leads to an insert. One Cliente instance
    ''' serves every row, and each property set here is reassigned on every row.
    ''' </summary>
    Public Sub ImportaClientiAmica(ByVal lvwElenco As ListView)
        ' One Cliente object, built with the connection string, serves every checked row. Its
        ' properties are overwritten before each InserisciDati or ModificaDati call.
        Dim cliente As New Anagrafiche.Cliente(ConnString)
        ' This connection and command are passed to VerificaEsistenzaCodice for each row. That
        ' function opens the connection when needed and closes it again, so nothing stays open
        ' across rows.
        Dim cn As New OleDbConnection(ConnString)
        ' The SELECT text is never run, because VerificaEsistenzaCodice replaces it before each
        ' execute.
        Dim cmd As New OleDbCommand("SELECT * FROM Clienti ORDER BY Id ASC", cn)

        Try
            Dim txt As String
            Dim verifica As Integer
            Dim aggiunti As Integer
            Dim modificati As Integer

            ' An empty list returns before the wait cursor and before any message, and the Finally
            ' still resets the cursor.
            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            ' Rows are walked by index in list order. Unchecked rows are skipped without any
            ' lookup.
            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text

                    ' An empty code skips the lookup. CInt on "" would fail inside
                    ' VerificaEsistenzaCodice and show a message, so the row goes straight to an
                    ' insert instead.
                    If txt <> String.Empty Then
                        verifica = VerificaEsistenzaCodice(TAB_CLIENTI, cn, cmd, "Id", txt)
                    Else
                        verifica = 0
                    End If

                    With cliente
                        ' Column 1 (company name) becomes Cognome and column 13 (contact) becomes
                        ' Nome.
                        .Cognome = FormattaApici(lvwElenco.Items.Item(riga).SubItems(1).Text)
                        .Nome = FormattaApici(lvwElenco.Items.Item(riga).SubItems(13).Text)
                        ' Fields with no source in the list are set to empty text on every row,
                        ' for updates as well as inserts.
                        .Titolo = String.Empty

                        .DataNascita = String.Empty

                        ' PIva, CodFisc, Cap, the phones and Fax go in without FormattaApici. The
                        ' free-text fields are escaped here, so Cliente receives those with quotes
                        ' already doubled.
                        .PIva = lvwElenco.Items.Item(riga).SubItems(6).Text
                        .CodFisc = lvwElenco.Items.Item(riga).SubItems(7).Text

                        .Indirizzo1 = FormattaApici(lvwElenco.Items.Item(riga).SubItems(2).Text)
                        .Città = FormattaApici(lvwElenco.Items.Item(riga).SubItems(3).Text)
                        .Cap = lvwElenco.Items.Item(riga).SubItems(4).Text
                        .Provincia = FormattaApici(lvwElenco.Items.Item(riga).SubItems(5).Text)
                        .Regione = String.Empty
                        .Nazione = String.Empty
                        .TipoCliente = String.Empty

                        .NumeroDoc = String.Empty
                        ' Sconto and Iva are set to the text "0,00", not to a number.
                        .Sconto = VALORE_ZERO
                        .Iva = VALORE_ZERO

                        .TelCasa = lvwElenco.Items.Item(riga).SubItems(8).Text
                        .TelUfficio = lvwElenco.Items.Item(riga).SubItems(9).Text
                        .Cell = String.Empty
                        .Fax = lvwElenco.Items.Item(riga).SubItems(10).Text
                        .Email = FormattaApici(lvwElenco.Items.Item(riga).SubItems(11).Text)
                        .Internet = FormattaApici(lvwElenco.Items.Item(riga).SubItems(12).Text)

                        .Immagine = FormattaApici(lvwElenco.Items.Item(riga).SubItems(19).Text)
                        .Note = FormattaApici(lvwElenco.Items.Item(riga).SubItems(20).Text)
                        ' Privacy is set to the text "No" for every imported client, new or
                        ' existing.
                        .Privacy = "No"

                        ' A lookup count of 0 leads to an insert, whether it came from no match,
                        ' an empty code or a failed check.
                        If verifica = 0 Then
                            aggiunti = aggiunti + 1
                            .InserisciDati(TAB_CLIENTI)
                        Else
                            modificati = modificati + 1
                            ' The update key is the raw code text from column 0, the same text
                            ' that was checked against Id.
                            .ModificaDati(TAB_CLIENTI, txt)
                        End If
                    End With
                End If
            Next
            ' The counts come from the branch taken for each row, not from anything InserisciDati
            ' or ModificaDati report.
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Copies checked rows into ClientiAnagrafiche. DataView.Find searches on the Sort column, so
    ''' Sort must be set first. A result of -1 means no match and a new row is added. Matched rows
    ''' are overwritten field by field and marked IsAttivo and IsCliente.
    ''' </summary>
    Public Sub EsportaClientiHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            ' frmMain.DataProvider is read here into dp. The write-back after the loop reads the
            ' property again.
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                ' Without a DataProvider dv stays Nothing, the Sort line raises, and the Catch
                ' shows the message.
                dv = dp.GetData(dp.DataKeys.ClientiAnagrafiche)
            End If
            ' Sort is set before the empty-list check, so an empty list still leaves the view
            ' sorted by Codice when the routine returns.
            dv.Sort = "Codice"
            Dim drv As DataRowView

            ' An empty list returns without UpdateCompany and without a message.
            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer = 0
            Dim modificati As Integer = 0
            Dim cerca As Integer

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    ' After EndEdit an added row is part of the view. A code checked twice in the
                    ' list is therefore added once and then counted as updated.
                    cerca = dv.Find(txt)
                    ' -1 from Find means no row has that Codice. The added count rises before the
                    ' row is even created.
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        ' AddNew gives a new row view that joins the table when EndEdit runs
                        ' below.
                        drv = dv.AddNew
                    Else
                        ' dv.Item takes a position in the sorted view, which is the kind of index
                        ' Find returned.
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        ' BeginEdit and EndEdit bracket all the assignments, so the row takes the
                        ' new values together at EndEdit.
                        .BeginEdit()
                        ' IsAttivo and IsCliente are forced to True, even on an existing record
                        ' that had them off.
                        .Item("IsAttivo") = True
                        .Item("IsCliente") = True
                        ' The list built by CaricaClientiHs holds the local Id in column 0, so
                        ' that Id becomes Codice here.
                        .Item("Codice") = lvwElenco.Items.Item(riga).Text
                        ' Column 1 holds the Nome and Cognome that CaricaClientiHs joined, so that
                        ' combined name becomes RagioneSociale1.
                        .Item("RagioneSociale1") = lvwElenco.Items.Item(riga).SubItems(1).Text
                        .Item("Indirizzo") = lvwElenco.Items.Item(riga).SubItems(2).Text
                        .Item("Località") = lvwElenco.Items.Item(riga).SubItems(3).Text
                        .Item("CAP") = lvwElenco.Items.Item(riga).SubItems(4).Text
                        .Item("Provincia") = lvwElenco.Items.Item(riga).SubItems(5).Text
                        .Item("PartitaIVA") = lvwElenco.Items.Item(riga).SubItems(6).Text
                        .Item("CodiceFiscale") = lvwElenco.Items.Item(riga).SubItems(7).Text
                        .Item("Telefono1") = lvwElenco.Items.Item(riga).SubItems(8).Text
                        .Item("Telefono2") = lvwElenco.Items.Item(riga).SubItems(9).Text
                        .Item("Fax") = lvwElenco.Items.Item(riga).SubItems(10).Text
                        .Item("Email") = lvwElenco.Items.Item(riga).SubItems(11).Text
                        .Item("http") = lvwElenco.Items.Item(riga).SubItems(12).Text
                        ' Column 13 repeats the same joined name, so Nominativo1Nome receives it
                        ' as well.
                        .Item("Nominativo1Nome") = lvwElenco.Items.Item(riga).SubItems(13).Text
                        ' A CaricaClientiHs list holds empty bank columns 14 to 18. An update
                        ' therefore writes empty text over any bank data the record already had.
                        .Item("BancaNome") = lvwElenco.Items.Item(riga).SubItems(14).Text
                        .Item("BancaABI") = lvwElenco.Items.Item(riga).SubItems(15).Text
                        .Item("BancaCAB") = lvwElenco.Items.Item(riga).SubItems(16).Text
                        .Item("BancaCC") = lvwElenco.Items.Item(riga).SubItems(17).Text
                        .Item("BancaCIN") = lvwElenco.Items.Item(riga).SubItems(18).Text
                        .Item("Immagine") = lvwElenco.Items.Item(riga).SubItems(19).Text
                        .Item("Note") = lvwElenco.Items.Item(riga).SubItems(20).Text
                        ' Rewritten with today's short date text on updates as well as inserts.
                        .Item("DataInserimento") = Now.ToShortDateString
                        .EndEdit()
                    End With
                End If
            Next
            ' Runs once, after the loop. An exception inside the loop skips it, leaving the edits
            ' made so far in the view's table without this call.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.ClientiAnagrafiche, False)
            ' Reached only after UpdateCompany returns, so the counts are reported after the whole
            ' batch has been handed over.
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Fornitori"

    ''' <summary>
    ''' Same layout and indexes as the client columns, used by the supplier loaders,
    ''' ImportaFornitoriAmica and EsportaFornitoriHs.
    ''' </summary>
    Public Sub CaricaColonneFornitori(ByVal lvwElenco As ListView)
        Try
            ' Same header list as CaricaColonneClienti. The supplier loaders, import and export
            ' read the same indexes, so the two layouts must change together.
            lvwElenco.Columns.Clear()
            Dim chCodice As New ColumnHeader
            chCodice.Text = "Codice"
            lvwElenco.Columns.Add(chCodice)
            Dim chRagiSoc As New ColumnHeader
            chRagiSoc.Text = "Ragione Sociale"
            lvwElenco.Columns.Add(chRagiSoc)
            Dim chIndirizzo As New ColumnHeader
            chIndirizzo.Text = "Indirizzo"
            lvwElenco.Columns.Add(chIndirizzo)
            Dim chCittà As New ColumnHeader
            chCittà.Text = "Località"
            lvwElenco.Columns.Add(chCittà)
            Dim chCAP As New ColumnHeader
            chCAP.Text = "CAP"
            lvwElenco.Columns.Add(chCAP)
            Dim chProv As New ColumnHeader
            chProv.Text = "Provincia"
            lvwElenco.Columns.Add(chProv)
            Dim chPIva As New ColumnHeader
            chPIva.Text = "Partita IVA"
            lvwElenco.Columns.Add(chPIva)
            Dim chCodFisc As New ColumnHeader
            chCodFisc.Text = "Codice Fiscale"
            lvwElenco.Columns.Add(chCodFisc)
            Dim chTel As New ColumnHeader
            chTel.Text = "Telefono 1"
            lvwElenco.Columns.Add(chTel)
            Dim chTel2 As New ColumnHeader
            chTel2.Text = "Telefono 2"
            lvwElenco.Columns.Add(chTel2)
            Dim chFax As New ColumnHeader
            chFax.Text = "Fax"
            lvwElenco.Columns.Add(chFax)
            Dim chMail As New ColumnHeader
            chMail.Text = "Email"
            lvwElenco.Columns.Add(chMail)
            Dim chSito As New ColumnHeader
            chSito.Text = "Sito"
            lvwElenco.Columns.Add(chSito)
            Dim chContatto As New ColumnHeader
            chContatto.Text = "Nome Contatto"
            lvwElenco.Columns.Add(chContatto)
            Dim chBanca As New ColumnHeader
            chBanca.Text = "Banca"
            lvwElenco.Columns.Add(chBanca)
            Dim chAbi As New ColumnHeader
            chAbi.Text = "ABI"
            lvwElenco.Columns.Add(chAbi)
            Dim chCab As New ColumnHeader
            chCab.Text = "CAB"
            lvwElenco.Columns.Add(chCab)
            Dim chCc As New ColumnHeader
            chCc.Text = "Conto corrente"
            lvwElenco.Columns.Add(chCc)
            Dim chCin As New ColumnHeader
            chCin.Text = "CIN"
            lvwElenco.Columns.Add(chCin)
            Dim chImmagine As New ColumnHeader
            chImmagine.Text = "Immagine"
            lvwElenco.Columns.Add(chImmagine)
            Dim chNote As New ColumnHeader
            chNote.Text = "Note"
            lvwElenco.Columns.Add(chNote)
        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the local Fornitori table. Column 0 holds the numeric Id, which EsportaFornitoriHs
    ''' writes as Codice.
    ''' </summary>
    Public Sub CaricaFornitoriHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Try
            Cursor.Current = Cursors.WaitCursor

            ' Headers first, then the query, so a failing SELECT still leaves the supplier headers
            ' shown.
            CaricaColonneFornitori(lvwElenco)
            cn.Open()

            Dim cmd As New OleDbCommand("SELECT * FROM Fornitori ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                Dim lvw As New ListViewItem(dr.Item("Id").ToString)
                ' Suppliers have a single RagSociale field, so column 1 takes it directly instead
                ' of a joined Nome and Cognome.
                lvw.SubItems.Add(dr.Item("RagSociale").ToString)
                lvw.SubItems.Add(dr.Item("Indirizzo").ToString)
                lvw.SubItems.Add(dr.Item("Città").ToString)
                lvw.SubItems.Add(dr.Item("CAP").ToString)
                lvw.SubItems.Add(dr.Item("Provincia").ToString)
                lvw.SubItems.Add(dr.Item("Piva").ToString)
                lvw.SubItems.Add(dr.Item("CodFisc").ToString)
                lvw.SubItems.Add(dr.Item("TelCasa").ToString)
                lvw.SubItems.Add(dr.Item("TelUfficio").ToString)
                lvw.SubItems.Add(dr.Item("Fax").ToString)
                lvw.SubItems.Add(dr.Item("Email").ToString)
                lvw.SubItems.Add(dr.Item("Internet").ToString)
                ' Contatto fills the contact column at 13, which EsportaFornitoriHs writes into
                ' Nominativo1Nome.
                lvw.SubItems.Add(dr.Item("Contatto").ToString)
                ' Empty bank columns 14 to 18 keep Immagine and Note at indexes 19 and 20.
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(dr.Item("Immagine").ToString)
                lvw.SubItems.Add(dr.Item("Note").ToString)
                lvwElenco.Items.Add(lvw)
            Loop
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            ' The total counts the list items just added.
            frmMain.SetStatus("Totale Fornitori trovati: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Reads the same ClientiAnagrafiche data as the customer list, filtered on IsFornitore. A
    ''' record flagged as both appears in both lists.
    ''' </summary>
    Public Sub CaricaFornitoriAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            ' Without a provider the routine beeps and returns, leaving the list exactly as it
            ' was.
            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            Dim strFiltro As New System.Text.StringBuilder
            ' After the TrimEnd below, "IsFornitore = True OR " becomes "IsFornitore = True". The
            ' trailing space, R, O and space are all in the trim set, and the final e is not.
            strFiltro.Append("IsFornitore = True OR ")

            ' The same ClientiAnagrafiche key the client loaders use; only the filter differs.
            Dim dv As DataView = dp.GetData(dp.DataKeys.ClientiAnagrafiche)
            dv.RowFilter = strFiltro.ToString.TrimEnd(" OR ".ToCharArray)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonneFornitori(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                ' Codice becomes the item Text, which ImportaFornitoriAmica later checks against
                ' the local Fornitori Id.
                Dim lvw As New ListViewItem(dr.Item("Codice").ToString)
                lvw.SubItems.Add(dr.Item("RagioneSociale1").ToString)
                lvw.SubItems.Add(dr.Item("Indirizzo").ToString)
                lvw.SubItems.Add(dr.Item("Località").ToString)
                lvw.SubItems.Add(dr.Item("CAP").ToString)
                lvw.SubItems.Add(dr.Item("Provincia").ToString)
                lvw.SubItems.Add(dr.Item("PartitaIVA").ToString)
                lvw.SubItems.Add(dr.Item("CodiceFiscale").ToString)
                lvw.SubItems.Add(dr.Item("Telefono1").ToString)
                lvw.SubItems.Add(dr.Item("Telefono2").ToString)
                lvw.SubItems.Add(dr.Item("Fax").ToString)
                lvw.SubItems.Add(dr.Item("Email").ToString)
                lvw.SubItems.Add(dr.Item("http").ToString)
                lvw.SubItems.Add(dr.Item("Nominativo1Nome").ToString)
                lvw.SubItems.Add(dr.Item("BancaNome").ToString)
                lvw.SubItems.Add(dr.Item("BancaABI").ToString)
                lvw.SubItems.Add(dr.Item("BancaCAB").ToString)
                lvw.SubItems.Add(dr.Item("BancaCC").ToString)
                lvw.SubItems.Add(dr.Item("BancaCIN").ToString)
                lvw.SubItems.Add(dr.Item("Immagine").ToString)
                lvw.SubItems.Add(dr.Item("Note").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

            ' Counts only the records that pass the IsFornitore filter.
            frmMain.SetStatus("Totale Fornitori trovati: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Writes checked supplier rows into the local Fornitori table through
    ''' Anagrafiche.AziendaCliente. As with clients, column 0 is checked against the local Id: a
    ''' match is updated and anything else is inserted.
    ''' </summary>
    Public Sub ImportaFornitoriAmica(ByVal lvwElenco As ListView)
        ' AziendaCliente serves suppliers here and companies in ImportaAziendeClientiAmica. The
        ' table name given to InserisciDati and ModificaDati decides where each row is written.
        Dim fornitore As New Anagrafiche.AziendaCliente(ConnString)
        Dim cn As New OleDbConnection(ConnString)
        ' The SELECT text is replaced by VerificaEsistenzaCodice before every execute.
        Dim cmd As New OleDbCommand("SELECT * FROM Fornitori ORDER BY Id ASC", cn)

        Try
            Dim txt As String
            Dim verifica As Integer
            Dim aggiunti As Integer
            Dim modificati As Integer

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text

                    If txt <> String.Empty Then
                        ' Checked against Fornitori.Id. A code that is not a whole number fails
                        ' the CInt, shows a message and ends in an insert.
                        verifica = VerificaEsistenzaCodice(TAB_FORNITORI, cn, cmd, "Id", txt)
                    Else
                        verifica = 0
                    End If

                    With fornitore
                        ' Unlike the client import, the company name goes to RagSociale and the
                        ' contact to Contatto, both escaped with FormattaApici.
                        .RagSociale = FormattaApici(lvwElenco.Items.Item(riga).SubItems(1).Text)
                        .Contatto = FormattaApici(lvwElenco.Items.Item(riga).SubItems(13).Text)
                        .Titolo = String.Empty

                        .DataNascita = String.Empty

                        .PIva = lvwElenco.Items.Item(riga).SubItems(6).Text
                        .CodFisc = lvwElenco.Items.Item(riga).SubItems(7).Text

                        .Indirizzo1 = FormattaApici(lvwElenco.Items.Item(riga).SubItems(2).Text)
                        .Città = FormattaApici(lvwElenco.Items.Item(riga).SubItems(3).Text)
                        .Cap = lvwElenco.Items.Item(riga).SubItems(4).Text
                        .Provincia = FormattaApici(lvwElenco.Items.Item(riga).SubItems(5).Text)
                        .Regione = String.Empty
                        .Nazione = String.Empty
                        .TipoCliente = String.Empty

                        .NumeroDoc = String.Empty
                        ' Sconto and Iva receive the text "0,00", as in the client import.
                        .Sconto = VALORE_ZERO
                        .Iva = VALORE_ZERO

                        .TelCasa = lvwElenco.Items.Item(riga).SubItems(8).Text
                        .TelUfficio = lvwElenco.Items.Item(riga).SubItems(9).Text
                        .Cell = String.Empty
                        .Fax = lvwElenco.Items.Item(riga).SubItems(10).Text
                        .Email = FormattaApici(lvwElenco.Items.Item(riga).SubItems(11).Text)
                        .Internet = FormattaApici(lvwElenco.Items.Item(riga).SubItems(12).Text)

                        .Immagine = FormattaApici(lvwElenco.Items.Item(riga).SubItems(19).Text)
                        .Note = FormattaApici(lvwElenco.Items.Item(riga).SubItems(20).Text)
                        ' Privacy is set to "No" for every imported supplier.
                        .Privacy = "No"

                        If verifica = 0 Then
                            aggiunti = aggiunti + 1
                            ' A new supplier is written with TAB_FORNITORI. The else branch
                            ' updates an existing one, using the code text as its key.
                            .InserisciDati(TAB_FORNITORI)
                        Else
                            modificati = modificati + 1
                            .ModificaDati(TAB_FORNITORI, txt)
                        End If
                    End With
                End If
            Next
            ' The counts reflect the branch taken for each checked row.
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Suppliers go into ClientiAnagrafiche as well, and Find searches all of it by Codice. An
    ''' existing customer with the same code gets IsFornitore set and its fields replaced, while
    ''' IsCliente is left as it was.
    ''' </summary>
    Public Sub EsportaFornitoriHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            ' As in the client export, a missing provider leaves dv as Nothing; the Sort line then
            ' raises and the Catch shows the message.
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.ClientiAnagrafiche)
            End If
            ' With Codice as the sort key, Find below matches the supplier's local Id text against
            ' every record in ClientiAnagrafiche, clients included.
            dv.Sort = "Codice"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer
            Dim modificati As Integer
            Dim cerca As Integer

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    cerca = dv.Find(txt)
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        drv = dv.AddNew
                    Else
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        .BeginEdit()
                        ' IsAttivo and IsFornitore are forced to True. IsCliente is never assigned
                        ' here, so a new row keeps whatever default the table gives.
                        .Item("IsAttivo") = True
                        .Item("IsFornitore") = True
                        ' The local Fornitori Id shown in column 0 becomes Codice.
                        .Item("Codice") = lvwElenco.Items.Item(riga).Text
                        .Item("RagioneSociale1") = lvwElenco.Items.Item(riga).SubItems(1).Text
                        .Item("Indirizzo") = lvwElenco.Items.Item(riga).SubItems(2).Text
                        .Item("Località") = lvwElenco.Items.Item(riga).SubItems(3).Text
                        .Item("CAP") = lvwElenco.Items.Item(riga).SubItems(4).Text
                        .Item("Provincia") = lvwElenco.Items.Item(riga).SubItems(5).Text
                        .Item("PartitaIVA") = lvwElenco.Items.Item(riga).SubItems(6).Text
                        .Item("CodiceFiscale") = lvwElenco.Items.Item(riga).SubItems(7).Text
                        .Item("Telefono1") = lvwElenco.Items.Item(riga).SubItems(8).Text
                        .Item("Telefono2") = lvwElenco.Items.Item(riga).SubItems(9).Text
                        .Item("Fax") = lvwElenco.Items.Item(riga).SubItems(10).Text
                        .Item("Email") = lvwElenco.Items.Item(riga).SubItems(11).Text
                        .Item("http") = lvwElenco.Items.Item(riga).SubItems(12).Text
                        ' The Contatto value from CaricaFornitoriHs lands in Nominativo1Nome.
                        .Item("Nominativo1Nome") = lvwElenco.Items.Item(riga).SubItems(13).Text
                        ' The Hs supplier list holds empty bank columns, so these five fields are
                        ' written as empty text.
                        .Item("BancaNome") = lvwElenco.Items.Item(riga).SubItems(14).Text
                        .Item("BancaABI") = lvwElenco.Items.Item(riga).SubItems(15).Text
                        .Item("BancaCAB") = lvwElenco.Items.Item(riga).SubItems(16).Text
                        .Item("BancaCC") = lvwElenco.Items.Item(riga).SubItems(17).Text
                        .Item("BancaCIN") = lvwElenco.Items.Item(riga).SubItems(18).Text
                        .Item("Immagine") = lvwElenco.Items.Item(riga).SubItems(19).Text
                        .Item("Note") = lvwElenco.Items.Item(riga).SubItems(20).Text
                        ' DataInserimento receives today's short date text whether the record is
                        ' new or updated.
                        .Item("DataInserimento") = Now.ToShortDateString
                        .EndEdit()
                    End With
                End If
            Next
            ' The same write-back the client export makes, since both routines edit
            ' ClientiAnagrafiche. DataKeys is reached through the DataProvider type here and
            ' through dp above.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.ClientiAnagrafiche, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Aziende"

    ''' <summary>
    ''' Same as the client columns plus IBAN at index 19, which moves Immagine to 20 and Note to 21.
    ''' ImportaAziendeClientiAmica and EsportaAziendeClientiHs use these shifted indexes.
    ''' </summary>
    Public Sub CaricaColonneAziende(ByVal lvwElenco As ListView)
        Try
            lvwElenco.Columns.Clear()
            Dim chCodice As New ColumnHeader
            chCodice.Text = "Codice"
            lvwElenco.Columns.Add(chCodice)
            Dim chRagiSoc As New ColumnHeader
            chRagiSoc.Text = "Ragione Sociale"
            lvwElenco.Columns.Add(chRagiSoc)
            Dim chIndirizzo As New ColumnHeader
            chIndirizzo.Text = "Indirizzo"
            lvwElenco.Columns.Add(chIndirizzo)
            Dim chCittà As New ColumnHeader
            chCittà.Text = "Località"
            lvwElenco.Columns.Add(chCittà)
            Dim chCAP As New ColumnHeader
            chCAP.Text = "CAP"
            lvwElenco.Columns.Add(chCAP)
            Dim chProv As New ColumnHeader
            chProv.Text = "Provincia"
            lvwElenco.Columns.Add(chProv)
            Dim chPIva As New ColumnHeader
            chPIva.Text = "Partita IVA"
            lvwElenco.Columns.Add(chPIva)
            Dim chCodFisc As New ColumnHeader
            chCodFisc.Text = "Codice Fiscale"
            lvwElenco.Columns.Add(chCodFisc)
            Dim chTel As New ColumnHeader
            chTel.Text = "Telefono 1"
            lvwElenco.Columns.Add(chTel)
            Dim chTel2 As New ColumnHeader
            chTel2.Text = "Telefono 2"
            lvwElenco.Columns.Add(chTel2)
            Dim chFax As New ColumnHeader
            chFax.Text = "Fax"
            lvwElenco.Columns.Add(chFax)
            Dim chMail As New ColumnHeader
            chMail.Text = "Email"
            lvwElenco.Columns.Add(chMail)
            Dim chSito As New ColumnHeader
            chSito.Text = "Sito"
            lvwElenco.Columns.Add(chSito)
            Dim chContatto As New ColumnHeader
            chContatto.Text = "Nome Contatto"
            lvwElenco.Columns.Add(chContatto)
            Dim chBanca As New ColumnHeader
            chBanca.Text = "Banca"
            lvwElenco.Columns.Add(chBanca)
            Dim chAbi As New ColumnHeader
            chAbi.Text = "ABI"
            lvwElenco.Columns.Add(chAbi)
            Dim chCab As New ColumnHeader
            chCab.Text = "CAB"
            lvwElenco.Columns.Add(chCab)
            Dim chCc As New ColumnHeader
            chCc.Text = "Conto corrente"
            lvwElenco.Columns.Add(chCc)
            Dim chCin As New ColumnHeader
            chCin.Text = "CIN"
            lvwElenco.Columns.Add(chCin)
            ' IBAN goes in right after CIN. Every company routine that reads index 20 or 21
            ' depends on this position.
            Dim chIban As New ColumnHeader
            chIban.Text = "IBAN"
            lvwElenco.Columns.Add(chIban)
            Dim chImmagine As New ColumnHeader
            chImmagine.Text = "Immagine"
            lvwElenco.Columns.Add(chImmagine)
            Dim chNote As New ColumnHeader
            chNote.Text = "Note"
            lvwElenco.Columns.Add(chNote)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the local Aziende table, including its bank fields, in the layout of
    ''' CaricaColonneAziende.
    ''' </summary>
    Public Sub CaricaAziendeClientiHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Try
            Cursor.Current = Cursors.WaitCursor

            CaricaColonneAziende(lvwElenco)
            cn.Open()

            ' Aziende rows in Id order. Column 0 shows the Id, as in the client and supplier
            ' lists.
            Dim cmd As New OleDbCommand("SELECT * FROM Aziende ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                Dim lvw As New ListViewItem(dr.Item("Id").ToString)
                lvw.SubItems.Add(dr.Item("RagSociale").ToString)
                lvw.SubItems.Add(dr.Item("Indirizzo").ToString)
                lvw.SubItems.Add(dr.Item("Città").ToString)
                lvw.SubItems.Add(dr.Item("CAP").ToString)
                lvw.SubItems.Add(dr.Item("Provincia").ToString)
                lvw.SubItems.Add(dr.Item("Piva").ToString)
                lvw.SubItems.Add(dr.Item("CodFisc").ToString)
                lvw.SubItems.Add(dr.Item("TelCasa").ToString)
                lvw.SubItems.Add(dr.Item("TelUfficio").ToString)
                lvw.SubItems.Add(dr.Item("Fax").ToString)
                lvw.SubItems.Add(dr.Item("Email").ToString)
                lvw.SubItems.Add(dr.Item("Internet").ToString)
                lvw.SubItems.Add(dr.Item("Contatto").ToString)
                ' The Aziende table carries its own bank fields, so indexes 14 to 19 are filled
                ' here instead of padded.
                lvw.SubItems.Add(dr.Item("Banca").ToString)
                lvw.SubItems.Add(dr.Item("ABI").ToString)
                lvw.SubItems.Add(dr.Item("CAB").ToString)
                lvw.SubItems.Add(dr.Item("CC").ToString)
                lvw.SubItems.Add(dr.Item("CIN").ToString)
                ' IBAN at 19 keeps Immagine at 20 and Note at 21, matching the headers.
                lvw.SubItems.Add(dr.Item("IBAN").ToString)
                lvw.SubItems.Add(dr.Item("Immagine").ToString)
                lvw.SubItems.Add(dr.Item("Note").ToString)
                lvwElenco.Items.Add(lvw)
            Loop
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            ' The total counts the companies just listed.
            frmMain.SetStatus("Totale Aziende trovate: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same IsCliente filter as CaricaClientiAmica, so it lists the same records, here
    ''' with the IBAN column added.
    ''' </summary>
    Public Sub CaricaAziendeClientiAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            Dim strFiltro As New System.Text.StringBuilder
            ' The same IsCliente condition as the client loader, trimmed by the TrimEnd below to
            ' "IsCliente = True".
            strFiltro.Append("IsCliente = True OR ")

            Dim dv As DataView = dp.GetData(dp.DataKeys.ClientiAnagrafiche)
            dv.RowFilter = strFiltro.ToString.TrimEnd(" OR ".ToCharArray)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonneAziende(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                Dim lvw As New ListViewItem(dr.Item("Codice").ToString)
                lvw.SubItems.Add(dr.Item("RagioneSociale1").ToString)
                lvw.SubItems.Add(dr.Item("Indirizzo").ToString)
                lvw.SubItems.Add(dr.Item("Località").ToString)
                lvw.SubItems.Add(dr.Item("CAP").ToString)
                lvw.SubItems.Add(dr.Item("Provincia").ToString)
                lvw.SubItems.Add(dr.Item("PartitaIVA").ToString)
                lvw.SubItems.Add(dr.Item("CodiceFiscale").ToString)
                lvw.SubItems.Add(dr.Item("Telefono1").ToString)
                lvw.SubItems.Add(dr.Item("Telefono2").ToString)
                lvw.SubItems.Add(dr.Item("Fax").ToString)
                lvw.SubItems.Add(dr.Item("Email").ToString)
                lvw.SubItems.Add(dr.Item("http").ToString)
                lvw.SubItems.Add(dr.Item("Nominativo1Nome").ToString)
                lvw.SubItems.Add(dr.Item("BancaNome").ToString)
                lvw.SubItems.Add(dr.Item("BancaABI").ToString)
                lvw.SubItems.Add(dr.Item("BancaCAB").ToString)
                lvw.SubItems.Add(dr.Item("BancaCC").ToString)
                lvw.SubItems.Add(dr.Item("BancaCIN").ToString)
                ' BancaIBAN fills index 19, the one source field these company lists add to the
                ' client layout.
                lvw.SubItems.Add(dr.Item("BancaIBAN").ToString)
                lvw.SubItems.Add(dr.Item("Immagine").ToString)
                lvw.SubItems.Add(dr.Item("Note").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            ' dv.Count gives the number of filtered records listed.
            frmMain.SetStatus("Totale Aziende clienti trovate: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Like ImportaClientiAmica but against Aziende, and it also carries the bank fields. It must
    ''' be fed by a list built with CaricaColonneAziende, because Immagine and Note are read from 20
    ''' and 21.
    ''' </summary>
    Public Sub ImportaAziendeClientiAmica(ByVal lvwElenco As ListView)
        ' The same AziendaCliente type as the supplier import, but every call here names
        ' TAB_AZIENDE.
        Dim azienda As New Anagrafiche.AziendaCliente(ConnString)
        Dim cn As New OleDbConnection(ConnString)
        Dim cmd As New OleDbCommand("SELECT * FROM Aziende ORDER BY Id ASC", cn)

        Try
            Dim txt As String
            Dim verifica As Integer
            Dim aggiunti As Integer
            Dim modificati As Integer

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text

                    If txt <> String.Empty Then
                        ' Checked against Aziende.Id. A non-numeric code fails CInt, so it ends in
                        ' an insert after a message.
                        verifica = VerificaEsistenzaCodice(TAB_AZIENDE, cn, cmd, "Id", txt)
                    Else
                        verifica = 0
                    End If

                    With azienda
                        .RagSociale = FormattaApici(lvwElenco.Items.Item(riga).SubItems(1).Text)
                        .Contatto = FormattaApici(lvwElenco.Items.Item(riga).SubItems(13).Text)
                        .Titolo = String.Empty

                        .DataNascita = String.Empty

                        .PIva = lvwElenco.Items.Item(riga).SubItems(6).Text
                        .CodFisc = lvwElenco.Items.Item(riga).SubItems(7).Text

                        .Indirizzo1 = FormattaApici(lvwElenco.Items.Item(riga).SubItems(2).Text)
                        .Città = FormattaApici(lvwElenco.Items.Item(riga).SubItems(3).Text)
                        .Cap = lvwElenco.Items.Item(riga).SubItems(4).Text
                        .Provincia = FormattaApici(lvwElenco.Items.Item(riga).SubItems(5).Text)
                        .Regione = String.Empty
                        .Nazione = String.Empty
                        .TipoCliente = String.Empty

                        .NumeroDoc = String.Empty
                        .Sconto = VALORE_ZERO
                        .Iva = VALORE_ZERO

                        .TelCasa = lvwElenco.Items.Item(riga).SubItems(8).Text
                        .TelUfficio = lvwElenco.Items.Item(riga).SubItems(9).Text
                        .Cell = String.Empty
                        .Fax = lvwElenco.Items.Item(riga).SubItems(10).Text
                        .Email = FormattaApici(lvwElenco.Items.Item(riga).SubItems(11).Text)
                        .Internet = FormattaApici(lvwElenco.Items.Item(riga).SubItems(12).Text)

                        ' The bank fields are escaped like the text fields, so an apostrophe in a
                        ' bank name is doubled before Banca receives it.
                        .Banca = FormattaApici(lvwElenco.Items.Item(riga).SubItems(14).Text)
                        .Abi = FormattaApici(lvwElenco.Items.Item(riga).SubItems(15).Text)
                        .Cab = FormattaApici(lvwElenco.Items.Item(riga).SubItems(16).Text)
                        .Cc = FormattaApici(lvwElenco.Items.Item(riga).SubItems(17).Text)
                        .Cin = FormattaApici(lvwElenco.Items.Item(riga).SubItems(18).Text)
                        ' Iban comes from 19, which is why Immagine and Note are read one index
                        ' later than in the client and supplier imports.
                        .Iban = FormattaApici(lvwElenco.Items.Item(riga).SubItems(19).Text)

                        .Immagine = FormattaApici(lvwElenco.Items.Item(riga).SubItems(20).Text)
                        .Note = FormattaApici(lvwElenco.Items.Item(riga).SubItems(21).Text)
                        .Privacy = "No"

                        If verifica = 0 Then
                            aggiunti = aggiunti + 1
                            ' New companies go to Aziende; the else branch updates by the code
                            ' text from column 0.
                            .InserisciDati(TAB_AZIENDE)
                        Else
                            modificati = modificati + 1
                            .ModificaDati(TAB_AZIENDE, txt)
                        End If
                    End With
                End If
            Next
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Company clients are written into ClientiAnagrafiche with IsCliente set and keyed by Codice.
    ''' They therefore share codes with the records written by EsportaClientiHs and
    ''' EsportaFornitoriHs.
    ''' </summary>
    Public Sub EsportaAziendeClientiHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.ClientiAnagrafiche)
            End If
            ' Sorted and matched on Codice across all of ClientiAnagrafiche, as in the client and
            ' supplier exports.
            dv.Sort = "Codice"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer
            Dim modificati As Integer
            Dim cerca As Integer

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    cerca = dv.Find(txt)
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        drv = dv.AddNew
                    Else
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        .BeginEdit()
                        .Item("IsAttivo") = True
                        ' IsCliente is forced to True, so a supplier record with the same Codice
                        ' also becomes a client.
                        .Item("IsCliente") = True
                        ' The local Aziende Id from column 0 becomes Codice.
                        .Item("Codice") = lvwElenco.Items.Item(riga).Text
                        .Item("RagioneSociale1") = lvwElenco.Items.Item(riga).SubItems(1).Text
                        .Item("Indirizzo") = lvwElenco.Items.Item(riga).SubItems(2).Text
                        .Item("Località") = lvwElenco.Items.Item(riga).SubItems(3).Text
                        .Item("CAP") = lvwElenco.Items.Item(riga).SubItems(4).Text
                        .Item("Provincia") = lvwElenco.Items.Item(riga).SubItems(5).Text
                        .Item("PartitaIVA") = lvwElenco.Items.Item(riga).SubItems(6).Text
                        .Item("CodiceFiscale") = lvwElenco.Items.Item(riga).SubItems(7).Text
                        .Item("Telefono1") = lvwElenco.Items.Item(riga).SubItems(8).Text
                        .Item("Telefono2") = lvwElenco.Items.Item(riga).SubItems(9).Text
                        .Item("Fax") = lvwElenco.Items.Item(riga).SubItems(10).Text
                        .Item("Email") = lvwElenco.Items.Item(riga).SubItems(11).Text
                        .Item("http") = lvwElenco.Items.Item(riga).SubItems(12).Text
                        .Item("Nominativo1Nome") = lvwElenco.Items.Item(riga).SubItems(13).Text
                        ' Unlike the client export, the Hs list here holds real bank data read
                        ' from Aziende, so these fields receive those values.
                        .Item("BancaNome") = lvwElenco.Items.Item(riga).SubItems(14).Text
                        .Item("BancaABI") = lvwElenco.Items.Item(riga).SubItems(15).Text
                        .Item("BancaCAB") = lvwElenco.Items.Item(riga).SubItems(16).Text
                        .Item("BancaCC") = lvwElenco.Items.Item(riga).SubItems(17).Text
                        .Item("BancaCIN") = lvwElenco.Items.Item(riga).SubItems(18).Text
                        ' The IBAN from index 19 is written only by this export among the
                        ' ClientiAnagrafiche exports.
                        .Item("BancaIBAN") = lvwElenco.Items.Item(riga).SubItems(19).Text
                        .Item("Immagine") = lvwElenco.Items.Item(riga).SubItems(20).Text
                        .Item("Note") = lvwElenco.Items.Item(riga).SubItems(21).Text
                        .Item("DataInserimento") = Now.ToShortDateString
                        .EndEdit()
                    End With
                End If
            Next
            ' One write-back after the loop covers every edited and added company.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.ClientiAnagrafiche, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Nazioni"

    ''' <summary>
    ''' The local Descrizione of each country becomes the item Text.
    ''' </summary>
    Public Sub CaricaNazioniHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Try
            Cursor.Current = Cursors.WaitCursor

            ' One Descrizione column, since the item Text is the only value shown or used later.
            CaricaColonneTabelle(lvwElenco)
            cn.Open()

            ' Countries are listed in Id order.
            Dim cmd As New OleDbCommand("SELECT * FROM Nazioni ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                ' Only Descrizione is read; the Id is not kept in the item.
                Dim lvw As New ListViewItem(dr.Item("Descrizione").ToString)
                lvwElenco.Items.Add(lvw)
            Loop

            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            ' The total counts the countries just listed.
            frmMain.SetStatus("Totale Nazioni trovate: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' The Nome of each country becomes the item Text, which ImportaNazioniAmica compares with the
    ''' local Descrizione.
    ''' </summary>
    Public Sub CaricaNazioniAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            ' The Nazioni view is read with no filter, so every provider country is listed.
            Dim dv As DataView = dp.GetData(dp.DataKeys.Nazioni)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonneTabelle(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                ' Nome becomes the item Text and the only value carried by the row.
                Dim lvw As New ListViewItem(dr.Item("Nome").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Nazioni trovate: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Adds each checked country that has no row with the same Descrizione. Existing ones are only
    ''' counted as updated; nothing about them is written. The check uses the module-level cn and
    ''' cmd.
    ''' </summary>
    Public Sub ImportaNazioniAmica(ByVal lvwElenco As ListView)
        Try
            Dim txt As String
            Dim verifica As Integer
            Dim aggiunti As Integer
            Dim modificati As Integer

            ' An empty list returns here, so no summary message appears.
            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then
                    ' The provider's Nome, shown as item Text, is the text compared with the local
                    ' Descrizione.
                    txt = lvwElenco.Items.Item(riga).Text

                    ' Passes the module-level cn and cmd, which the other one-field imports share.
                    ' Each call resets the command text and parameter, so no value carries over
                    ' from an earlier check.
                    verifica = VerificaEsistenzaDescrizione(TAB_NAZIONI, cn, cmd, "Descrizione", txt)
                    If verifica = 0 Then
                        ' Counted before the insert. InserisciDati catches its own errors and
                        ' returns normally, so a failed insert is still counted and the loop goes
                        ' on.
                        aggiunti = aggiunti + 1
                        ' The raw item text is passed, because InserisciDati escapes it itself.
                        InserisciDati(TAB_NAZIONI, lvwElenco.Items.Item(riga).SubItems(0).Text)
                    Else
                        ' A matching row is only counted; nothing about it is written.
                        modificati = modificati + 1
                    End If
                End If
            Next

            ' The added count includes inserts that failed inside InserisciDati, since that
            ' routine returns normally.
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Matched by Nome. A match only gets the same Nome written back, so the updated count changes
    ''' no data.
    ''' </summary>
    Public Sub EsportaNazioniHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.Nazioni)
            End If
            ' Sorting on Nome lets Find below look each country up by its name.
            dv.Sort = "Nome"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer = 0
            Dim modificati As Integer = 0
            Dim cerca As Integer

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    ' Find compares the list text with Nome. A text not present gives -1 and a new
                    ' row.
                    cerca = dv.Find(txt)
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        drv = dv.AddNew
                    Else
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        .BeginEdit()
                        ' Only Nome is set, so every other column of a new country row keeps its
                        ' table default.
                        .Item("Nome") = lvwElenco.Items.Item(riga).Text
                        .EndEdit()
                    End With
                End If
            Next
            ' The Nazioni changes are handed to UpdateCompany once, after the loop.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.Nazioni, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub


#End Region

#Region "Attività"

    ''' <summary>
    ''' Lists the local Attività table in Id order, one item per row with Descrizione as its Text,
    ''' after CaricaColonneTabelle sets the single column.
    ''' </summary>
    Public Sub CaricaAttivitàHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Try
            Cursor.Current = Cursors.WaitCursor

            CaricaColonneTabelle(lvwElenco)
            cn.Open()

            ' Ordered by Id; only Descrizione is read from each row.
            Dim cmd As New OleDbCommand("SELECT * FROM Attività ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                Dim lvw As New ListViewItem(dr.Item("Descrizione").ToString)
                lvwElenco.Items.Add(lvw)
            Loop

            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Attività trovate: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Lists every Attività record from the provider, with Nome as the item Text. Without a
    ''' provider it beeps and leaves the list unchanged.
    ''' </summary>
    Public Sub CaricaAttivitàAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            ' The Attività key of DataKeys, reached through the dp instance.
            Dim dv As DataView = dp.GetData(dp.DataKeys.Attività)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonneTabelle(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                Dim lvw As New ListViewItem(dr.Item("Nome").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Attività trovate: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Adds each checked activity missing from the local Attività table by Descrizione. Existing
    ''' ones are only counted, and nothing of theirs is written.
    ''' </summary>
    Public Sub ImportaAttivitàAmica(ByVal lvwElenco As ListView)
        Try
            Dim txt As String
            Dim verifica As Integer
            Dim aggiunti As Integer
            Dim modificati As Integer

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then
                    txt = lvwElenco.Items.Item(riga).Text

                    ' The module-level cn and cmd again. The table and column go into the SQL
                    ' text, and the activity name is bound as the parameter.
                    verifica = VerificaEsistenzaDescrizione(TAB_ATTIVITÀ, cn, cmd, "Descrizione", txt)
                    If verifica = 0 Then
                        aggiunti = aggiunti + 1
                        ' SubItems(0) is the item's own Text, so the inserted name is the same txt
                        ' just checked.
                        InserisciDati(TAB_ATTIVITÀ, lvwElenco.Items.Item(riga).SubItems(0).Text)
                    Else
                        modificati = modificati + 1
                    End If
                End If
            Next
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Matched by Nome; a match only gets the same Nome written back.
    ''' </summary>
    Public Sub EsportaAttivitàHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.Attività)
            End If
            ' Sorting on Nome lets Find match the activity name in column 0.
            dv.Sort = "Nome"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer = 0
            Dim modificati As Integer = 0
            Dim cerca As Integer

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    cerca = dv.Find(txt)
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        drv = dv.AddNew
                    Else
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        .BeginEdit()
                        ' Only the name is written. For an existing row it is the same value Find
                        ' matched on, so the row's content does not change.
                        .Item("Nome") = lvwElenco.Items.Item(riga).Text
                        .EndEdit()
                    End With
                End If
            Next
            ' Written back once, after every checked activity has been edited or added.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.Attività, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Categorie merceologiche"

    ''' <summary>
    ''' Lists the local CategorieMerce table in Id order, with Descrizione as item Text. A
    ''' single-space row added by the article import shows as a blank item.
    ''' </summary>
    Public Sub CaricaCategorieMerceHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Try
            Cursor.Current = Cursors.WaitCursor

            CaricaColonneTabelle(lvwElenco)
            cn.Open()

            ' Only Descrizione is read from each category row.
            Dim cmd As New OleDbCommand("SELECT * FROM CategorieMerce ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                Dim lvw As New ListViewItem(dr.Item("Descrizione").ToString)
                lvwElenco.Items.Add(lvw)
            Loop

            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Categorie merceologiche trovate: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Lists every merchandise category from the provider, taking Nome as item Text.
    ''' </summary>
    Public Sub CaricaCategorieMerceAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            ' The provider key is spelled CategorieMerciologiche while the local table is
            ' CategorieMerce; the import and export pair the two only through the item text.
            Dim dv As DataView = dp.GetData(dp.DataKeys.CategorieMerciologiche)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonneTabelle(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                Dim lvw As New ListViewItem(dr.Item("Nome").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Categorie merceologiche trovate: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Adds each checked category missing from the local CategorieMerce table by Descrizione.
    ''' Existing ones are only counted.
    ''' </summary>
    Public Sub ImportaCategorieMerceAmica(ByVal lvwElenco As ListView)
        Try
            Dim txt As String
            Dim verifica As Integer
            Dim aggiunti As Integer
            Dim modificati As Integer

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then
                    txt = lvwElenco.Items.Item(riga).Text

                    ' Checks the same table ImportaArticoliAmica fills with a single-space row, so
                    ' that row may already be there when categories are imported.
                    verifica = VerificaEsistenzaDescrizione(TAB_CATEGORIE_MERCE, cn, cmd, "Descrizione", txt)
                    If verifica = 0 Then
                        aggiunti = aggiunti + 1
                        InserisciDati(TAB_CATEGORIE_MERCE, lvwElenco.Items.Item(riga).SubItems(0).Text)
                    Else
                        modificati = modificati + 1
                    End If
                End If
            Next
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Matched by Nome; a match only gets the same Nome written back.
    ''' </summary>
    Public Sub EsportaCategorieMerceHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.CategorieMerciologiche)
            End If
            ' Sorting on Nome lets Find look each category up by its name.
            dv.Sort = "Nome"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer = 0
            Dim modificati As Integer = 0
            Dim cerca As Integer

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    cerca = dv.Find(txt)
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        drv = dv.AddNew
                    Else
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        .BeginEdit()
                        ' Only Nome is assigned, so a new category's other columns keep their
                        ' defaults.
                        .Item("Nome") = lvwElenco.Items.Item(riga).Text
                        .EndEdit()
                    End With
                End If
            Next
            ' The category view is written back in one call after the loop.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.CategorieMerciologiche, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "ModPagamento"

    ''' <summary>
    ''' Lists the local ModPagamento table in Id order, with Descrizione as item Text.
    ''' </summary>
    Public Sub CaricaModPagamentoHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Try
            Cursor.Current = Cursors.WaitCursor

            CaricaColonneTabelle(lvwElenco)
            cn.Open()

            Dim cmd As New OleDbCommand("SELECT * FROM ModPagamento ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                Dim lvw As New ListViewItem(dr.Item("Descrizione").ToString)
                lvwElenco.Items.Add(lvw)
            Loop

            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Modalità di pagamento trovate: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Lists every payment method from the provider, with Nome as item Text.
    ''' </summary>
    Public Sub CaricaModPagamentoAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            ' ModalitàPagamento is the provider key; ModPagamento is the local table name.
            Dim dv As DataView = dp.GetData(dp.DataKeys.ModalitàPagamento)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonneTabelle(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                Dim lvw As New ListViewItem(dr.Item("Nome").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Modalità di pagamento trovate: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Adds each checked payment method missing from the local ModPagamento table by Descrizione.
    ''' Existing ones are only counted.
    ''' </summary>
    Public Sub ImportaModPagamentoAmica(ByVal lvwElenco As ListView)
        Try
            Dim txt As String
            Dim verifica As Integer
            Dim aggiunti As Integer
            Dim modificati As Integer

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then
                    txt = lvwElenco.Items.Item(riga).Text

                    ' The payment method name is checked against the local Descrizione through the
                    ' shared module-level cn and cmd.
                    verifica = VerificaEsistenzaDescrizione(TAB_MOD_PAGAMENTO, cn, cmd, "Descrizione", txt)
                    If verifica = 0 Then
                        aggiunti = aggiunti + 1
                        InserisciDati(TAB_MOD_PAGAMENTO, lvwElenco.Items.Item(riga).SubItems(0).Text)
                    Else
                        modificati = modificati + 1
                    End If
                End If
            Next
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Matched by Nome. Besides the name, only IsRiBa is written, on new rows.
    ''' </summary>
    Public Sub EsportaModPagamentoHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.ModalitàPagamento)
            End If
            ' Sorting on Nome lets Find match the payment method by name.
            dv.Sort = "Nome"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer = 0
            Dim modificati As Integer = 0
            Dim cerca As Integer

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    cerca = dv.Find(txt)
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        drv = dv.AddNew
                    Else
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        .BeginEdit()
                        ' For a matched row this writes back the same name Find matched on.
                        .Item("Nome") = lvwElenco.Items.Item(riga).Text
                        ' Set on new rows only, so an existing payment method keeps its IsRiBa
                        ' flag on export.
                        If cerca = -1 Then .Item("IsRiBa") = False
                        .EndEdit()
                    End With
                End If
            Next
            ' All payment method edits are handed to UpdateCompany in one call.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.ModalitàPagamento, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Magazzini"

    ''' <summary>
    ''' Lists the local Magazzini table in Id order, with Descrizione as item Text.
    ''' </summary>
    Public Sub CaricaMagazziniHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Try
            Cursor.Current = Cursors.WaitCursor

            CaricaColonneTabelle(lvwElenco)
            cn.Open()

            Dim cmd As New OleDbCommand("SELECT * FROM Magazzini ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                ' The single-space row that ImportaArticoliAmica makes sure of appears here as a
                ' blank item.
                Dim lvw As New ListViewItem(dr.Item("Descrizione").ToString)
                lvwElenco.Items.Add(lvw)
            Loop

            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Magazzini trovati: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Lists every warehouse from the provider, with Nome as item Text.
    ''' </summary>
    Public Sub CaricaMagazziniAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            ' The provider's Magazzini view, used unfiltered.
            Dim dv As DataView = dp.GetData(dp.DataKeys.Magazzini)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonneTabelle(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                Dim lvw As New ListViewItem(dr.Item("Nome").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Magazzini trovati: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Adds each checked warehouse missing from the local Magazzini table by Descrizione. Existing
    ''' ones are only counted.
    ''' </summary>
    Public Sub ImportaMagazziniAmica(ByVal lvwElenco As ListView)
        Try
            Dim txt As String
            Dim verifica As Integer
            Dim aggiunti As Integer
            Dim modificati As Integer

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then
                    txt = lvwElenco.Items.Item(riga).Text

                    ' Same check as the other one-field imports, against the local Magazzini
                    ' Descrizione.
                    verifica = VerificaEsistenzaDescrizione(TAB_MAGAZZINI, cn, cmd, "Descrizione", txt)
                    If verifica = 0 Then
                        aggiunti = aggiunti + 1
                        InserisciDati(TAB_MAGAZZINI, lvwElenco.Items.Item(riga).SubItems(0).Text)
                    Else
                        modificati = modificati + 1
                    End If
                End If
            Next
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Matched by Nome; a match only gets the same Nome written back.
    ''' </summary>
    Public Sub EsportaMagazziniHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.Magazzini)
            End If
            ' Sorting on Nome lets Find match each warehouse by its name.
            dv.Sort = "Nome"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer = 0
            Dim modificati As Integer = 0
            Dim cerca As Integer

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    cerca = dv.Find(txt)
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        drv = dv.AddNew
                    Else
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        .BeginEdit()
                        .Item("Nome") = lvwElenco.Items.Item(riga).Text
                        .EndEdit()
                    End With
                End If
            Next
            ' All warehouse edits are written back once, after the loop.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.Magazzini, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "PrimaNota"

    ''' <summary>
    ''' OleDb binds parameters by position and ignores the "@..." names, so the order of the
    ''' AddWithValue calls must match the column list in the INSERT. Every value is a String, so
    ''' AddWithValue binds them as text and leaves conversion to the column types to the provider.
    ''' The row is committed alone; on failure the message is shown here and the caller is not told.
    ''' </summary>
    Public Sub InserisciDatiPrimaNota(ByVal tabella As String, ByVal data As String, ByVal descrizione As String, ByVal entrataCassa As String, ByVal uscitaCassa As String, ByVal versamentoBanca As String, ByVal prelievoBanca As String, ByVal entrateVarie As String, ByVal usciteVarie As String)
        ' A fresh connection per entry, so each row commits or fails on its own.
        Dim cn As New OleDbConnection(ConnString)
        ' Reset so the Catch never rolls back a transaction left over from an earlier call.
        tr = Nothing
        Try
            cn.Open()

            tr = cn.BeginTransaction(IsolationLevel.ReadCommitted)

            ' Eight columns and eight "?" marks. Adding a column needs a mark and a parameter at
            ' the same position.
            Dim sql As String = "INSERT INTO " + tabella + " (Data, Descrizione, EntrateCassa, UsciteCassa, VersamentiBanca, PrelieviBanca, EntrateVarie, UsciteVarie) VALUES (?, ?, ?, ?, ?, ?, ?, ?);"

            ' The transaction is passed to the command; OleDb will not run a command without it
            ' while the connection has a pending transaction.
            Dim cmd As New OleDbCommand(sql, cn, tr)
            ' The parameter name is only a label. What matters is that Data is added first,
            ' matching the first column in the INSERT list.
            cmd.Parameters.AddWithValue("@Data", data)
            cmd.Parameters.AddWithValue("@Descrizione", descrizione)
            cmd.Parameters.AddWithValue("@EntrateCassa", entrataCassa)
            cmd.Parameters.AddWithValue("@UsciteCassa", uscitaCassa)
            cmd.Parameters.AddWithValue("@VersamentiBanca", versamentoBanca)
            cmd.Parameters.AddWithValue("@PrelieviBanca", prelievoBanca)
            cmd.Parameters.AddWithValue("@EntrateVarie", entrateVarie)
            cmd.Parameters.AddWithValue("@UsciteVarie", usciteVarie)
            ' Runs the single-row INSERT inside the transaction.
            cmd.ExecuteNonQuery()
            ' Committed before the Finally closes the connection.
            tr.Commit()
        Catch ex As Exception
            ' tr is Nothing only when Open or BeginTransaction failed, and then no rollback is
            ' attempted.
            If tr IsNot Nothing Then tr.Rollback()
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Column order: 0 date, 1 description, 2 cash in, 3 cash out, 4 bank deposit, 5 bank
    ''' withdrawal, 6 other income, 7 other expenses. ImportaPrimaNotaAmica and EsportaPrimaNotaHs
    ''' depend on these indexes.
    ''' </summary>
    Public Sub CaricaColonnePrimaNota(ByVal lvwElenco As ListView)
        Try
            lvwElenco.Columns.Clear()
            Dim chData As New ColumnHeader
            chData.Text = "Data"
            lvwElenco.Columns.Add(chData)
            Dim chDescr As New ColumnHeader
            chDescr.Text = "Descrizione"
            lvwElenco.Columns.Add(chDescr)
            Dim chEntrataCassa As New ColumnHeader
            chEntrataCassa.Text = "Entrata cassa"
            ' The six amount columns are right-aligned, so FormattaEuro's two-decimal figures line
            ' up.
            chEntrataCassa.TextAlign = HorizontalAlignment.Right
            lvwElenco.Columns.Add(chEntrataCassa)
            Dim chUscitaCassa As New ColumnHeader
            chUscitaCassa.Text = "Uscita cassa"
            chUscitaCassa.TextAlign = HorizontalAlignment.Right
            lvwElenco.Columns.Add(chUscitaCassa)
            Dim chVersamentoBanca As New ColumnHeader
            chVersamentoBanca.Text = "Versamento banca"
            chVersamentoBanca.TextAlign = HorizontalAlignment.Right
            lvwElenco.Columns.Add(chVersamentoBanca)
            Dim chPrelievoBanca As New ColumnHeader
            chPrelievoBanca.Text = "Prelievo banca"
            chPrelievoBanca.TextAlign = HorizontalAlignment.Right
            lvwElenco.Columns.Add(chPrelievoBanca)
            Dim chEntrateVarie As New ColumnHeader
            chEntrateVarie.Text = "Entrate varie"
            chEntrateVarie.TextAlign = HorizontalAlignment.Right
            lvwElenco.Columns.Add(chEntrateVarie)
            Dim chUsciteVarie As New ColumnHeader
            chUsciteVarie.Text = "Uscite varie"
            chUsciteVarie.TextAlign = HorizontalAlignment.Right
            lvwElenco.Columns.Add(chUsciteVarie)
        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the local PrimaNota rows in Id order, with the date passed through FormattaData and
    ''' the six amounts through FormattaEuro.
    ''' </summary>
    Public Sub CaricaPrimaNotaHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)

        Try
            Cursor.Current = Cursors.WaitCursor

            CaricaColonnePrimaNota(lvwElenco)
            cn.Open()

            Dim cmd As New OleDbCommand("SELECT * FROM PrimaNota ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                ' The Data value is turned into text and then back into a Date for FormattaData.
                ' That conversion uses the current culture, so the stored value must read back
                ' under it. The amounts below go through text into FormattaEuro the same way.
                Dim lvw As New ListViewItem(FormattaData(dr.Item("Data").ToString, True))
                lvw.SubItems.Add(dr.Item("Descrizione").ToString)
                ' A null amount reads as "", and converting "" to the Double argument raises. The
                ' Catch then shows the message and the listing stops at that row.
                lvw.SubItems.Add(FormattaEuro(dr.Item("EntrateCassa").ToString))
                lvw.SubItems.Add(FormattaEuro(dr.Item("UsciteCassa").ToString))
                lvw.SubItems.Add(FormattaEuro(dr.Item("VersamentiBanca").ToString))
                lvw.SubItems.Add(FormattaEuro(dr.Item("PrelieviBanca").ToString))
                lvw.SubItems.Add(FormattaEuro(dr.Item("EntrateVarie").ToString))
                lvw.SubItems.Add(FormattaEuro(dr.Item("UsciteVarie").ToString))
                lvwElenco.Items.Add(lvw)
            Loop
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            ' The total counts the entries listed before any error.
            frmMain.SetStatus("Totale Elememti trovati: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' The source has one income amount and one expense amount, shown in columns 2 and 3. Columns 4
    ''' to 7 stay empty, and a null amount shows as an empty cell. On import every empty cell
    ''' becomes VALORE_ZERO.
    ''' </summary>
    Public Sub CaricaPrimaNotaAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            ' MovimentiContabili supplies the entries, and the view is not filtered.
            Dim dv As DataView = dp.GetData(dp.DataKeys.MovimentiContabili)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonnePrimaNota(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                ' The Data value is converted to Date for FormattaData; a null date raises and the
                ' Catch ends the listing.
                Dim lvw As New ListViewItem(FormattaData(dr.Item("Data"), True))
                ' The source Note fills the description column at 1.
                lvw.SubItems.Add(dr.Item("Note").ToString)
                ' A null income amount becomes an empty cell instead of going through
                ' FormattaEuro.
                If Not IsDBNull(dr.Item("ImportoEntrata")) Then
                    ' The value is converted to Double for FormattaEuro, so 25 gives "25,00" under
                    ' Italian settings.
                    lvw.SubItems.Add(FormattaEuro(dr.Item("ImportoEntrata")))
                Else
                    lvw.SubItems.Add(String.Empty)
                End If
                If Not IsDBNull(dr.Item("ImportoUscita")) Then
                    lvw.SubItems.Add(FormattaEuro(dr.Item("ImportoUscita")))
                Else
                    lvw.SubItems.Add(String.Empty)
                End If
                ' Four empty cells fill columns 4 to 7, which the source has no values for.
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvw.SubItems.Add(String.Empty)
                lvwElenco.Items.Add(lvw)
            Next

            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            ' dv.Count equals the number of entries listed when no row raised.
            frmMain.SetStatus("Totale Elememti trovati: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Every checked row is inserted and no existing entry is looked up. Importing the same entries
    ''' again stores them again, and modificati stays 0. Empty amount cells are sent as VALORE_ZERO.
    ''' </summary>
    Public Sub ImportaPrimaNotaAmica(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Dim cmd As New OleDbCommand("SELECT * FROM PrimaNota ORDER BY Id ASC", cn)

        Try
            Dim aggiunti, modificati As Integer
            Dim data, descrizione As String
            Dim entrataCassa, uscitaCassa, versamentoBanca, prelievoBanca As String
            Dim entrateVarie, usciteVarie As String

            ' An empty list returns here without a message.
            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then
                    ' The date is taken as the list shows it, in day/month/year order from
                    ' FormattaData.
                    data = lvwElenco.Items.Item(riga).Text
                    ' Column 1 carries the description, which CaricaPrimaNotaAmica filled from
                    ' Note.
                    descrizione = lvwElenco.Items.Item(riga).SubItems(1).Text

                    ' Each amount is sent as the list shows it, separators included. "1.234,50"
                    ' reaches the INSERT as that text, and an empty cell becomes "0,00".
                    If lvwElenco.Items.Item(riga).SubItems(2).Text <> String.Empty Then
                        entrataCassa = lvwElenco.Items.Item(riga).SubItems(2).Text
                    Else
                        entrataCassa = VALORE_ZERO
                    End If

                    If lvwElenco.Items.Item(riga).SubItems(3).Text <> String.Empty Then
                        uscitaCassa = lvwElenco.Items.Item(riga).SubItems(3).Text
                    Else
                        uscitaCassa = VALORE_ZERO
                    End If

                    If lvwElenco.Items.Item(riga).SubItems(4).Text <> String.Empty Then
                        versamentoBanca = lvwElenco.Items.Item(riga).SubItems(4).Text
                    Else
                        versamentoBanca = VALORE_ZERO
                    End If

                    If lvwElenco.Items.Item(riga).SubItems(5).Text <> String.Empty Then
                        prelievoBanca = lvwElenco.Items.Item(riga).SubItems(5).Text
                    Else
                        prelievoBanca = VALORE_ZERO
                    End If

                    If lvwElenco.Items.Item(riga).SubItems(6).Text <> String.Empty Then
                        entrateVarie = lvwElenco.Items.Item(riga).SubItems(6).Text
                    Else
                        entrateVarie = VALORE_ZERO
                    End If

                    If lvwElenco.Items.Item(riga).SubItems(7).Text <> String.Empty Then
                        usciteVarie = lvwElenco.Items.Item(riga).SubItems(7).Text
                    Else
                        usciteVarie = VALORE_ZERO
                    End If


                    ' InserisciDatiPrimaNota catches its own errors and returns normally, so a
                    ' failed insert is still counted here and the loop continues.
                    aggiunti = aggiunti + 1
                    ' All eight values are passed as text, and the date keeps the day-first form
                    ' FormattaData gave it.
                    InserisciDatiPrimaNota(TAB_PRIMA_NOTA, data, descrizione, entrataCassa, uscitaCassa, versamentoBanca, prelievoBanca, entrateVarie, usciteVarie)
                End If
            Next
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Every checked entry becomes a new MovimentiContabili row and nothing is matched, so
    ''' exporting the same entries twice stores them twice.
    ''' </summary>
    Public Sub EsportaPrimaNotaHs(ByVal lvwElenco As ListView)
        Dim dv As DataView

        Try
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.MovimentiContabili)
            End If
            dv.Sort = "Data"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer
            Dim modificati As Integer

            aggiunti = 0
            modificati = 0

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    ' Counted before the row is built, so every checked row adds one.
                    aggiunti = aggiunti + 1
                    ' Each checked row becomes a new record; nothing is looked up first.
                    drv = dv.AddNew
                    With drv
                        .BeginEdit()
                        ' The day-first date text from the list is assigned to Data as it stands.
                        .Item("Data") = lvwElenco.Items.Item(riga).Text
                        ' The description goes back into Note, the field CaricaPrimaNotaAmica read
                        ' it from.
                        .Item("Note") = lvwElenco.Items.Item(riga).SubItems(1).Text
                        ' Both amounts start at VALORE_ZERO, so the one not chosen below still
                        ' holds a zero. A row whose amounts are all zero or empty exports zero on
                        ' both sides.
                        .Item("ImportoEntrata") = VALORE_ZERO
                        .Item("ImportoUscita") = VALORE_ZERO
                        ' ImportoEntrata takes the first of columns 2, 4 and 6 that is neither
                        ' empty nor VALORE_ZERO; ImportoUscita takes the first such of columns 3,
                        ' 5 and 7. For example, columns 2 to 7 reading "0,00", "25,00", "", "",
                        ' "", "" give ImportoEntrata "0,00" and ImportoUscita "25,00". A later
                        ' non-zero column on the same side is dropped. The zero test compares
                        ' text: "0,00" is skipped, but "0.00" or "0" counts as an amount.
                        If lvwElenco.Items.Item(riga).SubItems(2).Text <> VALORE_ZERO And lvwElenco.Items.Item(riga).SubItems(2).Text <> String.Empty Then
                            .Item("ImportoEntrata") = lvwElenco.Items.Item(riga).SubItems(2).Text
                        ElseIf lvwElenco.Items.Item(riga).SubItems(4).Text <> VALORE_ZERO And lvwElenco.Items.Item(riga).SubItems(4).Text <> String.Empty Then
                            .Item("ImportoEntrata") = lvwElenco.Items.Item(riga).SubItems(4).Text
                        ElseIf lvwElenco.Items.Item(riga).SubItems(6).Text <> VALORE_ZERO And lvwElenco.Items.Item(riga).SubItems(6).Text <> String.Empty Then
                            .Item("ImportoEntrata") = lvwElenco.Items.Item(riga).SubItems(6).Text
                        End If
                        ' The expense side mirrors the income side, using columns 3, 5 and 7.
                        If lvwElenco.Items.Item(riga).SubItems(3).Text <> VALORE_ZERO And lvwElenco.Items.Item(riga).SubItems(3).Text <> String.Empty Then
                            .Item("ImportoUscita") = lvwElenco.Items.Item(riga).SubItems(3).Text
                        ElseIf lvwElenco.Items.Item(riga).SubItems(5).Text <> VALORE_ZERO And lvwElenco.Items.Item(riga).SubItems(5).Text <> String.Empty Then
                            .Item("ImportoUscita") = lvwElenco.Items.Item(riga).SubItems(5).Text
                        ElseIf lvwElenco.Items.Item(riga).SubItems(7).Text <> VALORE_ZERO And lvwElenco.Items.Item(riga).SubItems(7).Text <> String.Empty Then
                            .Item("ImportoUscita") = lvwElenco.Items.Item(riga).SubItems(7).Text
                        End If
                        .EndEdit()
                    End With
                End If
            Next
            ' Called once after the loop. Rows added before an exception never reach this call.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.MovimentiContabili, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Articoli"

    ''' <summary>
    ''' Column order: 0 code, 1 description, 2 unit, 3 purchase price, 4 barcode, 5 image, 6 notes.
    ''' ImportaArticoliAmica and EsportaArticoliHs depend on these indexes.
    ''' </summary>
    Public Sub CaricaColonneArticoli(ByVal lvwElenco As ListView)
        Try
            ' Seven headers. Index 2 holds the unit that ImportaArticoliAmica also sends to
            ' AggiornaTabella.
            lvwElenco.Columns.Clear()
            Dim chCodice As New ColumnHeader
            chCodice.Text = "Codice"
            lvwElenco.Columns.Add(chCodice)
            Dim chDescrizione As New ColumnHeader
            chDescrizione.Text = "Descrizione"
            lvwElenco.Columns.Add(chDescrizione)
            Dim chUnitàMisura As New ColumnHeader
            chUnitàMisura.Text = "Unità di misura"
            lvwElenco.Columns.Add(chUnitàMisura)
            Dim chPrezzoAcquisto As New ColumnHeader
            chPrezzoAcquisto.Text = "Prezzo di acquisto"
            lvwElenco.Columns.Add(chPrezzoAcquisto)
            Dim chCodBarre As New ColumnHeader
            chCodBarre.Text = "Codice a barre"
            lvwElenco.Columns.Add(chCodBarre)
            Dim chImmagine As New ColumnHeader
            chImmagine.Text = "Immagine"
            lvwElenco.Columns.Add(chImmagine)
            Dim chNote As New ColumnHeader
            chNote.Text = "Note"
            lvwElenco.Columns.Add(chNote)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the local Articoli table in Id order, with Codice rather than Id as the item Text.
    ''' </summary>
    Public Sub CaricaArticoliHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Try
            Cursor.Current = Cursors.WaitCursor

            CaricaColonneArticoli(lvwElenco)
            cn.Open()

            Dim cmd As New OleDbCommand("SELECT * FROM Articoli ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                ' Codice, not Id, is the item Text, matching how ImportaArticoliAmica and
                ' EsportaArticoliHs look articles up.
                Dim lvw As New ListViewItem(dr.Item("Codice").ToString)
                lvw.SubItems.Add(dr.Item("Descrizione").ToString)
                ' The column name comes from TAB_UM, so changing that constant changes the column
                ' read here as well.
                lvw.SubItems.Add(dr.Item(TAB_UM).ToString)
                ' The price is shown as plain ToString text, with no FormattaEuro.
                lvw.SubItems.Add(dr.Item("PrezzoAcquisto").ToString)
                lvw.SubItems.Add(dr.Item("CodBarre").ToString)
                lvw.SubItems.Add(dr.Item("Immagine").ToString)
                lvw.SubItems.Add(dr.Item("Note").ToString)
                lvwElenco.Items.Add(lvw)
            Loop
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Articoli trovati: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Lists every article from the provider, with Codice as item Text.
    ''' </summary>
    Public Sub CaricaArticoliAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            Dim dv As DataView = dp.GetData(dp.DataKeys.Articoli)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonneArticoli(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                Dim lvw As New ListViewItem(dr.Item("Codice").ToString)
                ' Nome fills the description column.
                lvw.SubItems.Add(dr.Item("Nome").ToString)
                ' UMMovimenti fills the unit column. ImportaArticoliAmica later adds that unit to
                ' the local unit table when it is missing.
                lvw.SubItems.Add(dr.Item("UMMovimenti").ToString)
                ' CostoUltimo stands in the purchase-price column.
                lvw.SubItems.Add(dr.Item("CostoUltimo").ToString)
                ' Barcode fills the CodBarre column at 4.
                lvw.SubItems.Add(dr.Item("Barcode").ToString)
                lvw.SubItems.Add(dr.Item("Immagine").ToString)
                lvw.SubItems.Add(dr.Item("Note").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale Articoli trovati: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Articles are matched on Codice as text, not on Id. For each article, the unit in column 2
    ''' and a " " entry in CategorieMerce, Magazzini, Ubicazioni and Scaffali are made sure to
    ''' exist. Those entries match the " " values given to Categoria, Magazzino, Ubicazione and
    ''' Scaffale below.
    ''' </summary>
    Public Sub ImportaArticoliAmica(ByVal lvwElenco As ListView)
        ' A single Articoli object is filled and sent for every checked row.
        Dim articolo As New Articoli
        Dim cn As New OleDbConnection(ConnString)
        Dim cmd As New OleDbCommand("SELECT * FROM Articoli ORDER BY Id ASC", cn)

        Try
            Dim txt As String
            Dim verifica, aggiunti, modificati As Integer

            aggiunti = 0
            modificati = 0

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    If txt <> String.Empty Then
                        ' Here campo is "Codice", so the code is bound as text and no CInt
                        ' conversion can fail.
                        verifica = VerificaEsistenzaCodice(TAB_ARTICOLI, cn, cmd, "Codice", txt)
                    Else
                        verifica = 0
                    End If

                    ' Runs before the article is written, so the unit and the " " entries exist by
                    ' then. Each call opens its own connection, five per checked article.
                    AggiornaTabella(lvwElenco.Items.Item(riga).SubItems(2).Text, TAB_UM)
                    ' These four calls repeat for every article. Once a blank row exists in a
                    ' table, each later call counts it and inserts nothing.
                    AggiornaTabella(" ", TAB_CATEGORIE_MERCE)
                    AggiornaTabella(" ", TAB_MAGAZZINI)
                    AggiornaTabella(" ", TAB_UBICAZIONI)
                    AggiornaTabella(" ", TAB_SCAFFALI)

                    With articolo
                        ' Codice is escaped for the Articoli object, while the raw txt is kept as
                        ' the ModificaDati key below.
                        .Codice = FormattaApici(lvwElenco.Items.Item(riga).Text)
                        .Descrizione = FormattaApici(lvwElenco.Items.Item(riga).SubItems(1).Text)
                        ' Fornitore is cleared because the list carries no supplier for an
                        ' article.
                        .Fornitore = String.Empty
                        ' The same unit text given to AggiornaTabella, here escaped.
                        .UnitàMisura = FormattaApici(lvwElenco.Items.Item(riga).SubItems(2).Text)
                        .CodBarre = FormattaApici(lvwElenco.Items.Item(riga).SubItems(4).Text)
                        ' A single space, matching the blank rows AggiornaTabella created or found
                        ' above.
                        .Categoria = " "
                        .Magazzino = " "
                        .Ubicazione = " "
                        .Scaffale = " "
                        .SituazioneScorta = 0

                        ' IsNumeric and the conversion into FormattaEuro's Double argument both
                        ' follow the current culture: under Italian settings "12,5" becomes
                        ' "12,50". Text that is not numeric stores VALORE_ZERO.
                        If IsNumeric(lvwElenco.Items.Item(riga).SubItems(3).Text) Then
                            .PrezzoAcquisto = FormattaEuro(lvwElenco.Items.Item(riga).SubItems(3).Text)
                        Else
                            .PrezzoAcquisto = VALORE_ZERO
                        End If
                        ' Stock quantities and values are set to 0 on every row, so an update
                        ' hands zeros to ModificaDati as well.
                        .Giacenza = 0
                        .Carico = 0
                        .Scarico = 0
                        .ScortaMin = 0
                        .ValCarico = 0
                        .ValScarico = 0
                        .ValAttuale = 0
                        ' The wine fields are cleared on every row.
                        .ProduttoreVino = String.Empty
                        .RegioneVino = String.Empty
                        .ZonaVino = String.Empty
                        .AnnoVino = String.Empty
                        .FormatoVino = String.Empty
                        .ScansiaVino = String.Empty
                        .Immagine = FormattaApici(lvwElenco.Items.Item(riga).SubItems(5).Text)
                        .Note = FormattaApici(lvwElenco.Items.Item(riga).SubItems(6).Text)

                        If verifica = 0 Then
                            aggiunti = aggiunti + 1
                            .InserisciDati(TAB_ARTICOLI)
                        Else
                            modificati = modificati + 1
                            ' The key is the raw code text, the same value VerificaEsistenzaCodice
                            ' checked.
                            .ModificaDati(TAB_ARTICOLI, txt)
                        End If
                    End With
                End If
            Next
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Articles are matched by Codice. Existing ones are overwritten, including the flags and the
    ''' fixed values set below.
    ''' </summary>
    Public Sub EsportaArticoliHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.Articoli)
            End If
            ' Sorted on Codice so that Find matches the list's code against the provider's
            ' articles.
            dv.Sort = "Codice"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer = 0
            Dim modificati As Integer = 0
            Dim cerca As Integer

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    cerca = dv.Find(txt)
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        drv = dv.AddNew
                    Else
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        .BeginEdit()
                        ' These four flags are written on every exported article, new or existing.
                        .Item("IsAttivo") = True
                        .Item("IsComposto") = False
                        .Item("IsInternet") = True
                        .Item("IsUMIntera") = False
                        .Item("Codice") = lvwElenco.Items.Item(riga).Text
                        .Item("Nome") = lvwElenco.Items.Item(riga).SubItems(1).Text
                        ' One unit column feeds both UMMovimenti and UMInventario, and one price
                        ' column feeds both CostoUltimo and CostoMedio.
                        .Item("UMMovimenti") = lvwElenco.Items.Item(riga).SubItems(2).Text
                        .Item("UMInventario") = lvwElenco.Items.Item(riga).SubItems(2).Text
                        ' The price text goes in as the list shows it, with no conversion here.
                        .Item("CostoUltimo") = lvwElenco.Items.Item(riga).SubItems(3).Text
                        .Item("CostoMedio") = lvwElenco.Items.Item(riga).SubItems(3).Text
                        .Item("Barcode") = lvwElenco.Items.Item(riga).SubItems(4).Text
                        .Item("Immagine") = lvwElenco.Items.Item(riga).SubItems(5).Text
                        .Item("Note") = lvwElenco.Items.Item(riga).SubItems(6).Text
                        .Item("DataInserimento") = Now.ToShortDateString
                        ' Gestione and Contesto are set to 1 for every exported article.
                        .Item("Gestione") = 1
                        .Item("Contesto") = 1
                        ' UMFattoreConversione receives the text "0,00".
                        .Item("UMFattoreConversione") = VALORE_ZERO
                        .EndEdit()
                    End With
                End If
            Next
            ' Written back once, after every checked article has been edited or added.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.Articoli, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Dati Azienda"

    ''' <summary>
    ''' Column order: 0 company name, 1 VAT number, 2 address, 3 town, 4 province, 5 CAP, 6 phone, 7
    ''' fax, 8 email, 9 website. Province comes before CAP here, unlike the client lists.
    ''' ImportaDatiAziendaAmica and EsportaDatiAziendaHs use these indexes.
    ''' </summary>
    Public Sub CaricaColonneDatiAzienda(ByVal lvwElenco As ListView)
        Try
            lvwElenco.Columns.Clear()
            Dim chRagioneSociale As New ColumnHeader
            chRagioneSociale.Text = "Ragione Sociale"
            lvwElenco.Columns.Add(chRagioneSociale)
            Dim chPIva As New ColumnHeader
            chPIva.Text = "Partita IVA"
            lvwElenco.Columns.Add(chPIva)
            Dim chIndirizzo As New ColumnHeader
            chIndirizzo.Text = "Indirizzo"
            lvwElenco.Columns.Add(chIndirizzo)
            Dim chCity As New ColumnHeader
            chCity.Text = "Città"
            lvwElenco.Columns.Add(chCity)
            Dim chProv As New ColumnHeader
            chProv.Text = "Provincia"
            lvwElenco.Columns.Add(chProv)
            Dim chCAP As New ColumnHeader
            chCAP.Text = "CAP"
            lvwElenco.Columns.Add(chCAP)
            Dim chPhone As New ColumnHeader
            chPhone.Text = "Telefono"
            lvwElenco.Columns.Add(chPhone)
            Dim chFax As New ColumnHeader
            chFax.Text = "Fax"
            lvwElenco.Columns.Add(chFax)
            Dim chMail As New ColumnHeader
            chMail.Text = "E-mail"
            lvwElenco.Columns.Add(chMail)
            Dim chInternet As New ColumnHeader
            chInternet.Text = "Internet"
            lvwElenco.Columns.Add(chInternet)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the local Azienda table in the order of CaricaColonneDatiAzienda.
    ''' </summary>
    Public Sub CaricaDatiAziendaHs(ByVal lvwElenco As ListView)
        Dim cn As New OleDbConnection(ConnString)
        Try
            Cursor.Current = Cursors.WaitCursor

            CaricaColonneDatiAzienda(lvwElenco)
            cn.Open()

            Dim cmd As New OleDbCommand("SELECT * FROM Azienda ORDER BY Id ASC", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            lvwElenco.Items.Clear()

            Do While dr.Read
                ' RagSoc is the item Text, which EsportaDatiAziendaHs uses to find the company.
                Dim lvw As New ListViewItem(dr.Item("RagSoc").ToString)
                lvw.SubItems.Add(dr.Item("Iva").ToString)
                lvw.SubItems.Add(dr.Item("Indirizzo").ToString)
                lvw.SubItems.Add(dr.Item("Città").ToString)
                ' Prov goes to index 4 and Cap to 5, following the header order.
                lvw.SubItems.Add(dr.Item("Prov").ToString)
                lvw.SubItems.Add(dr.Item("Cap").ToString)
                lvw.SubItems.Add(dr.Item("Tel").ToString)
                lvw.SubItems.Add(dr.Item("Fax").ToString)
                lvw.SubItems.Add(dr.Item("Mail").ToString)
                lvw.SubItems.Add(dr.Item("Internet").ToString)
                lvwElenco.Items.Add(lvw)
            Loop
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale dati trovati: " & lvwElenco.Items.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Lists the AziendeInterne records, taking the legal-seat address fields.
    ''' </summary>
    Public Sub CaricaDatiAziendaAmica(ByVal lvwElenco As ListView)
        Try
            Dim dp As DataProvider = frmMain.DataProvider

            If dp Is Nothing Then
                Beep()
                Exit Sub
            End If

            ' AziendeInterne supplies the company records, unfiltered.
            Dim dv As DataView = dp.GetData(dp.DataKeys.AziendeInterne)

            Cursor.Current = Cursors.WaitCursor

            CaricaColonneDatiAzienda(lvwElenco)

            lvwElenco.Items.Clear()
            For Each dr As DataRowView In dv
                Dim lvw As New ListViewItem(dr.Item("RagioneSociale1").ToString)
                lvw.SubItems.Add(dr.Item("PartitaIVA").ToString)
                ' The legal-seat fields fill the address, town, province, CAP, phone and fax
                ' columns.
                lvw.SubItems.Add(dr.Item("SedeLegaleIndirizzo").ToString)
                lvw.SubItems.Add(dr.Item("SedeLegaleLocalità").ToString)
                lvw.SubItems.Add(dr.Item("SedeLegaleProvincia").ToString)
                lvw.SubItems.Add(dr.Item("SedeLegaleCap").ToString)
                lvw.SubItems.Add(dr.Item("SedeLegaleTelefono1").ToString)
                lvw.SubItems.Add(dr.Item("SedeLegaleFax").ToString)
                lvw.SubItems.Add(dr.Item("Email").ToString)
                lvw.SubItems.Add(dr.Item("Http").ToString)
                lvwElenco.Items.Add(lvw)
            Next
            lvwElenco.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            frmMain.SetStatus("Totale dati trovati: " & dv.Count.ToString)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Always updates the record whose Codice is 1 and never inserts, so aggiunti stays 0. With
    ''' several rows checked, each one overwrites the same record and the last checked row wins. The
    ''' logo bytes are read from Bianco.bmp in the program folder for every row. If the file cannot
    ''' be read, CreaStream shows its message, Immagine is Nothing, and the update still runs.
    ''' </summary>
    Public Sub ImportaDatiAziendaAmica(ByVal lvwElenco As ListView)
        ' One Azienda object serves every checked row, and each row overwrites its properties.
        Dim azienda As New Anagrafiche.Azienda(ConnString)
        Dim cn As New OleDbConnection(ConnString)
        Dim cmd As New OleDbCommand("SELECT * FROM Azienda ORDER BY Id ASC", cn)

        Try
            Dim aggiunti, modificati As Integer

            aggiunti = 0
            modificati = 0

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    With azienda
                        ' The key is fixed at 1, and ModificaDati below receives this value as its
                        ' key.
                        .Codice = 1
                        ' The item Text holds the company name.
                        .RagSociale = FormattaApici(lvwElenco.Items.Item(riga).Text)
                        .Piva = FormattaApici(lvwElenco.Items.Item(riga).SubItems(1).Text)
                        .Indirizzo = FormattaApici(lvwElenco.Items.Item(riga).SubItems(2).Text)
                        .Città = FormattaApici(lvwElenco.Items.Item(riga).SubItems(3).Text)
                        .Provincia = FormattaApici(lvwElenco.Items.Item(riga).SubItems(4).Text)
                        .Cap = FormattaApici(lvwElenco.Items.Item(riga).SubItems(5).Text)
                        .Telefono = FormattaApici(lvwElenco.Items.Item(riga).SubItems(6).Text)
                        .Fax = FormattaApici(lvwElenco.Items.Item(riga).SubItems(7).Text)
                        .Email = FormattaApici(lvwElenco.Items.Item(riga).SubItems(8).Text)
                        .Internet = FormattaApici(lvwElenco.Items.Item(riga).SubItems(9).Text)
                        ' Fields the list does not carry are set to empty text on every row.
                        .Descrizione = String.Empty
                        .CodFisc = String.Empty
                        .Rea = String.Empty
                        .Iri = String.Empty
                        .Nazione = String.Empty
                        .PercorsoImg = String.Empty
                        .Attività = String.Empty
                        .PercorsoDB = String.Empty
                        .TipoPagamento = String.Empty
                        .Banca = String.Empty
                        .Cin = String.Empty
                        .Abi = String.Empty
                        .Cab = String.Empty
                        .Cc = String.Empty
                        .Iban = String.Empty
                        ' StartupPath plus "\Bianco.bmp" gives the full logo path, which is read
                        ' again for each row.
                        .Immagine = CreaStream(Application.StartupPath & PERCORSO_IMG_LOGO)

                        ' Counted before the update call, so every checked row counts as one
                        ' update.
                        modificati = modificati + 1
                        .ModificaDati(TAB_AZIENDA, .Codice)
                    End With
                End If
            Next
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Matched on RagioneSociale1, so a company whose name has changed is exported as a new record,
    ''' not as an update.
    ''' </summary>
    Public Sub EsportaDatiAziendaHs(ByVal lvwElenco As ListView)
        Dim txt As String
        Dim dv As DataView

        Try
            Dim dp As DataProvider = frmMain.DataProvider
            If dp IsNot Nothing Then
                dv = dp.GetData(dp.DataKeys.AziendeInterne)
            End If
            ' Sorting on RagioneSociale1 lets Find match the company name shown in column 0.
            dv.Sort = "RagioneSociale1"
            Dim drv As DataRowView

            If lvwElenco.Items.Count = 0 Then
                Exit Sub
            End If

            Dim aggiunti As Integer = 0
            Dim modificati As Integer = 0
            Dim cerca As Integer

            Cursor.Current = Cursors.WaitCursor

            For riga As Integer = 0 To lvwElenco.Items.Count - 1
                If lvwElenco.Items.Item(riga).Checked Then

                    txt = lvwElenco.Items.Item(riga).Text
                    ' A name with no exact match in RagioneSociale1 gives -1 and a new company
                    ' record.
                    cerca = dv.Find(txt)
                    If cerca = -1 Then
                        aggiunti = aggiunti + 1
                        drv = dv.AddNew
                    Else
                        drv = dv.Item(cerca)
                        modificati = modificati + 1
                    End If

                    With drv
                        .BeginEdit()
                        ' The name used for the match is written back unchanged.
                        .Item("RagioneSociale1") = lvwElenco.Items.Item(riga).Text
                        ' DataTable column lookup ignores case when only one column matches, so
                        ' "PartitaIva" reaches the column read as "PartitaIVA" in
                        ' CaricaDatiAziendaAmica.
                        .Item("PartitaIva") = lvwElenco.Items.Item(riga).SubItems(1).Text
                        .Item("SedeLegaleIndirizzo") = lvwElenco.Items.Item(riga).SubItems(2).Text
                        .Item("SedeLegaleLocalità") = lvwElenco.Items.Item(riga).SubItems(3).Text
                        .Item("SedeLegaleProvincia") = lvwElenco.Items.Item(riga).SubItems(4).Text
                        .Item("SedeLegaleCap") = lvwElenco.Items.Item(riga).SubItems(5).Text
                        .Item("SedeLegaleTelefono1") = lvwElenco.Items.Item(riga).SubItems(6).Text
                        .Item("SedeLegaleFax") = lvwElenco.Items.Item(riga).SubItems(7).Text
                        ' The operating-seat fields repeat list columns 2 to 7, because the list
                        ' carries a single address.
                        .Item("SedeOperativaIndirizzo") = lvwElenco.Items.Item(riga).SubItems(2).Text
                        .Item("SedeOperativaLocalità") = lvwElenco.Items.Item(riga).SubItems(3).Text
                        .Item("SedeOperativaProvincia") = lvwElenco.Items.Item(riga).SubItems(4).Text
                        .Item("SedeOperativaCap") = lvwElenco.Items.Item(riga).SubItems(5).Text
                        .Item("SedeOperativaTelefono1") = lvwElenco.Items.Item(riga).SubItems(6).Text
                        .Item("SedeOperativaFax") = lvwElenco.Items.Item(riga).SubItems(7).Text
                        ' Email and Http take the last two list columns; no separate
                        ' operating-seat email is set.
                        .Item("Email") = lvwElenco.Items.Item(riga).SubItems(8).Text
                        .Item("Http") = lvwElenco.Items.Item(riga).SubItems(9).Text
                        .EndEdit()
                    End With
                End If
            Next
            ' Written back once, after every checked company has been edited or added.
            frmMain.DataProvider.UpdateCompany(DataProvider.DataKeys.AziendeInterne, False)
            frmMain.SetStatus(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati))
            MessageBox.Show(String.Format("Aggiornamento dati completato con succeso! {0} elementi aggiunti; {1} elementi aggiornati.", aggiunti, modificati), NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Acquisti"

    ''' <summary>
    ''' Column layout for purchase documents: company name, date, document, number, document total,
    ''' payment and notes.
    ''' </summary>
    Public Sub CaricaColonneAcquisti(ByVal lvwElenco As ListView)
        Try
            ' Clearing first leaves exactly these seven headers at indexes 0 to 6.
            lvwElenco.Columns.Clear()
            Dim chRagioneSociale As New ColumnHeader
            chRagioneSociale.Text = "Ragione sociale"
            lvwElenco.Columns.Add(chRagioneSociale)
            Dim chData As New ColumnHeader
            chData.Text = "Data"
            lvwElenco.Columns.Add(chData)
            Dim chDocument As New ColumnHeader
            chDocument.Text = "Documento"
            lvwElenco.Columns.Add(chDocument)
            Dim chNumber As New ColumnHeader
            chNumber.Text = "Numero"
            lvwElenco.Columns.Add(chNumber)
            Dim chTot As New ColumnHeader
            chTot.Text = "Totale documento"
            lvwElenco.Columns.Add(chTot)
            Dim chPayment As New ColumnHeader
            chPayment.Text = "Pagamento"
            lvwElenco.Columns.Add(chPayment)
            Dim chNote As New ColumnHeader
            chNote.Text = "Note"
            lvwElenco.Columns.Add(chNote)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#End Region

End Module
