Imports System.Data.OleDb

''' <summary>
''' Base of the local record classes. Each one lists its columns with their values, and InserisciDati
''' and ModificaDati write them as one INSERT or UPDATE with the values bound as parameters. The
''' callers pass texts through FormattaApici, which doubles quotes for a SQL literal; bound as
''' parameters they would be stored doubled, so the doubling is undone here.
''' </summary>
Public MustInherit Class Record
    Private ReadOnly strConn As String
    Private ReadOnly colonnaChiave As String

    Protected Sub New(ByVal strConn As String, ByVal colonnaChiave As String)
        Me.strConn = strConn
        Me.colonnaChiave = colonnaChiave
    End Sub

    ''' <summary>
    ''' The columns of the record, each with the value of its property.
    ''' </summary>
    Protected MustOverride Function Campi() As Dictionary(Of String, Object)

    ''' <summary>
    ''' Inserts one row into tabella from the properties.
    ''' </summary>
    Public Sub InserisciDati(ByVal tabella As String)
        Dim colonne As Dictionary(Of String, Object) = Campi()
        Dim sql As String = String.Format("INSERT INTO {0} ({1}) VALUES ({2})", tabella, String.Join(", ", colonne.Keys), String.Join(", ", colonne.Keys.Select(Function(c) "?")))
        Scrivi(sql, colonne.Values)
    End Sub

    ''' <summary>
    ''' Updates the row of tabella whose key column equals chiave.
    ''' </summary>
    Public Sub ModificaDati(ByVal tabella As String, ByVal chiave As Object)
        Dim colonne As Dictionary(Of String, Object) = Campi()
        Dim sql As String = String.Format("UPDATE {0} SET {1} WHERE {2} = ?", tabella, String.Join(", ", colonne.Keys.Select(Function(c) c & " = ?")), colonnaChiave)
        Scrivi(sql, colonne.Values, chiave)
    End Sub

    Private Sub Scrivi(ByVal sql As String, ByVal valori As IEnumerable(Of Object), Optional ByVal chiave As Object = Nothing)
        Dim cn As New OleDbConnection(strConn)
        Try
            cn.Open()
            Dim cmd As New OleDbCommand(sql, cn)
            For Each valore As Object In valori
                If TypeOf valore Is String Then
                    valore = CStr(valore).Replace("''", "'")
                ElseIf valore Is Nothing Then
                    valore = DBNull.Value
                End If
                cmd.Parameters.AddWithValue("?", valore)
            Next
            If chiave IsNot Nothing Then
                cmd.Parameters.AddWithValue("?", chiave)
            End If
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, NOME_PRODOTTO, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cn.Close()
        End Try
    End Sub

End Class
