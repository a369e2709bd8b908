Imports System.Threading

''' <summary>
''' Building this form installs the Windows Forms context that SyncContext captures.
''' </summary>
Public Class frmDummy
  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    SyncContext = SynchronizationContext.Current

  End Sub

End Class
