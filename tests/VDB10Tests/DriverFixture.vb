''' <summary>
''' Opens the service the way Sub Main does, on a UI thread of its own, once for all the tests.
''' </summary>
Public Class DriverFixture
    Implements IDisposable
    Public Drv As Driver
    Private Host As ServiceHost

    Public Sub New()
        ' The tests keep their settings file apart from the user's.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", IO.Path.Combine(IO.Path.GetTempPath(), "VDB10Tests"))
        Dim ready As New ManualResetEvent(False)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     Drv = New Driver
                                     Drv.SetThreadContext()
                                     Host = New ServiceHost(Drv)
                                     Host.Open()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                                 ready.Set()
                                 If failure Is Nothing Then Application.Run()
                             End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ready.WaitOne()
        If failure IsNot Nothing Then Throw failure
    End Sub

    Public Function Connect(ByVal recorder As StatusRecorder) As clsProxy
        Return New clsProxy(New InstanceContext(recorder), New NetTcpBinding(SecurityMode.None), Host.Description.Endpoints(0).Address)
    End Function

    ''' <summary>
    ''' Runs action on the UI thread and waits for it, after all that was posted there before.
    ''' </summary>
    Public Sub OnUI(ByVal action As Action)
        SyncContext.Send(Sub() action(), Nothing)
    End Sub

    ''' <summary>
    ''' Runs action as an in-process (COM) caller does, on a thread with no synchronization
    ''' context; an xunit test thread has one of its own.
    ''' </summary>
    Public Sub InProcess(ByVal action As Action)
        Dim caller As New Thread(Sub() action())
        caller.Start()
        caller.Join()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
        SyncContext.Post(Sub() Application.ExitThread(), Nothing)
    End Sub
End Class

<CollectionDefinition("Driver")>
Public Class DriverCollection
    Implements ICollectionFixture(Of DriverFixture)
End Class

''' <summary>
''' The client's callback object: keeps what the service sends.
''' </summary>
Public Class StatusRecorder
    Implements iDriverCallback
    Public Statuses As New Concurrent.ConcurrentQueue(Of String)
    Public ReadOnly InitDoneSignal As New ManualResetEvent(False)

    Public Sub Clear()
        Statuses = New Concurrent.ConcurrentQueue(Of String)
        InitDoneSignal.Reset()
    End Sub

    Public Sub UpdateStatus(ByVal stat As String, ByVal progress As Double) Implements iDriverCallback.UpdateStatus
        Statuses.Enqueue(stat)
    End Sub
    Public Sub InitDone() Implements iDriverCallback.InitDone
        InitDoneSignal.Set()
    End Sub
    Public Sub MoveLens(ByVal eqn As Double) Implements iDriverCallback.MoveLens
    End Sub
    Public Sub LEDDimmer(ByVal lednum As Byte, ByVal pwr As Single) Implements iDriverCallback.LEDDimmer
    End Sub
    Public Sub TurnLEDON(ByVal LedNum As Byte) Implements iDriverCallback.TurnLEDON
    End Sub
End Class

''' <summary>
''' The one client that has called SetCallback and, unless told not to, Initialize on a fresh
''' settings file; Dispose terminates the driver when it is still initialized. Under Mono, a
''' service in this process stopped accepting connections after a few aborted proxies of this
''' process had got callbacks (separate client processes were not affected), so the tests
''' share one.
''' </summary>
Public Class Session
    Implements IDisposable
    Private Shared SharedRecorder As StatusRecorder
    Private Shared SharedProxy As clsProxy
    Private ReadOnly Fixture As DriverFixture

    Public Sub New(ByVal fx As DriverFixture, Optional ByVal initialize As Boolean = True, Optional ByVal keepSettings As Boolean = False)
        Fixture = fx
        If SharedProxy Is Nothing Then
            SharedRecorder = New StatusRecorder
            SharedProxy = fx.Connect(SharedRecorder)
        End If
        SharedRecorder.Clear()
        If Not keepSettings Then IO.File.Delete(clsVideoSettings.SettingsPath())
        Proxy.SetCallback()
        If initialize Then
            Proxy.Initialize("VDB10Tests")
            Assert.True(Recorder.InitDoneSignal.WaitOne(30000), "InitDone did not arrive")
        End If
    End Sub

    Public ReadOnly Property Proxy As clsProxy
        Get
            Return SharedProxy
        End Get
    End Property

    Public ReadOnly Property Recorder As StatusRecorder
        Get
            Return SharedRecorder
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        If gVideoCTRL IsNot Nothing Then Proxy.Terminate()
        Fixture.OnUI(Sub()
                     End Sub)
    End Sub
End Class
