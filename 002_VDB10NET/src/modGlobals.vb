''' <summary>
''' The service's shared state and helpers, used by Driver, ctrlVideo and frmDummy.
''' </summary>
Friend Module modGlobals

    Public gVideoCTRL As ctrlVideo
    Public gVSettings As New clsVideoSettings
    ''' <summary>
    ''' The UI thread's context, captured by frmDummy; calls without a context are marshalled to it.
    ''' </summary>
    Public SyncContext As SynchronizationContext
    Public ptrTester As Object
    Public LastOCRScore As Double() = {}
    Public LastOCRXPosition As Single
    Public SavedPMScore As Double
    Public ReadOnly AssyBit As String = If(Environment.Is64BitProcess, "x64", "x86")

    ''' <summary>
    ''' Hosts one Driver on the endpoint that App.config gives, with the UI loop on this thread.
    ''' </summary>
    Public Sub Main()
        Dim drv As New Driver
        drv.SetThreadContext()
        Dim host As New ServiceHost(drv)
        host.Open()
        Application.Run()
    End Sub

    Private mCallback As iDriverCallback
    ''' <summary>
    ''' Read during a client's call, this takes and keeps that client's callback channel, so that
    ''' status and InitDone reach it from then on. Read elsewhere, it gives the one kept.
    ''' </summary>
    Public ReadOnly Property gCallback As iDriverCallback
        Get
            If OperationContext.Current IsNot Nothing Then mCallback = OperationContext.Current.GetCallbackChannel(Of iDriverCallback)()
            Return mCallback
        End Get
    End Property

    ''' <summary>
    ''' The folder that holds the settings file; it is created when missing.
    ''' </summary>
    Public Function GetAppDataPath() As String
        Dim path As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VDB10NET")
        IO.Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>
    ''' Runs the menu item on frm, at any depth, whose shortcut is the released key.
    ''' </summary>
    Public Sub ProcessAccelerator(ByVal frm As Control, ByVal e As KeyEventArgs)
        If frm Is Nothing Then Exit Sub
        For Each ctl As Control In frm.Controls
            If TypeOf ctl Is ToolStrip Then RunShortcut(CType(ctl, ToolStrip).Items, e)
            ProcessAccelerator(ctl, e)
        Next
    End Sub

    Private Sub RunShortcut(ByVal items As ToolStripItemCollection, ByVal e As KeyEventArgs)
        For Each item As ToolStripItem In items
            If TypeOf item Is ToolStripMenuItem AndAlso CType(item, ToolStripMenuItem).ShortcutKeys = e.KeyData Then
                item.PerformClick()
                e.Handled = True
            End If
            If TypeOf item Is ToolStripDropDownItem Then RunShortcut(CType(item, ToolStripDropDownItem).DropDownItems, e)
        Next
    End Sub

End Module
