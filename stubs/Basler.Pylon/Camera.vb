' Stand-in for the camera and its SDK (Basler.Pylon), which no registry serves: a plain camera
' that makes its own frames, with only the members that ctrlVideo calls.

''' <summary>
''' A camera whose parameters keep the values set on them and whose stream grabber delivers a
''' moving test pattern of the Width and Height set on it.
''' </summary>
Public Class Camera
    Implements IDisposable

    Public Event CameraOpened As EventHandler(Of EventArgs)
    Public ReadOnly Parameters As New ParameterCollection
    Public ReadOnly StreamGrabber As StreamGrabber

    Public Sub New()
        StreamGrabber = New StreamGrabber(Me)
        Parameters(PLCamera.Width).SetValue(1440)
        Parameters(PLCamera.Height).SetValue(1080)
        Parameters(PLCamera.BslLightDeviceOperationMode).SetValue(PLCamera.BslLightDeviceOperationMode.Off)
    End Sub

    Public Sub Open()
        RaiseEvent CameraOpened(Me, EventArgs.Empty)
    End Sub

    Public Sub Close()
        If StreamGrabber.IsGrabbing Then StreamGrabber.Stop()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub
End Class

''' <summary>
''' Delivers about 30 frames a second on its own thread while grabbing.
''' </summary>
Public Class StreamGrabber
    Public Event GrabStarted As EventHandler(Of EventArgs)
    Public Event GrabStopped As EventHandler(Of GrabStopEventArgs)
    Public Event ImageGrabbed As EventHandler(Of ImageGrabbedEventArgs)

    Private ReadOnly source As Camera
    Private grabThread As Thread
    Private grabbing As Boolean

    Friend Sub New(ByVal camera As Camera)
        source = camera
    End Sub

    Public ReadOnly Property IsGrabbing As Boolean
        Get
            Return grabbing
        End Get
    End Property

    Public Sub Start(ByVal strategy As GrabStrategy, ByVal grabLoop As GrabLoop)
        grabbing = True
        RaiseEvent GrabStarted(Me, EventArgs.Empty)
        grabThread = New Thread(AddressOf Grab) With {.IsBackground = True}
        grabThread.Start()
    End Sub

    Public Sub [Stop]()
        grabbing = False
        If Thread.CurrentThread IsNot grabThread Then grabThread.Join()
        RaiseEvent GrabStopped(Me, New GrabStopEventArgs(GrabStopReason.UserRequest, ""))
    End Sub

    Private Sub Grab()
        Dim frame As Integer = 0
        While grabbing
            Dim width As Integer = CInt(source.Parameters(PLCamera.Width).GetValue())
            Dim height As Integer = CInt(source.Parameters(PLCamera.Height).GetValue())
            Dim pixels(width * height - 1) As Byte
            For y As Integer = 0 To height - 1
                For x As Integer = 0 To width - 1
                    ' Diagonal stripes that move 8 pixels a frame.
                    pixels(y * width + x) = CByte((x + y + frame * 8) And 255)
                Next
            Next
            RaiseEvent ImageGrabbed(Me, New ImageGrabbedEventArgs(New GrabResult(width, height, pixels)))
            frame += 1
            Thread.Sleep(33)
        End While
    End Sub
End Class

Public Class GrabStopEventArgs
    Inherits EventArgs
    Public ReadOnly Reason As GrabStopReason
    Public ReadOnly ErrorMessage As String

    Public Sub New(ByVal reason As GrabStopReason, ByVal errorMessage As String)
        Me.Reason = reason
        Me.ErrorMessage = errorMessage
    End Sub
End Class

Public Class ImageGrabbedEventArgs
    Inherits EventArgs
    Public ReadOnly GrabResult As IGrabResult

    Public Sub New(ByVal result As IGrabResult)
        GrabResult = result
    End Sub
End Class

Public Enum GrabStrategy
    OneByOne
End Enum

Public Enum GrabLoop
    ProvidedByStreamGrabber
End Enum

Public Enum GrabStopReason
    UserRequest
End Enum
