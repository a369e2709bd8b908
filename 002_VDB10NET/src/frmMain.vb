''' <summary>
''' The diagnostics window that ShowDiagnostics and ShowControlWindow open.
''' </summary>
Public Class frmMain
    Inherits Form

    Public Sub New()
        Text = "VDBasler10NET " + AssyBit + " Diagnostics"
        Icon = My.Resources.videoIcon
    End Sub
End Class
