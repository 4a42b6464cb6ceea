Namespace My

    Partial Friend Class MyApplication

        ' The start opens frmMain's default instance, the one through which Procedure.vb reaches
        ' the running window (frmMain.Tag, frmMain.DataProvider, frmMain.SetStatus).
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PelbeLio.frmMain
        End Sub
    End Class

End Namespace
