<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.formFrameSkinner = New Elegant.Ui.FormFrameSkinner
        Me.TextBox1 = New Elegant.Ui.TextBox
        Me.GroupBox1 = New Elegant.Ui.GroupBox
        Me.Button2 = New Elegant.Ui.Button
        Me.Button1 = New Elegant.Ui.Button
        Me.GroupBox2 = New Elegant.Ui.GroupBox
        Me.ckbVisCaricaDati = New Elegant.Ui.CheckBox
        Me.cmdCaricaAzienda = New Elegant.Ui.Button
        Me.cmbAzienda = New Elegant.Ui.ComboBox
        Me.lvwElencoDati = New System.Windows.Forms.ListView
        Me.grbElencoDati = New Elegant.Ui.GroupBox
        Me.cmdAggiornaDati = New Elegant.Ui.Button
        Me.cmdDeselezionaTutto = New Elegant.Ui.Button
        Me.cmdSelezionaTutto = New Elegant.Ui.Button
        Me.cmdTrasferisciDati = New Elegant.Ui.Button
        Me.StatusBar1 = New Elegant.Ui.StatusBar
        Me.StatusBarNotificationsArea1 = New Elegant.Ui.StatusBarNotificationsArea
        Me.StatusBarPane2 = New Elegant.Ui.StatusBarPane
        Me.lblMessaggio = New Elegant.Ui.Label
        Me.StatusBarControlsArea1 = New Elegant.Ui.StatusBarControlsArea
        Me.StatusBarPane9 = New Elegant.Ui.StatusBarPane
        Dim ThemeSelector1 As Elegant.Ui.ThemeSelector = New Elegant.Ui.ThemeSelector(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grbElencoDati.SuspendLayout()
        Me.StatusBar1.SuspendLayout()
        Me.StatusBarNotificationsArea1.SuspendLayout()
        Me.StatusBarPane2.SuspendLayout()
        Me.StatusBarControlsArea1.SuspendLayout()
        Me.SuspendLayout()
        '
        'formFrameSkinner
        '
        Me.formFrameSkinner.AllowGlass = False
        Me.formFrameSkinner.Form = Me
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Id = "be6a1e53-392a-4173-93b9-03f4fec797a1"
        Me.TextBox1.Location = New System.Drawing.Point(16, 24)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(182, 21)
        Me.TextBox1.TabIndex = 7
        Me.TextBox1.Text = "TextBox1"
        Me.TextBox1.TextEditorWidth = 610
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Id = "46b36488-0d12-4177-ab3e-1bd1d22f8030"
        Me.GroupBox1.Location = New System.Drawing.Point(968, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(188, 96)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.Text = "Percorso dati Gestionale Lanterex"
        Me.GroupBox1.Visible = False
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Button2.Id = "0262c5df-3a66-4b4c-9d48-c77f69a3bc75"
        Me.Button2.Location = New System.Drawing.Point(92, 56)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "&Sfoglia"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Id = "3b04d028-8018-4f6c-a9ef-326d21ff4698"
        Me.Button1.Location = New System.Drawing.Point(4, 56)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "&Apri"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.ckbVisCaricaDati)
        Me.GroupBox2.Controls.Add(Me.cmdCaricaAzienda)
        Me.GroupBox2.Controls.Add(Me.cmbAzienda)
        Me.GroupBox2.Id = "bc861d3f-faef-4843-b010-bf92340257db"
        Me.GroupBox2.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(840, 96)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.Text = "Nome Azienda Gestionale Lanterex"
        '
        'ckbVisCaricaDati
        '
        Me.ckbVisCaricaDati.Id = "9ef8987e-0fbd-4c66-9f28-e046fa37ba40"
        Me.ckbVisCaricaDati.Location = New System.Drawing.Point(16, 56)
        Me.ckbVisCaricaDati.Name = "ckbVisCaricaDati"
        Me.ckbVisCaricaDati.Size = New System.Drawing.Size(200, 24)
        Me.ckbVisCaricaDati.TabIndex = 1
        Me.ckbVisCaricaDati.Text = "Visualizza finestra di caricamento dati"
        '
        'cmdCaricaAzienda
        '
        Me.cmdCaricaAzienda.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCaricaAzienda.Id = "979e0ba3-37e4-41ce-b678-17baed0830ce"
        Me.cmdCaricaAzienda.Location = New System.Drawing.Point(696, 56)
        Me.cmdCaricaAzienda.Name = "cmdCaricaAzienda"
        Me.cmdCaricaAzienda.Size = New System.Drawing.Size(128, 24)
        Me.cmdCaricaAzienda.TabIndex = 2
        Me.cmdCaricaAzienda.Text = "&Carica dati Azienda"
        '
        'cmbAzienda
        '
        Me.cmbAzienda.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAzienda.FormattingEnabled = False
        Me.cmbAzienda.Id = "a58d1ab1-1772-4766-a29b-c47a2376066b"
        Me.cmbAzienda.Location = New System.Drawing.Point(16, 24)
        Me.cmbAzienda.Name = "cmbAzienda"
        Me.cmbAzienda.Size = New System.Drawing.Size(808, 21)
        Me.cmbAzienda.TabIndex = 0
        Me.cmbAzienda.TextEditorWidth = 789
        '
        'lvwElencoDati
        '
        Me.lvwElencoDati.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwElencoDati.CheckBoxes = True
        Me.lvwElencoDati.FullRowSelect = True
        ListViewItem1.StateImageIndex = 0
        ListViewItem2.StateImageIndex = 0
        ListViewItem3.StateImageIndex = 0
        Me.lvwElencoDati.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3})
        Me.lvwElencoDati.Location = New System.Drawing.Point(16, 24)
        Me.lvwElencoDati.MultiSelect = False
        Me.lvwElencoDati.Name = "lvwElencoDati"
        Me.lvwElencoDati.Size = New System.Drawing.Size(808, 293)
        Me.lvwElencoDati.TabIndex = 0
        Me.lvwElencoDati.UseCompatibleStateImageBehavior = False
        Me.lvwElencoDati.View = System.Windows.Forms.View.Details
        '
        'grbElencoDati
        '
        Me.grbElencoDati.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbElencoDati.Controls.Add(Me.cmdAggiornaDati)
        Me.grbElencoDati.Controls.Add(Me.cmdDeselezionaTutto)
        Me.grbElencoDati.Controls.Add(Me.cmdSelezionaTutto)
        Me.grbElencoDati.Controls.Add(Me.cmdTrasferisciDati)
        Me.grbElencoDati.Controls.Add(Me.lvwElencoDati)
        Me.grbElencoDati.Id = "34d4c3ba-eee0-4c5f-b503-97e9bc94f01e"
        Me.grbElencoDati.Location = New System.Drawing.Point(16, 128)
        Me.grbElencoDati.Name = "grbElencoDati"
        Me.grbElencoDati.Size = New System.Drawing.Size(840, 368)
        Me.grbElencoDati.TabIndex = 1
        Me.grbElencoDati.Text = "Elenco dati che verranno esportati"
        '
        'cmdAggiornaDati
        '
        Me.cmdAggiornaDati.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAggiornaDati.Enabled = False
        Me.cmdAggiornaDati.Id = "1a2fbd78-1129-4ef9-b69b-a446b8ac4d5c"
        Me.cmdAggiornaDati.Location = New System.Drawing.Point(560, 328)
        Me.cmdAggiornaDati.Name = "cmdAggiornaDati"
        Me.cmdAggiornaDati.Size = New System.Drawing.Size(128, 24)
        Me.cmdAggiornaDati.TabIndex = 3
        Me.cmdAggiornaDati.Text = "&Aggiorna"
        '
        'cmdDeselezionaTutto
        '
        Me.cmdDeselezionaTutto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDeselezionaTutto.Enabled = False
        Me.cmdDeselezionaTutto.Id = "062077a8-a69e-449e-a360-64d9864c4eee"
        Me.cmdDeselezionaTutto.Location = New System.Drawing.Point(152, 328)
        Me.cmdDeselezionaTutto.Name = "cmdDeselezionaTutto"
        Me.cmdDeselezionaTutto.Size = New System.Drawing.Size(128, 24)
        Me.cmdDeselezionaTutto.TabIndex = 2
        Me.cmdDeselezionaTutto.Text = "&Deseleziona tutto"
        '
        'cmdSelezionaTutto
        '
        Me.cmdSelezionaTutto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelezionaTutto.Enabled = False
        Me.cmdSelezionaTutto.Id = "7934afce-d390-4586-bb65-b77626db429f"
        Me.cmdSelezionaTutto.Location = New System.Drawing.Point(16, 328)
        Me.cmdSelezionaTutto.Name = "cmdSelezionaTutto"
        Me.cmdSelezionaTutto.Size = New System.Drawing.Size(128, 24)
        Me.cmdSelezionaTutto.TabIndex = 1
        Me.cmdSelezionaTutto.Text = "&Seleziona tutto"
        '
        'cmdTrasferisciDati
        '
        Me.cmdTrasferisciDati.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTrasferisciDati.Enabled = False
        Me.cmdTrasferisciDati.Id = "2cb407ca-80ae-4f1f-998a-ec6248f7e2cd"
        Me.cmdTrasferisciDati.Location = New System.Drawing.Point(696, 328)
        Me.cmdTrasferisciDati.Name = "cmdTrasferisciDati"
        Me.cmdTrasferisciDati.Size = New System.Drawing.Size(128, 24)
        Me.cmdTrasferisciDati.TabIndex = 4
        Me.cmdTrasferisciDati.Text = "&Importa"
        '
        'StatusBar1
        '
        Me.StatusBar1.Controls.Add(Me.StatusBarNotificationsArea1)
        Me.StatusBar1.Controls.Add(Me.StatusBarControlsArea1)
        Me.StatusBar1.ControlsArea = Me.StatusBarControlsArea1
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusBar1.Location = New System.Drawing.Point(0, 558)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.NotificationsArea = Me.StatusBarNotificationsArea1
        Me.StatusBar1.Size = New System.Drawing.Size(870, 22)
        Me.StatusBar1.TabIndex = 13
        '
        'StatusBarNotificationsArea1
        '
        Me.StatusBarNotificationsArea1.Controls.Add(Me.StatusBarPane2)
        Me.StatusBarNotificationsArea1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusBarNotificationsArea1.Location = New System.Drawing.Point(0, 0)
        Me.StatusBarNotificationsArea1.MaximumSize = New System.Drawing.Size(0, 22)
        Me.StatusBarNotificationsArea1.MinimumSize = New System.Drawing.Size(0, 22)
        Me.StatusBarNotificationsArea1.Name = "StatusBarNotificationsArea1"
        Me.StatusBarNotificationsArea1.Size = New System.Drawing.Size(798, 22)
        Me.StatusBarNotificationsArea1.TabIndex = 1
        '
        'StatusBarPane2
        '
        Me.StatusBarPane2.Controls.Add(Me.lblMessaggio)
        Me.StatusBarPane2.Location = New System.Drawing.Point(0, 0)
        Me.StatusBarPane2.MaximumSize = New System.Drawing.Size(0, 22)
        Me.StatusBarPane2.MinimumSize = New System.Drawing.Size(0, 22)
        Me.StatusBarPane2.Name = "StatusBarPane2"
        Me.StatusBarPane2.Size = New System.Drawing.Size(72, 22)
        Me.StatusBarPane2.TabIndex = 0
        '
        'lblMessaggio
        '
        Me.lblMessaggio.Location = New System.Drawing.Point(5, 5)
        Me.lblMessaggio.Name = "lblMessaggio"
        Me.lblMessaggio.Size = New System.Drawing.Size(32, 13)
        Me.lblMessaggio.TabIndex = 0
        Me.lblMessaggio.Text = "Label1"
        '
        'StatusBarControlsArea1
        '
        Me.StatusBarControlsArea1.Controls.Add(Me.StatusBarPane9)
        Me.StatusBarControlsArea1.Dock = System.Windows.Forms.DockStyle.Right
        Me.StatusBarControlsArea1.Location = New System.Drawing.Point(798, 0)
        Me.StatusBarControlsArea1.MaximumSize = New System.Drawing.Size(0, 22)
        Me.StatusBarControlsArea1.MinimumSize = New System.Drawing.Size(0, 22)
        Me.StatusBarControlsArea1.Name = "StatusBarControlsArea1"
        Me.StatusBarControlsArea1.Size = New System.Drawing.Size(72, 22)
        Me.StatusBarControlsArea1.TabIndex = 0
        '
        'StatusBarPane9
        '
        Me.StatusBarPane9.Location = New System.Drawing.Point(0, 0)
        Me.StatusBarPane9.MaximumSize = New System.Drawing.Size(0, 22)
        Me.StatusBarPane9.MinimumSize = New System.Drawing.Size(0, 22)
        Me.StatusBarPane9.Name = "StatusBarPane9"
        Me.StatusBarPane9.Size = New System.Drawing.Size(20, 22)
        Me.StatusBarPane9.TabIndex = 6
        '
        'frmMain
        '
        Me.AcceptButton = Me.cmdTrasferisciDati
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(870, 580)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.grbElencoDati)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Hospitality Solution 3 - Importazione/Esportazione dati dal Gestionale Lanterex"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grbElencoDati.ResumeLayout(False)
        Me.StatusBar1.ResumeLayout(False)
        Me.StatusBar1.PerformLayout()
        Me.StatusBarNotificationsArea1.ResumeLayout(False)
        Me.StatusBarNotificationsArea1.PerformLayout()
        Me.StatusBarPane2.ResumeLayout(False)
        Me.StatusBarPane2.PerformLayout()
        Me.StatusBarControlsArea1.ResumeLayout(False)
        Me.StatusBarControlsArea1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents formFrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents GroupBox2 As Elegant.Ui.GroupBox
    Friend WithEvents ckbVisCaricaDati As Elegant.Ui.CheckBox
    Friend WithEvents cmdCaricaAzienda As Elegant.Ui.Button
    Friend WithEvents cmbAzienda As Elegant.Ui.ComboBox
    Friend WithEvents GroupBox1 As Elegant.Ui.GroupBox
    Friend WithEvents Button2 As Elegant.Ui.Button
    Friend WithEvents Button1 As Elegant.Ui.Button
    Friend WithEvents TextBox1 As Elegant.Ui.TextBox
    Friend WithEvents lvwElencoDati As System.Windows.Forms.ListView
    Friend WithEvents StatusBar1 As Elegant.Ui.StatusBar
    Friend WithEvents StatusBarNotificationsArea1 As Elegant.Ui.StatusBarNotificationsArea
    Friend WithEvents StatusBarPane2 As Elegant.Ui.StatusBarPane
    Friend WithEvents StatusBarControlsArea1 As Elegant.Ui.StatusBarControlsArea
    Friend WithEvents grbElencoDati As Elegant.Ui.GroupBox
    Friend WithEvents cmdDeselezionaTutto As Elegant.Ui.Button
    Friend WithEvents cmdSelezionaTutto As Elegant.Ui.Button
    Friend WithEvents cmdTrasferisciDati As Elegant.Ui.Button
    Friend WithEvents cmdAggiornaDati As Elegant.Ui.Button
    Friend WithEvents lblMessaggio As Elegant.Ui.Label
    Friend WithEvents StatusBarPane9 As Elegant.Ui.StatusBarPane

End Class
