' Stand-in for the Elegant.Ui control library, a commercial WinForms library that no registry
' serves. Each control is the plain WinForms one with the members that frmMain's designer sets;
' the skinning and theme components have no visible effect, and the licenser checks nothing.

Public Class Button
    Inherits System.Windows.Forms.Button
    Public Property Id As String
End Class

Public Class CheckBox
    Inherits System.Windows.Forms.CheckBox
    Public Property Id As String
End Class

Public Class ComboBox
    Inherits System.Windows.Forms.ComboBox
    Public Property Id As String
    Public Property TextEditorWidth As Integer
End Class

Public Class TextBox
    Inherits System.Windows.Forms.TextBox
    Public Property Id As String
    Public Property TextEditorWidth As Integer
End Class

Public Class GroupBox
    Inherits System.Windows.Forms.GroupBox
    Public Property Id As String
End Class

''' <summary>
''' Sizes itself to its text, so a status message is shown in full.
''' </summary>
Public Class Label
    Inherits System.Windows.Forms.Label
    Public Sub New()
        AutoSize = True
    End Sub
End Class

Public Class StatusBar
    Inherits Panel
    Public Property ControlsArea As StatusBarControlsArea
    Public Property NotificationsArea As StatusBarNotificationsArea
End Class

Public Class StatusBarNotificationsArea
    Inherits Panel
End Class

Public Class StatusBarControlsArea
    Inherits Panel
End Class

''' <summary>
''' Grows with its contents, so the label it holds is not cut.
''' </summary>
Public Class StatusBarPane
    Inherits Panel
    Public Sub New()
        AutoSize = True
        AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    End Sub
End Class

Public Class FormFrameSkinner
    Inherits System.ComponentModel.Component
    Public Property AllowGlass As Boolean
    Public Property Form As Form
End Class

Public Class ThemeSelector
    Inherits System.ComponentModel.Component
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        container.Add(Me)
    End Sub
End Class

''' <summary>
''' Keeps the key it is given; it checks nothing and grants nothing.
''' </summary>
Public NotInheritable Class RibbonLicenser
    Public Shared Property LicenseKey As String
End Class
