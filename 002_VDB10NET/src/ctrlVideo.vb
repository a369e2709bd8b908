' A WinForms user control shows live frames from a Basler camera through the pylon library and
' drives the camera's attached light. The constructor opens the camera, sizes the picture and sets
' up the light. The grab toggle then starts and stops streaming, and each grabbed frame is
' converted on the grabber's thread and swapped into the picture box on the UI thread. Mouse drags
' on the picture mark a region, move a target or resize its crosses, or pan, and every change only
' invalidates the picture so that its Paint handler redraws the overlays. Window position, grab
' state and always-on-top are kept in gVSettings, and status lines go to a list that holds the
' newest entry first.
Imports Basler.Pylon
Imports System.Drawing.Imaging

Partial Public Class ctrlVideo

    Const ErrModID As String = "ctrlVideo"
    ''' <summary>
    ''' What a left drag on the picture edits. The values from roi up follow the order of cmbTrack's
    ''' items, because MouseDown adds one to the selected index. A value of off means no drag is
    ''' active.
    ''' </summary>
    Enum eTrackWhat As Byte
        off = 0
        roi = 1
        disppan = 2
        target = 3
        targSize1 = 4
        targSize2 = 5
    End Enum
    Dim mnChannels() As ToolStripMenuItem
    Dim TrackSPoint As Point, TrackEPoint As Point
    Dim OvKeyCol As Long
    Dim DispSizeX As Double, DispSizeY As Double
    ''' <summary>
    ''' Non-zero only between MouseDown and MouseUp. MouseMove uses this value as its condition and
    ''' does nothing while it is off.
    ''' </summary>
    Dim MouseTrackinProgress As eTrackWhat
    Dim RestrictMovement As Short

    Dim CrossPosX As Double, CrossPosY As Double
    Dim CrossColKey As Integer

    Public AllowClose As Boolean = False
    ''' <summary>
    ''' Image positions are shifted by this offset and then scaled by the zoom to get display
    ''' pixels. The mouse handlers apply the inverse mapping.
    ''' </summary>
    Public PanOffs As Point
    ''' <summary>
    ''' Display pixels per image pixel, used by the mouse mapping and by Paint. Both are 1.0 until
    ''' changed, which makes the two coordinate systems the same apart from the pan.
    ''' </summary>
    Public DispXZoom As Double = 1.0, DispYZoom As Double = 1.0

    ''' <summary>
    ''' Keeps the pin button in step with the stored always-on-top value. It returns at once until
    ''' the settings object exists. The LED controls are enabled only when ptrTester or gCallback is
    ''' set.
    ''' </summary>
    Public Sub ParentFormActivate()
        Try
            If gVSettings Is Nothing Then
                Exit Sub
            End If
            tbPushPin.Checked = (Me.TopMost <> 0)
            txtLED.Enabled = (ptrTester IsNot Nothing) Or (gCallback IsNot Nothing)
            tbLEDless.Enabled = txtLED.Enabled
            tbLEDMore.Enabled = txtLED.Enabled

        Catch ex As Exception
            'report the error
            ExceptionHandler("Activate", ex, ErrModID)
        End Try
    End Sub

    Public Sub ParentForm_Move(sender As Object, e As EventArgs)
        ' Tag is set only while ApplySettingsToFormVideo moves the parent form. That stops this
        ' handler from writing the form's half-applied position back into gVSettings between those
        ' assignments.
        If (Me.ParentForm Is Nothing = False) AndAlso (Me.ParentForm.WindowState <> FormWindowState.Minimized) And (Me.Tag Is Nothing) Then
            gVSettings.WindowHeight = Me.ParentForm.Height
            gVSettings.WindowWidth = Me.ParentForm.Width
            gVSettings.WindowHPos = Me.ParentForm.Left
            gVSettings.WindowVPos = Me.ParentForm.Top
        End If
    End Sub

    Public Sub ParentFormClosing(sender As Object, e As FormClosingEventArgs)
        Try
            gVSettings.AlwaysAcquire = tbGrab.Checked
            ' Unless AllowClose is set, closing the parent only hides it and the control lives on.
            ' AlwaysAcquire is saved first either way.
            If AllowClose = False Then
                VideoScreen = False
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        Catch ex As Exception
            'report the error
            ExceptionHandler("QueryUnload", ex, ErrModID)
        End Try
    End Sub

    Private Sub ctrlVideo_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try
            ' The order is to stop the stream, switch the light off, then close and dispose. The
            ' light parameter needs an open camera; the camera is closed even when either fails.
            Try
                If videoCamera.StreamGrabber.IsGrabbing Then
                    videoCamera.StreamGrabber.Stop()
                End If

                videoCamera.Parameters(PLCamera.BslLightDeviceOperationMode).SetValue(PLCamera.BslLightDeviceOperationMode.Off)
            Finally
                videoCamera.Close()
                videoCamera.Dispose()
            End Try
        Catch ex As Exception
            'report the error
            ExceptionHandler("Disposed", ex, ErrModID)
        End Try
    End Sub

    Private Sub ctrlVideo_Load(eventSender As Object, e As EventArgs) Handles MyBase.Load
        Try
            txtLED.Text = CStr(LEDpercent)
            ' The mode is read back from the camera so the button matches the light's real state.
            ' Setting Checked to True also raises btnLEDOnOff_CheckedChanged, which sends On
            ' again.
            If videoCamera.Parameters(PLCamera.BslLightDeviceOperationMode).GetValue() = PLCamera.BslLightDeviceOperationMode.On Then
                btnLEDOnOff.Text = "Turn LED Off"
                btnLEDOnOff.Checked = True
            ElseIf videoCamera.Parameters(PLCamera.BslLightDeviceOperationMode).GetValue() = PLCamera.BslLightDeviceOperationMode.Off Then
                btnLEDOnOff.Text = "Turn LED On"
            End If


        Catch ex As Exception 'report the error
            ExceptionHandler("Load", ex, ErrModID)
        End Try
    End Sub
    Private Sub PostVideoChannelSelect(CurSelection As Short)

    End Sub

    ''' <summary>
    ''' The delegate is created once and kept in a field so that each cross-thread call reuses it.
    ''' </summary>
    Delegate Sub dapplySettingstoformVideo(ByRef nocontrols As Boolean)
    Dim delApplySettings As dapplySettingstoformVideo = New dapplySettingstoformVideo(AddressOf ApplySettingsToFormVideo)
    Public Sub ApplySettingsToFormVideo(Optional ByRef NoControls As Boolean = True)
        Try
            ' Called from another thread, the call is re-run on the UI thread through Invoke, and
            ' all form work happens there.
            If Me.InvokeRequired Then
                Me.Invoke(delApplySettings, NoControls)
            Else
                RefreshLEDLevel()
                'use this to enlarge the control to fit the new window
                If (Me.ParentForm.WindowState <> FormWindowState.Minimized) And (Me.ParentForm.WindowState <> FormWindowState.Maximized) Then
                    ' Setting Left raises the parent's Move event before the other three values
                    ' are applied. The Tag marker lets ParentForm_Move skip those intermediate
                    ' moves.
                    Me.Tag = "applyingsettings"
                    Me.ParentForm.Left = gVSettings.WindowHPos
                    Me.ParentForm.Top = gVSettings.WindowVPos
                    Me.ParentForm.Height = gVSettings.WindowHeight
                    Me.ParentForm.Width = gVSettings.WindowWidth
                    Me.Tag = Nothing
                End If
                If gVSettings.AlwaysAcquire = True Then
                    ' Checking the grab button raises tbGrab_CheckedChanged, which starts the
                    ' stream.
                    tbGrab.Checked = gVSettings.AlwaysAcquire 'video has to be acquired before we port in the image
                End If
                If gVSettings.AlwaysOnTop Then
                    ' Cleared first because the click handler toggles it. The result is Checked =
                    ' True and TopMost = 1.
                    tbPushPin.Checked = False
                    tbPushPin_Click(tbPushPin, New EventArgs)
                End If
                If gVSettings.ShowCenter Then
                End If
            End If

        Catch ex As Exception
            'report the error
            ExceptionHandler("Apply Settings To Form Video", ex, ErrModID)
        End Try
    End Sub

    Public Sub RefreshLEDLevel()

    End Sub

    Public Sub PowerOnNeededLED()

    End Sub

    ''' <summary>
    ''' Size of the picture as a percentage of the 1440 by 1080 camera frame. It starts at 50, which
    ''' matches the 720 by 540 set in initCamera.
    ''' </summary>
    Dim zoomPercent As Single = 50.0F
    Const cameraWidth As Single = 1440F
    Const cameraHeight As Single = 1080F

    Private Sub tbLED_Click(sender As Object, e As EventArgs) Handles tbLEDMore.Click, tbLEDless.Click
        Try
            ' Each click moves the level by 5. A result outside 0 to 100 is rolled back and the
            ' camera is not touched, so 100 plus 5 gives 105, fails checkParam and restores 100.
            Dim OldVal As Single = LEDpercent
            If sender Is tbLEDMore Then
                LEDpercent += 5
                If checkParam(LEDpercent, 0, 100) Then
                    videoCamera.Parameters(Basler.Pylon.PLCamera.BslLightDeviceBrightness).SetValue(LEDpercent)
                    txtLED.Text = CStr(LEDpercent)
                Else
                    LEDpercent = OldVal
                End If
            ElseIf sender Is tbLEDless Then
                LEDpercent -= 5
                If checkParam(LEDpercent, 0, 100) Then
                    videoCamera.Parameters(Basler.Pylon.PLCamera.BslLightDeviceBrightness).SetValue(LEDpercent)
                    txtLED.Text = CStr(LEDpercent)
                Else
                    LEDpercent = OldVal
                End If
            End If
        Catch ex As Exception
            ExceptionHandler("LEDLess/More", ex, ErrModID)
        End Try
    End Sub

    Private Sub tbSaveImage_Click(sender As Object, e As EventArgs) Handles tbSaveImage.Click
        Try
            ' Using disposes the dialog after it closes. The image is saved only when the user
            ' confirms a file name.
            Using dlg As New SaveFileDialog With {.Filter = "PNG image|*.png", .DefaultExt = "png"}
                If dlg.ShowDialog() = DialogResult.OK Then SaveImage(dlg.FileName)
            End Using
        Catch ex As Exception
            ExceptionHandler("SaveImage", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the frame that the picture shows. It runs on the UI thread, where the frames are
    ''' swapped, so a frame grabbed meanwhile waits for it.
    ''' </summary>
    Public Sub SaveImage(ByVal filename As String)
        pbVideo.Image.Save(filename)
    End Sub


    Private Sub cmdZoomIn_Click(sender As Object, e As EventArgs) Handles cmdZoomOut.Click, cmdZoomIn.Click

        Try
            If sender Is cmdZoomIn Then
                ' Zoom in stops after reaching 100 and zoom out stops after reaching 40, in steps
                ' of 10. From 50, one zoom in gives 60, so the picture becomes 864 by 648.
                If zoomPercent <= 90 Then
                    zoomPercent += 10
                    pbVideo.Width = CInt(cameraWidth * zoomPercent / 100)
                    pbVideo.Height = CInt(cameraHeight * zoomPercent / 100)
                End If
            ElseIf sender Is cmdZoomOut Then
                If zoomPercent >= 50 Then
                    zoomPercent -= 10
                    pbVideo.Width = CInt(cameraWidth * zoomPercent / 100)
                    pbVideo.Height = CInt(cameraHeight * zoomPercent / 100)
                End If
            End If
        Catch ex As Exception
            ExceptionHandler("ZoomClick", ex, ErrModID)
        End Try
    End Sub

    Private Sub cmdPanCenter_Click(sender As Object, e As EventArgs)
        Try
            ' Restores the identity mapping between image and display pixels.
            DispXZoom = 1.0
            DispYZoom = 1.0
            PanOffs.X = 0
            PanOffs.Y = 0
        Catch ex As Exception
            ExceptionHandler("cmdCenter_Click", ex, ErrModID)
        End Try
    End Sub

    Delegate Sub delAddNotice(ByVal nts As String)
    ''' <summary>
    ''' Stored once so that Invoke from other threads reuses the same delegate.
    ''' </summary>
    Dim instDelAddNotice As delAddNotice = New delAddNotice(AddressOf AddNotice)
    Public Sub AddNotice(ByVal nts As String)
        If Me.InvokeRequired = True Then
            Me.Invoke(instDelAddNotice, nts)
        Else
            ' Trims entries from index 25 onward and then inserts at the top. With 30 entries this
            ' leaves 25 and then 26, and the newest line is at index 0.
            lstStatus.SuspendLayout()
            While (lstStatus.Items.Count > 25)
                lstStatus.Items.RemoveAt(25)
            End While
            lstStatus.Items.Insert(0, nts)
            lstStatus.ResumeLayout()
        End If
    End Sub
    Private Sub pbVideo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbVideo.MouseDown
        Try
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    Me.Cursor = Cursors.SizeNWSE
                    ' Combo index 0 gives roi, 1 disppan, 2 target, 3 targSize1 and 4 targSize2.
                    MouseTrackinProgress = CType(cmbTrack.SelectedIndex + 1, eTrackWhat)
                    If MouseTrackinProgress = eTrackWhat.roi Then
                        chkShowRegion.Checked = True
                    ElseIf MouseTrackinProgress = eTrackWhat.target Then
                        chkShowTarg.Checked = True
                    End If
                    ' Maps display to image pixels as display divided by zoom minus pan. With e.X
                    ' = 300, zoom 1.5 and pan 20 this gives 300 / 1.5 - 20 = 180.
                    TrackSPoint.X = CInt(e.X / DispXZoom - PanOffs.X)
                    TrackSPoint.Y = CInt(e.Y / DispYZoom - PanOffs.Y)
                    AnnotateDisplay()

                Case Windows.Forms.MouseButtons.Right
                    Me.Cursor = Cursors.Hand
                    MouseTrackinProgress = eTrackWhat.disppan
                    ' A pan stores the press relative to the current offset, without zoom. MouseUp
                    ' then sets the offset to release minus this value. With pan 20 and a press at
                    ' 100 the stored X is 80, and a release at 150 gives pan 70, which is 20 plus
                    ' the 50-pixel drag.
                    TrackSPoint.X = (e.X - PanOffs.X)
                    ' When RestrictMovement is 1 the vertical start is left unchanged, so only the
                    ' horizontal pan follows the drag.
                    If RestrictMovement <> 1 Then
                        TrackSPoint.Y = (e.Y - PanOffs.Y)
                    End If
            End Select
            ' This is a placeholder line. MouseMove overwrites it with live coordinates and
            ' MouseUp removes it, so it must stay at index 0 during a drag. A press that starts no
            ' drag adds none, as MouseUp would not remove it.
            If MouseTrackinProgress <> eTrackWhat.off Then lstStatus.Items.Insert(0, "X= Y=")
        Catch ex As Exception
            'report the error
            ExceptionHandler("Panel1_MouseDown", ex, ErrModID)
        End Try
    End Sub
    Private Sub pbVideo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbVideo.MouseMove
        Dim PtrMovement As Point
        ' The enum is tested as a number, so moves without a drag in progress are ignored.
        If (MouseTrackinProgress) Then
            Try
                PtrMovement = New Point(e.X, e.Y)
                ' A non-zero RestrictMovement pins the pointer's Y to the drag's start Y, so only
                ' X changes.
                If RestrictMovement Then
                    PtrMovement.Y = TrackSPoint.Y
                End If
                TrackEPoint.X = CInt(PtrMovement.X / DispXZoom - PanOffs.X)
                TrackEPoint.Y = CInt(PtrMovement.Y / DispYZoom - PanOffs.Y)
                ' Clamps the end point to non-negative image coordinates. The target case below
                ' recomputes from the pointer and does not use this clamp.
                If TrackEPoint.X < 0 Then TrackEPoint.X = 0
                If TrackEPoint.Y < 0 Then TrackEPoint.Y = 0
                Dim diffx As Double = (TrackEPoint.X - TrackSPoint.X)
                Dim diffy As Double = (TrackEPoint.Y - TrackSPoint.Y)

                ' Overwrites the placeholder line that MouseDown put at the top of the list.
                lstStatus.Items(0) = "X=" & CStr(TrackEPoint.X) & " Y=" & CStr(TrackEPoint.Y)
                Select Case MouseTrackinProgress
                    Case eTrackWhat.targSize1
                        ' The cross radius is the straight-line distance from the press to the
                        ' pointer. A drag of 30 right and 40 down gives a radius of 50.
                        gVSettings.CrosshairSize = CShort(Math.Sqrt((diffx ^ 2) + (diffy ^ 2)))
                        AnnotateDisplay()
                    Case eTrackWhat.targSize2
                        gVSettings.CrossHairSize2 = CShort(Math.Sqrt((diffx ^ 2) + (diffy ^ 2)))
                        AnnotateDisplay()
                    Case eTrackWhat.target
                        gVSettings.TargetX = CInt(PtrMovement.X / DispXZoom - PanOffs.X)
                        gVSettings.Targety = CInt(PtrMovement.Y / DispYZoom - PanOffs.Y)
                        AnnotateDisplay()

                    Case eTrackWhat.roi 'Realtime ROI
                        AnnotateDisplay() 'note: calls GUI method 
                    Case eTrackWhat.disppan 'Realtime panning, drawing on screen only
                        AnnotateDisplay()
                End Select

            Catch ex As Exception 'this could happen if the image is not within the display and we try to draw to it
                'report the error
                ExceptionHandler("MouseMove", ex, ErrModID)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Finishes a drag. It reports the outcome as a notice, applies the pan offset and returns the
    ''' state to off.
    ''' </summary>
    Private Sub pbVideo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbVideo.MouseUp
        Dim PtrMovement As New Point(e.X, e.Y)
        Try


            ' The release point is clamped to the bounds of this control, not those of pbVideo.
            ' Only the pan calculation below uses it.
            If PtrMovement.X < 0 Then
                PtrMovement.X = 0
            End If

            If PtrMovement.Y < 0 Then
                PtrMovement.Y = 0
            End If

            If PtrMovement.X > Me.Width Then
                PtrMovement.X = Me.Width
            End If

            If PtrMovement.Y > Me.Height Then
                PtrMovement.Y = Me.Height
            End If


            Me.Cursor = Cursors.Default
            If MouseTrackinProgress <> eTrackWhat.off Then
                ' Removes the placeholder line before AddNotice inserts the drag's result at the
                ' top.
                lstStatus.Items.RemoveAt(0)
            End If
            Select Case MouseTrackinProgress
                Case eTrackWhat.targSize1
                    AddNotice("Target 1 size = " & CInt(gVSettings.CrosshairSize))
                Case eTrackWhat.targSize2
                    AddNotice("Target 2 size = " & CInt(gVSettings.CrossHairSize2))
                Case eTrackWhat.target ' move the target and re-annotate
                    AddNotice("Target @: " & CStr(TrackEPoint.X) & ", " & CStr(TrackEPoint.Y))
                    AnnotateDisplay()

                Case eTrackWhat.roi 'Realtime ROI
                    AnnotateDisplay() 'note: calls GUI method 
                Case eTrackWhat.disppan 'Realtime panning, drawing on screen only
                    ' The new offset is the release point minus the press stored relative to the
                    ' old offset, so repeated drags add up.
                    PanOffs.X = PtrMovement.X - TrackSPoint.X
                    PanOffs.Y = PtrMovement.Y - TrackSPoint.Y
                    AddNotice("Pan: " & CStr(PanOffs.X) & ", " & CStr(PanOffs.Y))
            End Select

            ' Setting off here is what stops MouseMove from acting after the button is released.
            MouseTrackinProgress = eTrackWhat.off
        Catch ex As Exception
            ExceptionHandler("MouseUp", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the picture, and pbVideo_Paint draws the annotations over it, so they stay over
    ''' each new frame.
    ''' </summary>
    Public Sub AnnotateDisplay()
        pbVideo.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws in display pixels. Image positions go to display pixels with the pan and zoom, the
    ''' inverse of the mouse handlers; the result cross is given in display pixels already.
    ''' </summary>
    Private Sub pbVideo_Paint(sender As Object, e As PaintEventArgs) Handles pbVideo.Paint
        Try
            Dim xs(1) As Double, ys(1) As Double, xe(1) As Double, ye(1) As Double
            ' The inverse of the mouse mapping. With pan 20 and zoom 1.5, image X 180 becomes (180
            ' + 20) * 1.5 = 300.
            Dim toDispX = Function(x As Double) CSng((x + PanOffs.X) * DispXZoom)
            Dim toDispY = Function(y As Double) CSng((y + PanOffs.Y) * DispYZoom)
            If gVSettings.ShowCenter Then
                e.Graphics.DrawLine(Pens.Red, pbVideo.Width \ 2, 0, pbVideo.Width \ 2, pbVideo.Height)
                e.Graphics.DrawLine(Pens.Red, 0, pbVideo.Height \ 2, pbVideo.Width, pbVideo.Height \ 2)
            End If
            If chkShowTarg.Checked Then
                ' Both crosses share the target centre and differ only in radius, so both are
                ' drawn from the same DrawTarget call.
                For Each rad As Short In {gVSettings.CrosshairSize, gVSettings.CrossHairSize2}
                    DrawTarget(New Point(gVSettings.TargetX, gVSettings.Targety), rad, xs, ys, xe, ye)
                    For r As Integer = 0 To 1
                        e.Graphics.DrawLine(Pens.Yellow, toDispX(xs(r)), toDispY(ys(r)), toDispX(xe(r)), toDispY(ye(r)))
                    Next
                Next
            End If
            If chkShowResPos.Checked Then
                ' The result cross has a fixed radius of 10 and its segments are drawn without the
                ' pan and zoom mapping.
                DrawTarget(New Point(CInt(CrossPosX), CInt(CrossPosY)), 10, xs, ys, xe, ye)
                For r As Integer = 0 To 1
                    e.Graphics.DrawLine(Pens.Lime, CSng(xs(r)), CSng(ys(r)), CSng(xe(r)), CSng(ye(r)))
                Next
            End If
            If chkShowRegion.Checked Then
                Dim x1 As Single = toDispX(TrackSPoint.X), y1 As Single = toDispY(TrackSPoint.Y)
                Dim x2 As Single = toDispX(TrackEPoint.X), y2 As Single = toDispY(TrackEPoint.Y)
                ' Min and Abs make the rectangle valid for a drag in any direction, for example
                ' from the lower right to the upper left.
                e.Graphics.DrawRectangle(Pens.Cyan, Math.Min(x1, x2), Math.Min(y1, y2), Math.Abs(x2 - x1), Math.Abs(y2 - y1))
            End If
        Catch ex As Exception
            'report the error
            ExceptionHandler("AnnotateDisplay", ex, ErrModID)
        End Try
    End Sub

    Delegate Sub DelShowCrossAtPos(ByVal PosXPXL As Integer, ByVal PosYPXL As Integer, ByVal DoShow As Boolean, ByVal Colkey As Integer)
    ''' <summary>
    ''' Created once and reused for each call marshalled through Invoke.
    ''' </summary>
    Dim iDelShowCross As New DelShowCrossAtPos(AddressOf ShowCrossAtPos)
    ''' <summary>
    ''' Records the result cross and repaints, switching to the UI thread first when needed.
    ''' Changing chkShowResPos also repaints through its CheckedChanged handler.
    ''' </summary>
    Public Sub ShowCrossAtPos(ByVal PosXPXL As Integer, ByVal PosYPXL As Integer, Optional ByVal DoShow As Boolean = True, Optional ByVal Colkey As Integer = 0)
        If Me.InvokeRequired = True Then
            Me.Invoke(iDelShowCross, PosXPXL, PosYPXL, DoShow, Colkey)
        Else
            chkShowResPos.Checked = DoShow
            CrossPosX = PosXPXL
            CrossPosY = PosYPXL
            CrossColKey = Colkey

            AnnotateDisplay()
        End If
    End Sub

    Private Sub ctrlVideo_KeyUp(eventSender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ProcessAccelerator(Me.ParentForm, e)
    End Sub

    'Video display functions
    Private Sub tbGrab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbGrab.CheckedChanged
        Try
            toolBar1.SuspendLayout()
            ' Starts the stream only if it is not already running and stops it only if it is, so
            ' setting the same state twice does nothing. The mode is set to continuous acquisition
            ' before the start. With GrabLoop.ProvidedByStreamGrabber, the grabber's own thread
            ' raises ImageGrabbed.
            If (tbGrab.Checked) Then
                tbGrab.Image = My.Resources.camON
                If videoCamera.StreamGrabber.IsGrabbing = False Then
                    Basler.Pylon.Configuration.AcquireContinuous(videoCamera, Nothing)
                    videoCamera.StreamGrabber.Start(GrabStrategy.OneByOne, GrabLoop.ProvidedByStreamGrabber)
                End If
            Else
                tbGrab.Image = My.Resources.CamOFF
                If videoCamera.StreamGrabber.IsGrabbing Then
                    videoCamera.StreamGrabber.Stop()
                End If
            End If
            toolBar1.ResumeLayout()
        Catch ex As Exception
            'report the error
            ExceptionHandler("PushPin", ex, ErrModID)
        End Try
    End Sub

    Private Sub tbPushPin_Click(sender As Object, e As EventArgs) Handles tbPushPin.Click
        Try
            ' Toggles the pin, stores the state through the TopMost property, and also sets the
            ' parent form directly, because the property skips the form while it is hidden.
            tbPushPin.Checked = Not (tbPushPin.Checked)
            TopMost = CShort(IIf(tbPushPin.Checked, 1, 0))
            Me.ParentForm.TopMost = tbPushPin.Checked
        Catch ex As Exception
            'report the error
            ExceptionHandler("PushPin", ex, ErrModID)
        End Try
    End Sub
    Private Sub txtLED_KeyUp(sender As Object, e As KeyEventArgs) Handles txtLED.KeyUp
        Dim Inc As Single
        Dim ledval As Single = Single.Parse(txtLED.Text)
        e.Handled = True
        ' Up and Down change the value by 1, and PageUp and PageDown by 10. Other keys leave
        ' Handled False and nothing is sent to the camera. PageDown at 5 gives -5, which is shown
        ' and sent as 0.
        Select Case e.KeyCode
            Case Keys.Up : Inc = 1
            Case Keys.Down : Inc = -1
            Case Keys.PageDown : Inc = -10
            Case Keys.PageUp : Inc = 10
            Case Else : e.Handled = False
        End Select
        If e.Handled Then
            ledval += Inc
            ' TextChanged clamps the result, so Up at 100 gives 101, which is shown as 100. The
            ' shown value then sets the light.
            txtLED.Text = CStr(ledval)
            LEDpercent = CSng(txtLED.Text)
            videoCamera.Parameters(PLCamera.BslLightDeviceBrightness).SetValue(LEDpercent)
        End If
    End Sub

    Private Sub txtLED_TextChanged(sender As Object, e As EventArgs) Handles txtLED.TextChanged
        Try
            ' Val reads any leading number and yields 0 for text without one, so "abc" becomes 0
            ' and "150" is shown as 100.
            Dim LED As Single = CSng(Val(txtLED.Text))
            If LED > 100 Then LED = 100
            If LED < 0 Then LED = 0
            txtLED.Text = CStr(LED)
        Catch ex As Exception
            ExceptionHandler("txtLED", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Questionable property, showing/hiding the form or can this be used to focus on the form?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VideoScreen() As Boolean
        Get
            ' Visibility of the parent form, or False while the control has no parent.
            If Me.ParentForm Is Nothing Then
                Return False
            Else
                VideoScreen = Me.ParentForm.Visible
            End If
        End Get
        Set(value As Boolean)
            Try
                Select Case value
                    Case True
                        Me.ParentForm.Show()
                        ' Applies the stored always-on-top value through the TopMost property each
                        ' time the form is shown.
                        Me.TopMost = gVSettings.AlwaysOnTop
                    Case Else
                        Me.ParentForm.Hide()
                End Select
            Catch ex As Exception 'Items can be disposed of at points but may not be set to nothing yet. We test for this in Activate but the exception could still occur 
                'report the error
                ExceptionHandler("VideoScreen", ex, ErrModID)
            End Try
        End Set
    End Property

    Public Property TopMost() As Short
        Get
            ' Reads the stored setting. ParentFormActivate treats any non-zero value as pinned.
            TopMost = gVSettings.AlwaysOnTop
        End Get
        Set(value As Short)
            Try
                gVSettings.AlwaysOnTop = value
                ' When the form is hidden only the setting changes, and it is applied the next
                ' time VideoScreen is set True.
                If VideoScreen = False Then Return
                Me.ParentForm.TopMost = (gVSettings.AlwaysOnTop <> 0)
            Catch ex As Exception 'Items can be disposed of at points but may not be set to nothing yet. We test for this in Activate but the exception can still occur
                'report the error
                ExceptionHandler("AlwaysOnTop", ex, ErrModID)
            End Try
        End Set
    End Property


    Private Sub cmdShowRegion_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowRegion.CheckedChanged, chkShowResPos.CheckedChanged
        Try
            ' Repaints when the region or the result cross is switched on or off.
            AnnotateDisplay()
        Catch ex As Exception
            'report the error
            ExceptionHandler("cmdShowRegion", ex, ErrModID)
        End Try
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        Try
            ' A camera failure is reported here, and the control is still created.
            initCamera()
        Catch ex As Exception 'report the error
            ExceptionHandler("UserControl_Init", ex, ErrModID)
        End Try

    End Sub

    Private Sub lstStatus_DoubleClick(sender As Object, e As EventArgs) Handles lstStatus.DoubleClick
        ' A double click asks before clearing every status line.
        If MsgBox("Do you wish to clear the list?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            lstStatus.Items.Clear()
        End If
    End Sub

    Private Sub pnlMain_Resize(sender As Object, e As EventArgs)
        Try
            Dim cw As Double, ch As Double
            If cw > 1 Then cw = 1
            If ch > 1 Then ch = 1
            If (DispXZoom <> cw) Or (DispYZoom <> ch) Then
            End If
        Catch ex As Exception
            'report the error
            ExceptionHandler("pnlMainResize", ex, ErrModID)
        End Try
    End Sub

    Private Sub ClearAnnotaionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearAnnotaionsToolStripMenuItem.Click
        Try
            ' Only the region is turned off here. The repaint comes from chkShowRegion's
            ' CheckedChanged handler.
            chkShowRegion.Checked = False
        Catch ex As Exception
            'report the error
            ExceptionHandler("ClearAnnotations", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Fills index 0 with a horizontal segment and index 1 with a vertical one, each 2 * rad long
    ''' and centred on pt. For pt (100, 50) and rad 10 that is x 90 to 110 at y 50 and y 40 to 60 at
    ''' x 100. The arrays need at least two elements.
    ''' </summary>
    Private Sub DrawTarget(ByVal pt As Point, ByVal rad As Double, ByRef xs As Double(), ByRef ys As Double(), ByRef xe As Double(), ByRef ye As Double())
        Try
            xs(0) = pt.X - rad
            xe(0) = xs(0) + rad * 2
            ys(0) = pt.Y
            ye(0) = ys(0)
            xs(1) = pt.X
            xe(1) = xs(1)
            ys(1) = pt.Y - rad
            ye(1) = ys(1) + rad * 2
        Catch ex As Exception
            'report the error
            ExceptionHandler("DrawTarget", ex, ErrModID)
        End Try
    End Sub

    Private Sub mnuShowTarg_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowTarg.CheckedChanged
        Try
            ' A zero size would draw nothing, so showing the target first sets a radius of 50.
            If gVSettings.CrosshairSize = 0 Then
                gVSettings.CrosshairSize = 50
            End If
            AnnotateDisplay()
        Catch ex As Exception
            'report the error
            ExceptionHandler("chkShowCenter_Click", ex, ErrModID)
        End Try
    End Sub

    Private Sub cmbTrack_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTrack.SelectedIndexChanged
        ' Shows the chosen tracking mode as the menu's text.
        mnuTracking.Text = CStr(cmbTrack.Items(cmbTrack.SelectedIndex))
    End Sub

    Delegate Sub delmilchanged(chNum As Short, grabbing As Boolean)
    Dim delMilChangedHandler As delmilchanged = New delmilchanged(AddressOf MILChangedHandler)
    Private Sub MILChangedHandler(ByVal chNum As Short, ByVal grabbing As Boolean) 'chnNum = 0 based channel for cameras
        ' Runs on the UI thread, switching through Invoke when needed. FindIndex returns -1 when
        ' no channel item is checked.
        If Me.InvokeRequired = True Then
            Me.Invoke(delMilChangedHandler, chNum, grabbing)
        Else
            Dim i As Integer
            i = Array.FindIndex(mnChannels, Function(o) o.Checked = True)
            If chNum <> i Then
                PostVideoChannelSelect(chNum)
                ' A different channel hides the result cross, because its position belongs to the
                ' previous channel.
                chkShowResPos.Checked = False
            End If
            ' Setting the grab button starts or stops the stream through tbGrab_CheckedChanged.
            tbGrab.Checked = grabbing
        End If
    End Sub

    Private Sub CenterTargetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CenterTargetToolStripMenuItem.Click
        ' The middle of the shown picture, stored as a press there is stored by the mouse handlers.
        gVSettings.TargetX = CInt(pbVideo.Width / 2 / DispXZoom - PanOffs.X)
        gVSettings.Targety = CInt(pbVideo.Height / 2 / DispYZoom - PanOffs.Y)
        ' For example, a 720-pixel-wide picture with zoom 1 and no pan gives a target X of 360.
        AnnotateDisplay()
    End Sub

    Dim videoCamera As Camera
    ''' <summary>
    ''' Reused for each frame. It turns the camera's pixel data into the bitmap's layout.
    ''' </summary>
    Dim converter As New PixelDataConverter()
    ''' <summary>
    ''' Times the interval between displayed frames. It is reset on each start and stop so the first
    ''' frame after a start is shown at once.
    ''' </summary>
    Dim frameTimer As New Stopwatch()

    Private Sub OnGrabStarted(ByVal sender As Object, ByVal e As EventArgs)
        Try
            frameTimer.Reset()
        Catch ex As Exception
            'report the error
            ExceptionHandler("OnGrabStarted", ex, ErrModID)
        End Try
    End Sub

    Private Sub OnGrabStopped(ByVal sender As Object, ByVal e As GrabStopEventArgs)
        Try
            frameTimer.Reset()
            If e.Reason <> GrabStopReason.UserRequest Then
                ' Only stops that the program did not request raise a message, and that message
                ' includes the error text from the grabber.
                gUserMSGBox("A grab error occured: " & vbCrLf & e.ErrorMessage, MsgBoxStyle.OkOnly, "VDB10NET")
            End If
        Catch ex As Exception
            'report the error
            ExceptionHandler("OnGrabStopped", ex, ErrModID)
        End Try
    End Sub

    Private Sub OnImageGrabbed(ByVal sender As Object, ByVal e As ImageGrabbedEventArgs)
        Try
            'Get the grab result from the arguments
            Dim grabResult As IGrabResult = e.GrabResult

            ' Check if the image can be displayed
            If grabResult.IsValid Then
                ' Reduce the number of displayed images to a reasonable amount if the camera is acquiring
                ' images at a high frame rate

                If (frameTimer.IsRunning = False) Or (frameTimer.ElapsedMilliseconds > 33) Then
                    ' Frames arriving within 33 ms of the last shown one are dropped, so at most
                    ' about 30 frames a second reach the screen.
                    frameTimer.Restart()
                    ' The bitmap is sized from the constants that initCamera writes to the camera,
                    ' so the converted frame fills it exactly.
                    Dim bmp As New Bitmap(CInt(cameraWidth), CInt(cameraHeight), PixelFormat.Format32bppRgb)
                    Dim bmpData As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadWrite, bmp.PixelFormat)
                    ' BGRA8packed puts the bytes in the same order as Format32bppRgb. The output
                    ' buffer length is stride times height.
                    converter.OutputPixelFormat = PixelType.BGRA8packed
                    Dim ptrBmp As IntPtr = bmpData.Scan0
                    converter.Convert(ptrBmp, bmpData.Stride * bmp.Height, grabResult)
                    bmp.UnlockBits(bmpData)
                    ' The old frame is disposed only after the new one is assigned, so the box
                    ' never holds a disposed bitmap. The swap is posted to the UI thread, which
                    ' paints and saves the frames; Post does not wait, so a Stop called there
                    ' does not block this thread.
                    SyncContext.Post(Sub()
                                         Dim buff As Image = pbVideo.Image
                                         pbVideo.Image = bmp
                                         pbVideo.SizeMode = PictureBoxSizeMode.StretchImage
                                         If buff IsNot Nothing Then
                                             buff.Dispose()
                                         End If
                                     End Sub, Nothing)
                End If
            End If
        Catch ex As Exception
            'report the error
            ExceptionHandler("OnImageGrabbed", ex, ErrModID)
        End Try
    End Sub

    Private Sub initCamera()
        Try
            videoCamera = New Camera()
            ' The handlers are attached before Open so that CameraOpened fires and sets continuous
            ' acquisition.
            AddHandler videoCamera.CameraOpened, AddressOf Configuration.AcquireContinuous
            AddHandler videoCamera.StreamGrabber.GrabStarted, AddressOf OnGrabStarted
            AddHandler videoCamera.StreamGrabber.GrabStopped, AddressOf OnGrabStopped
            AddHandler videoCamera.StreamGrabber.ImageGrabbed, AddressOf OnImageGrabbed
            videoCamera.Open()

            Dim imageWidth As Int64 = CInt(cameraWidth) 'minimum
            ' Nearest rounds a value that the camera rejects to the closest allowed value.
            videoCamera.Parameters(PLCamera.Width).SetValue(imageWidth, IntegerValueCorrection.Nearest)
            Dim imageHeight As Int64 = CInt(cameraHeight) '960 = minimum
            videoCamera.Parameters(PLCamera.Height).SetValue(imageHeight, IntegerValueCorrection.Nearest)

            ' Half of the camera frame, which matches zoomPercent's starting value of 50.
            pbVideo.Width = 720
            pbVideo.Height = 540
            pbVideo.SizeMode = PictureBoxSizeMode.StretchImage

            ' The light has to be enabled, enumerated and selected before its current and
            ' brightness can be set.
            videoCamera.Parameters(PLCamera.BslLightControlMode).SetValue(PLCamera.BslLightControlMode.On)
            videoCamera.Parameters(Basler.Pylon.PLCamera.BslLightDeviceClearLastError).Execute()
            videoCamera.Parameters(Basler.Pylon.PLCamera.BslLightControlEnumerateDevices).Execute()
            videoCamera.Parameters(PLCamera.BslLightDeviceSelector).SetValue(PLCamera.BslLightDeviceSelector.Device1)
            videoCamera.Parameters(Basler.Pylon.PLCamera.BslLightDeviceMaxCurrent).SetValue(300)
            videoCamera.Parameters(Basler.Pylon.PLCamera.BslLightDeviceBrightness).SetValue(50)
            ' Reads the brightness back so LEDpercent holds what the camera accepted. Load later
            ' shows this value in txtLED.
            LEDpercent = CSng(videoCamera.Parameters(Basler.Pylon.PLCamera.BslLightDeviceBrightness).GetValue)
        Catch ex As Exception
            'report the error
            ExceptionHandler("initCamera", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' True when value lies within min and max, both ends included. For example, 0 and 100 pass
    ''' while 105 fails.
    ''' </summary>
    Private Function checkParam(ByVal value As Single, ByVal min As Single, ByVal max As Single) As Boolean
        Try
            If (value >= min) AndAlso (value <= max) Then
                checkParam = True
            Else
                checkParam = False
            End If
        Catch ex As Exception
            'report the error
            ExceptionHandler("checkParam", ex, ErrModID)
            checkParam = False
        End Try
    End Function

    Private Sub btnLEDOnOff_CheckedChanged(sender As Object, e As EventArgs) Handles btnLEDOnOff.CheckedChanged
        Try
            ' Sends the light mode to the camera and updates the label to offer the opposite
            ' action.
            If btnLEDOnOff.Checked = True Then
                videoCamera.Parameters(PLCamera.BslLightDeviceOperationMode).SetValue(PLCamera.BslLightDeviceOperationMode.On)
                btnLEDOnOff.Text = "Turn LED Off"
            Else
                videoCamera.Parameters(PLCamera.BslLightDeviceOperationMode).SetValue(PLCamera.BslLightDeviceOperationMode.Off)
                btnLEDOnOff.Text = "Turn LED On"
            End If
        Catch ex As Exception
            ExceptionHandler("LEDOn/Off", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Light brightness in percent. It is set from the camera in initCamera and kept within 0 to
    ''' 100 by the LED handlers.
    ''' </summary>
    Private LEDpercent As Single = 50.0F
End Class
