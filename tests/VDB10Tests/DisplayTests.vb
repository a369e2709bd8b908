' Checks live video, the LED light and zoom through the display control and the camera behind it,
' each test in its own Session on the shared Driver fixture. The camera is taken from ctrlVideo's
' private videoCamera field by reflection, so its stream state and parameters can be read
' directly. Frames arrive on the grabber's own thread, so NextFrame and PictureSize poll for about
' five seconds. An empty OnUI call lets queued UI work finish before the asserts run. Settings
' kept across sessions are tested by opening a second Session with keepSettings.
Imports System.Reflection
Imports Basler.Pylon

''' <summary>
''' The display's live video, light and zoom, on the control as Driver builds it.
''' </summary>
<Collection("Driver")>
Public Class DisplayTests
    Private ReadOnly fx As DriverFixture

    Public Sub New(ByVal fixture As DriverFixture)
        fx = fixture
    End Sub

    ''' <summary>
    ''' Reads the private field by its name, so renaming it in ctrlVideo breaks every test that
    ''' needs the camera.
    ''' </summary>
    Private Shared Function VideoCamera() As Camera
        Return CType(GetType(ctrlVideo).GetField("videoCamera", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(gVideoCTRL), Camera)
    End Function

    ''' <summary>
    ''' GetValue gives Nothing for a parameter that was never set, and CSng turns that into 0.
    ''' </summary>
    Private Shared Function Brightness() As Single
        Return CSng(VideoCamera().Parameters(PLCamera.BslLightDeviceBrightness).GetValue())
    End Function

    ''' <summary>
    ''' Waits for the picture to show a frame other than the one it shows now.
    ''' </summary>
    Private Shared Function NextFrame() As Image
        ' Compares by reference, so only a new Image object counts. 100 polls of 50 ms give about
        ' five seconds, after which Nothing means no new frame came.
        Dim shown As Image = gVideoCTRL.pbVideo.Image
        For r As Integer = 1 To 100
            If gVideoCTRL.pbVideo.Image IsNot shown Then Return gVideoCTRL.pbVideo.Image
            Thread.Sleep(50)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Waits for the picture to take the expected size: Mono applies a resize's width and height
    ''' as separate window events, and an older one can still arrive after the click.
    ''' </summary>
    Private Shared Function PictureSize(ByVal expected As Size) As Size
        ' Returns the size it ends with, so a failed assertion shows the real size instead of just
        ' a timeout.
        For r As Integer = 1 To 100
            If gVideoCTRL.pbVideo.Size = expected Then Exit For
            Thread.Sleep(50)
        Next
        Return gVideoCTRL.pbVideo.Size
    End Function

    <Fact>
    Public Sub GrabShowsTheFramesAndUncheckingStopsTheStream()
        Using s As New Session(fx)
            ' tbGrab toggles the stream: this click starts it and the later click stops it.
            fx.OnUI(Sub() gVideoCTRL.tbGrab.PerformClick())
            Dim frame As Image = NextFrame()
            ' 1440 x 1080 is the width and height the camera is created with.
            Assert.Equal(New Size(1440, 1080), frame.Size)
            Assert.NotNull(NextFrame())
            ' A frame that the UI thread is using, as a paint does, stays whole while frames arrive.
            Dim held As Size
            fx.OnUI(Sub()
                        Dim shown As Image = gVideoCTRL.pbVideo.Image
                        ' 300 ms spans about nine frames at 33 ms each.
                        Thread.Sleep(300)
                        held = shown.Size
                    End Sub)
            Assert.Equal(New Size(1440, 1080), held)
            fx.OnUI(Sub() gVideoCTRL.tbGrab.PerformClick())
            ' Stop clears the flag and joins the grab thread, so the stream has already stopped
            ' when the click returns.
            Assert.False(VideoCamera().StreamGrabber.IsGrabbing)
            ' A frame posted while the stream stopped is shown before this returns.
            fx.OnUI(Sub()
                    End Sub)
            ' With the stream stopped, the five-second wait ends with Nothing.
            Assert.Null(NextFrame())
        End Using
    End Sub

    <Fact>
    Public Sub GrabStateIsKeptWhenTheWindowClosesAndRestartsTheGrabAtInitialize()
        Using s As New Session(fx)
            fx.OnUI(Sub() gVideoCTRL.tbGrab.PerformClick())
            ' Closing the window while grabbing records the grab in AlwaysAcquire.
            fx.OnUI(Sub() gVideoCTRL.ParentForm.Close())
            Assert.True(gVSettings.AlwaysAcquire)
            s.Proxy.Terminate()
        End Using
        ' The second session keeps the saved settings, so its initialization restarts the grab and
        ' checks the button.
        Using s As New Session(fx, keepSettings:=True)
            Assert.True(gVideoCTRL.tbGrab.Checked)
            Assert.True(VideoCamera().StreamGrabber.IsGrabbing)
            Assert.NotNull(NextFrame())
        End Using
    End Sub

    <Fact>
    Public Sub LEDButtonSwitchesTheLightAndItsText()
        Using s As New Session(fx)
            Assert.Equal("Turn LED On", gVideoCTRL.btnLEDOnOff.Text)
            fx.OnUI(Sub() gVideoCTRL.btnLEDOnOff.PerformClick())
            ' The light's mode parameter holds the text On or Off that the button set.
            Assert.Equal("On", VideoCamera().Parameters(PLCamera.BslLightDeviceOperationMode).GetValue())
            Assert.Equal("Turn LED Off", gVideoCTRL.btnLEDOnOff.Text)
            fx.OnUI(Sub() gVideoCTRL.btnLEDOnOff.PerformClick())
            Assert.Equal("Off", VideoCamera().Parameters(PLCamera.BslLightDeviceOperationMode).GetValue())
            Assert.Equal("Turn LED On", gVideoCTRL.btnLEDOnOff.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LEDStepsByFiveAndStopsAtZeroAndHundred()
        Using s As New Session(fx)
            ' One step up from the starting 50 gives 55.
            fx.OnUI(Sub() gVideoCTRL.tbLEDMore.PerformClick())
            Assert.Equal(55.0F, Brightness())
            Assert.Equal("55", gVideoCTRL.txtLED.Text)
            ' Ten more steps would reach 105, but the value stops at 100.
            For r As Integer = 1 To 10
                fx.OnUI(Sub() gVideoCTRL.tbLEDMore.PerformClick())
            Next
            Assert.Equal(100.0F, Brightness())
            Assert.Equal("100", gVideoCTRL.txtLED.Text)
            ' 21 steps down would pass 0 by 5, but the value stops at 0.
            For r As Integer = 1 To 21
                fx.OnUI(Sub() gVideoCTRL.tbLEDless.PerformClick())
            Next
            Assert.Equal(0.0F, Brightness())
            Assert.Equal("0", gVideoCTRL.txtLED.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LEDBoxKeysStepItsNumberAndTypedTextIsShownClamped()
        Using s As New Session(fx)
            Dim box As ToolStripTextBox = gVideoCTRL.txtLED
            Dim keyUp As MethodInfo = GetType(ToolStripTextBox).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim press = Sub(k As Keys) fx.OnUI(Sub() keyUp.Invoke(box, {New KeyEventArgs(k)}))
            ' Up adds 1 (50 to 51) and PageDown takes off 10 (51 to 41).
            press(Keys.Up)
            Assert.Equal("51", box.Text)
            press(Keys.PageDown)
            Assert.Equal("41", box.Text)
            ' Typed text is rewritten clamped: 150 shows as 100, and Up at 100 stays at 100.
            fx.OnUI(Sub() box.Text = "150")
            Assert.Equal("100", box.Text)
            press(Keys.Up)
            Assert.Equal("100", box.Text)
            fx.OnUI(Sub() box.Text = "-7")
            Assert.Equal("0", box.Text)
            ' The box shows 0 for the typed -7 while the brightness stays at 100.
            Assert.Equal(100.0F, Brightness())
        End Using
    End Sub

    <Fact>
    Public Sub ZoomStepsByTenPercentBetweenFortyAndHundred()
        Using s As New Session(fx)
            ' Each click moves the scale of the 1440 x 1080 frame by 10 points. 60% gives 864 x
            ' 648. Five more clicks would reach 110% and stop at 100%. Seven clicks out from 100%
            ' stop at 40%, which is 576 x 432.
            fx.OnUI(Sub() gVideoCTRL.cmdZoomIn.PerformClick())
            Assert.Equal(New Size(864, 648), PictureSize(New Size(864, 648)))
            For r As Integer = 1 To 5
                fx.OnUI(Sub() gVideoCTRL.cmdZoomIn.PerformClick())
            Next
            Assert.Equal(New Size(1440, 1080), PictureSize(New Size(1440, 1080)))
            For r As Integer = 1 To 7
                fx.OnUI(Sub() gVideoCTRL.cmdZoomOut.PerformClick())
            Next
            Assert.Equal(New Size(576, 432), PictureSize(New Size(576, 432)))
        End Using
    End Sub

    <Fact>
    Public Sub LEDControlsAreEnabledOnlyWithATesterOrAClientCallback()
        Using s As New Session(fx)
            ' mCallback is private to modGlobals. Once it is cleared, reading gCallback from the
            ' UI thread, which has no OperationContext, gives Nothing.
            Dim kept As FieldInfo = GetType(Driver).Assembly.GetType("VDB10NET.modGlobals").GetField("mCallback", BindingFlags.NonPublic Or BindingFlags.Static)
            kept.SetValue(Nothing, Nothing)
            ' ParentFormActivate is where the enabled state of the LED controls is worked out
            ' again.
            fx.OnUI(Sub() gVideoCTRL.ParentFormActivate())
            Assert.False(gVideoCTRL.txtLED.Enabled)
            Assert.False(gVideoCTRL.tbLEDMore.Enabled)
            ' TesterPTR has no operation, so it is set in-process on the driver.
            fx.InProcess(Sub() fx.Drv.TesterPTR = New Object)
            fx.OnUI(Sub() gVideoCTRL.ParentFormActivate())
            Assert.True(gVideoCTRL.tbLEDless.Enabled)
            fx.InProcess(Sub() fx.Drv.TesterPTR = Nothing)
            ' Through the proxy, this call runs in a client's OperationContext, so gCallback keeps
            ' a channel again.
            s.Proxy.SetCallback()
            fx.OnUI(Sub() gVideoCTRL.ParentFormActivate())
            Assert.True(gVideoCTRL.txtLED.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TerminateStopsTheStreamAndSwitchesTheLightOff()
        Using s As New Session(fx)
            Dim cam As Camera = VideoCamera()
            fx.OnUI(Sub() gVideoCTRL.btnLEDOnOff.PerformClick())
            fx.OnUI(Sub() gVideoCTRL.tbGrab.PerformClick())
            Assert.True(cam.StreamGrabber.IsGrabbing)
            s.Proxy.Terminate()
            ' The empty OnUI call lets anything that Terminate queued on the UI thread run before
            ' the checks.
            fx.OnUI(Sub()
                    End Sub)
            Assert.False(cam.StreamGrabber.IsGrabbing)
            Assert.Equal("Off", cam.Parameters(PLCamera.BslLightDeviceOperationMode).GetValue())
        End Using
    End Sub
    <Fact>
    Public Sub SaveScreenWritesTheShownPictureToTheGivenFile()
        Using s As New Session(fx)
            fx.OnUI(Sub() gVideoCTRL.tbGrab.PerformClick())
            Assert.NotNull(NextFrame())
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "VDB10Tests-screen.png")
            ' Deleting the file first keeps a file left over from an earlier run from passing the
            ' test.
            IO.File.Delete(file)
            s.Proxy.SaveScreen(file, "")
            Using saved As Image = Image.FromFile(file)
                ' The saved picture has the camera frame's full 1440 x 1080 size.
                Assert.Equal(New Size(1440, 1080), saved.Size)
            End Using
        End Using
    End Sub
End Class
