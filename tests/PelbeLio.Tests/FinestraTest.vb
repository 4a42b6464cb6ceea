Imports Xunit
Imports PelbeLio.Tests.Programma

''' <summary>
''' The window's own jobs: start, loading a company, the loading-window checkbox, select and
''' deselect all.
''' </summary>
Public Class FinestraTest

    <Theory>
    <InlineData("Importa", "Hospitality Solution 3 -  Importazione dati dal Gestionale Lanterex", "Elenco dati che verranno importati in Hospitality Solution 3", "&Importa")>
    <InlineData("Esporta", "Hospitality Solution 3 -  Esportazione dati nel Gestionale Lanterex", "Elenco dati che verranno esportati nel Gestionale Lanterex", "&Esporta")>
    <InlineData(Nothing, "Hospitality Solution 3 - Importazione/Esportazione dati dal Gestionale Lanterex", "Elenco dati che verranno esportati", "&Importa")>
    Public Sub AvvioElencaLeAziendeESegueIlFileDiConfigurazione(ByVal operazione As String, ByVal titolo As String, ByVal elenco As String, ByVal pulsante As String)
        ' Opened with Nothing as the operation, the window shows the combined title and the import
        ' button text.
        Dim f As frmMain = Apri(operazione)
        Esegui(Sub()
                   ' The company combo lists the companies by Nome and starts on Id 1.
                   Assert.Equal({"Hotel Bellavista S.r.l.", "Ristorante Da Mario"}, f.cmbAzienda.Items.Cast(Of DataRowView)().Select(Function(r) r("Nome").ToString()))
                   Assert.Equal(1, f.cmbAzienda.SelectedValue)
                   Assert.Equal(titolo, f.Text)
                   Assert.Equal(elenco, f.grbElencoDati.Text)
                   Assert.Equal(pulsante, f.cmdTrasferisciDati.Text)
                   Assert.Equal("Per caricare i dati premere sul pulsante 'Carica dati Azienda'.", f.lblMessaggio.Text)
               End Sub)
        ' Messaggi stays empty for the whole start.
        Assert.Empty(Messaggi)
    End Sub

    <Fact>
    Public Sub CaricaAziendaAbilitaAggiornaEElencaITipoDiDati()
        ' The second argument preselects Nazioni as the data type.
        Dim f As frmMain = Apri("Importa", "Nazioni")
        Esegui(Sub()
                   ' The company is chosen before the click, so loading targets Id 1, and
                   ' ActiveCompanyId shows it afterwards.
                   f.cmbAzienda.SelectedValue = 1
                   f.cmdCaricaAzienda.PerformClick()
                   Assert.Equal(1, f.DataProvider.ActiveCompanyId)
                   Assert.True(f.cmdAggiornaDati.Enabled)
                   Assert.True(f.cmdTrasferisciDati.Enabled)
                   ' Loading the company lists the type's rows at once and shows their count in
                   ' the message.
                   Assert.Equal({"Italia", "Francia", "Germania"}, Lista(f))
                   Assert.Equal("Totale Nazioni trovate: 3", f.lblMessaggio.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub SenzaAziendaSceltaNonCaricaNulla()
        Dim f As frmMain = Apri("Importa", "Nazioni")
        Esegui(Sub()
                   ' An index of -1 leaves no company chosen. The click then loads nothing:
                   ' Aggiorna stays disabled, the three rows already listed remain, and the start
                   ' message is kept.
                   f.cmbAzienda.SelectedIndex = -1
                   f.cmdCaricaAzienda.PerformClick()
                   Assert.False(f.cmdAggiornaDati.Enabled)
                   Assert.Equal(3, f.lvwElencoDati.Items.Count)
                   Assert.Equal("Per caricare i dati premere sul pulsante 'Carica dati Azienda'.", f.lblMessaggio.Text)
               End Sub)
        Assert.Empty(Messaggi)
    End Sub

    <Fact>
    Public Sub LaCaselladellaFinestraDiCaricamentoGuidaIlDataProvider()
        Dim f As frmMain = Apri("Importa")
        Esegui(Sub()
                   ' The box starts checked, and each change reaches ShouldShowLoadingDialog,
                   ' which decides whether Read shows its loading window.
                   Assert.True(f.DataProvider.ShouldShowLoadingDialog)
                   f.ckbVisCaricaDati.Checked = False
                   Assert.False(f.DataProvider.ShouldShowLoadingDialog)
                   f.ckbVisCaricaDati.Checked = True
                   Assert.True(f.DataProvider.ShouldShowLoadingDialog)
               End Sub)
    End Sub

    <Fact>
    Public Sub SelezionaEDeselezionaTutto()
        Dim f As frmMain = Elenca("Importa", "Nazioni")
        Esegui(Sub()
                   ' After Elenca every listed row starts checked, and Deseleziona tutto unchecks
                   ' each of them.
                   Assert.All(f.lvwElencoDati.Items.Cast(Of ListViewItem)(), Sub(r) Assert.True(r.Checked))
                   f.cmdDeselezionaTutto.PerformClick()
                   Assert.All(f.lvwElencoDati.Items.Cast(Of ListViewItem)(), Sub(r) Assert.False(r.Checked))
               End Sub)
    End Sub

End Class
