' Checks the drawing over the video picture and the mouse drags that move, size and pan it, each
' test working inside its own Session on the shared Driver fixture. Actions go either through the
' client proxy or, on the UI thread by way of the fixture's OnUI, through controls of gVideoCTRL.
' Results are read from gVSettings, from the status list and from pixel colours of snapshots.
' Mouse input is raised by calling Control's protected event raisers, and Drag strings together a
' press, one move and a release. The Collection attribute groups these tests with the others that
' share the Driver fixture, so xUnit runs them one at a time.
Imports System.Reflection

''' <summary>
''' What is drawn over the picture, and the drags that move and size it, on the control as Driver
''' builds it.
''' </summary>
<Collection("Driver")>
Public Class AnnotationTests
    Private ReadOnly fx As DriverFixture

    Public Sub New(ByVal fixture As DriverFixture)
        fx = fixture
    End Sub

    ''' <summary>
    ''' Renders the picture box, paint overlays included, into a new bitmap on the UI thread, so
    ''' pixel checks see what the user sees.
    ''' </summary>
    Private Function Snapshot() As Bitmap
        Dim bmp As Bitmap = Nothing
        fx.OnUI(Sub()
                    Dim pb As PictureBox = gVideoCTRL.pbVideo
                    bmp = New Bitmap(pb.Width, pb.Height)
                    pb.DrawToBitmap(bmp, New Rectangle(0, 0, pb.Width, pb.Height))
                End Sub)
        Return bmp
    End Function

    ''' <summary>
    ''' Raises a mouse event on the picture, as the user's pointer does.
    ''' </summary>
    Private Sub Mouse(ByVal name As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        ' OnMouseDown, OnMouseMove and OnMouseUp are protected on Control, so they are reached by
        ' reflection; invoking one raises the event to the picture's handlers just as real pointer
        ' input does.
        Dim raise As MethodInfo = GetType(Control).GetMethod("On" & name, BindingFlags.NonPublic Or BindingFlags.Instance)
        fx.OnUI(Sub() raise.Invoke(gVideoCTRL.pbVideo, {New MouseEventArgs(button, 1, x, y, 0)}))
    End Sub

    Private Sub Drag(ByVal button As MouseButtons, ByVal fromPoint As Point, ByVal toPoint As Point)
        Mouse("MouseDown", button, fromPoint.X, fromPoint.Y)
        Mouse("MouseMove", button, toPoint.X, toPoint.Y)
        Mouse("MouseUp", button, toPoint.X, toPoint.Y)
    End Sub

    <Fact>
    Public Sub CrosshairIsDrawnThroughTheCentreWhileShown()
        Using s As New Session(fx)
            s.Proxy.ShowCrossHair(True)
            Dim bmp As Bitmap = Snapshot()
            ' The point (width \ 2, 10) lies on the vertical line and (10, height \ 2) lies on the
            ' horizontal one, so together they prove both lines are drawn.
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(bmp.Width \ 2, 10).ToArgb())
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(10, bmp.Height \ 2).ToArgb())
            s.Proxy.ShowCrossHair(False)
            Assert.NotEqual(Color.Red.ToArgb(), Snapshot().GetPixel(bmp.Width \ 2, 10).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub ShowTargetDrawsTheResultCrossAtItsPosition()
        Using s As New Session(fx)
            Assert.NotEqual(Color.Lime.ToArgb(), Snapshot().GetPixel(95, 50).ToArgb())
            s.Proxy.ShowTarget(100, 50)
            Dim bmp As Bitmap = Snapshot()
            ' (95, 50) is five pixels left of the target and (100, 58) is eight below it, so both
            ' fall on the cross's arms.
            Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(95, 50).ToArgb())
            Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(100, 58).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub TargetDragMovesTheTargetsAndTellsWhere()
        Using s As New Session(fx)
            ' Index 2 of the track list is the mode in which a left drag moves the targets.
            fx.OnUI(Sub() gVideoCTRL.cmbTrack.SelectedIndex = 2)
            Drag(MouseButtons.Left, New Point(10, 10), New Point(200, 150))
            ' The target ends at the release point and is not shifted by the drag's length, so the
            ' start at (10, 10) plays no part.
            Assert.Equal(200, gVSettings.TargetX)
            Assert.Equal(150, gVSettings.Targety)
            Assert.Equal("Target @: 200, 150", gVideoCTRL.lstStatus.Items(0))
            Assert.True(gVideoCTRL.chkShowTarg.Checked)
            ' The yellow target mark reaches 40 pixels to the right of its centre.
            Assert.Equal(Color.Yellow.ToArgb(), Snapshot().GetPixel(200 + 40, 150).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub CrosshairToCenterDrawsTheTargetsInTheMiddleOfThePicture()
        Using s As New Session(fx)
            fx.OnUI(Sub()
                        gVideoCTRL.chkShowTarg.Checked = True
                        gVideoCTRL.CenterTargetToolStripMenuItem.PerformClick()
                    End Sub)
            Dim bmp As Bitmap = Snapshot()
            Assert.Equal(Color.Yellow.ToArgb(), bmp.GetPixel(bmp.Width \ 2 + 40, bmp.Height \ 2).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub SizeDragSetsTheTargetsHalfLength()
        Using s As New Session(fx)
            fx.OnUI(Sub() gVideoCTRL.cmbTrack.SelectedIndex = 3)
            ' The size is the drag's length: from (100, 100) to (130, 140) is sqrt(30² + 40²) =
            ' 50.
            Drag(MouseButtons.Left, New Point(100, 100), New Point(130, 140))
            Assert.Equal(50, gVSettings.CrosshairSize)
            Assert.Equal("Target 1 size = 50", gVideoCTRL.lstStatus.Items(0))
            ' The whole drag writes only one status line.
            Assert.Equal(1, gVideoCTRL.lstStatus.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PanDragMovesTheOffsetByTheDrag()
        Using s As New Session(fx)
            ' A right drag pans: (210 - 200, 120 - 100) gives an offset of (10, 20).
            Drag(MouseButtons.Right, New Point(200, 100), New Point(210, 120))
            Assert.Equal(New Point(10, 20), gVideoCTRL.PanOffs)
            Assert.Equal("Pan: 10, 20", gVideoCTRL.lstStatus.Items(0))
        End Using
    End Sub
End Class
