' Exposes a camera video display to a host program both through COM and as a single-instance WCF
' service. Most members forward to the shared gVideoCTRL control, the gVSettings settings object
' and the gCallback host callback. SetThreadContext must run first on the UI thread so that
' SyncContext is captured. After that, members called from other threads re-run themselves on the
' UI thread, either blocking with Send or queuing with Post. Initialize builds the control and its
' hidden host form, and Terminate saves settings, closes both forms and drops the control; most
' members send exceptions to ExceptionHandler and return a default value. The errorhandler and
' ErrorHandlerElement classes add a WCF error handler that turns any service fault into one
' generic message.
Imports Basler.Pylon

Imports VDB10NET.ctrlVideo
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher
Imports System.Threading

''' <summary>
''' AutoDual gives COM clients both early- and late-bound access to the public members.
''' InstanceContextMode.Single means one Driver object serves every WCF caller, so Notifiers and the
''' form fields are shared by all of them. Reentrant lets that instance accept another call while it
''' is calling out, for example through gCallback.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), _
 System.Runtime.InteropServices.ComVisible(True), _
 ServiceBehavior(ConcurrencyMode:=ConcurrencyMode.Reentrant, InstanceContextMode:=InstanceContextMode.Single, IncludeExceptionDetailInFaults:=True)> _
Public Class Driver
  Implements iDriver

  ''' <summary>
  ''' ExceptionHandler gets this prefix along with each member's own name, so its reports show which
  ''' module and member failed.
  ''' </summary>
  Private Const ErrModID As String = "Driver: "
  ''' <summary>
  ''' ShowDiagnostics creates this form on first use and again after it has been closed and
  ''' disposed; Terminate closes it.
  ''' </summary>
  Private gFrmMain As frmMain
  ''' <summary>
  ''' Backing field for VideoHost; read it only through that property so the form gets built when it
  ''' is missing or disposed.
  ''' </summary>
  Private gfrmVideoHost As Form
  ''' <summary>
  ''' Objects told about progress by UpdateUserFeedback. They are late-bound, so each one only needs
  ''' writable Message and Progress members. AddNotifier keeps out duplicates.
  ''' </summary>
  Private Notifiers As New List(Of Object)


  ''' <summary>
  ''' The values are powers of two so they can be combined as bit flags, e.g. Missing Or Suspended =
  ''' 5.
  ''' </summary>
  Private Enum HDWOptStat As Short  ' used to define hardware options
    Missing = 1  ' device is missing from the system
    DeadUnrec = 2  ' device is now visible but cannot be located by the api
    Suspended = 4
    SkipCheckHealth = 8
    AppBusy = 16
  End Enum

  ''' <summary>
  ''' The getter reads gVideoCTRL directly on the calling thread. Only the setter is marshalled to
  ''' the UI thread.
  ''' </summary>
  Public Property Screen As Boolean Implements iDriver.Screen
    Get
      Return gVideoCTRL.VideoScreen
    End Get
    Set(value As Boolean)
      Try
        ' No synchronization context means a COM or WCF worker thread. Send blocks until the UI
        ' thread has applied the value, and the second Send only queues the LED call after the
        ' screen change is done. The LED call is made only when the screen is being turned on.
        If SynchronizationContext.Current Is Nothing Then
          SyncContext.Send(Sub() gVideoCTRL.VideoScreen = value, Nothing)
          If value Then SyncContext.Send(Sub() gVideoCTRL.PowerOnNeededLED(), Nothing)
        Else
          gVideoCTRL.VideoScreen = value
          If value Then gVideoCTRL.PowerOnNeededLED()
        End If
      Catch ex As Exception
        ExceptionHandler("Screen", ex, ErrModID)
      End Try
    End Set
  End Property
  ''' <summary>
  ''' Only channels 0 to 7 are looked up. A higher number (e.g. 9) returns 0, and so does any
  ''' failure inside the lookup.
  ''' </summary>
  Public Function LEDNumbyVidChan(vidchannum As Byte) As Byte Implements iDriver.LEDNumbyVidChan
    Try
      If vidchannum > 7 Then Return 0
      Return gVSettings.VChanSettings(vidchannum).LEDNum
    Catch ex As Exception
      ExceptionHandler("LEDNumByVidChan", ex, ErrModID)
      Return 0
    End Try
  End Function

  ''' <summary>
  ''' TopMost is Boolean, so the getter returns -1 for True under VB conversion. Both accessors do
  ''' nothing if Initialize has not yet created gVideoCTRL, and neither one marshals to the UI
  ''' thread.
  ''' </summary>
  Public Property AlwaysOnTop As Short Implements iDriver.AlwaysOnTop
    Get
      If gVideoCTRL Is Nothing Then Return 0
      Return gVideoCTRL.TopMost
    End Get
    Set(ByVal bESet As Short)
      If gVideoCTRL Is Nothing Then Exit Property
      gVideoCTRL.TopMost = bESet
    End Set
  End Property
  Public ReadOnly Property OCRFontFile As String Implements iDriver.OCRFontFile
    Get
      Return gVSettings.LastOCRFont
    End Get
  End Property

  ''' <summary>
  ''' Any nonzero Short converts to True when passed to ShowCrossHair.
  ''' </summary>
  Public WriteOnly Property CrossHair As Short Implements iDriver.CrossHair
    Set(bESet As Short)
      Try
        ShowCrossHair(bESet)
      Catch ex As Exception
        ExceptionHandler("CrossHair", ex, ErrModID)
      End Try
    End Set
  End Property

  ''' <summary>
  ''' Terminate sets this reference back to Nothing.
  ''' </summary>
  Public WriteOnly Property TesterPTR As Object Implements iDriver.TesterPTR
    Set(bESet As Object)
      Try
        ptrTester = bESet
      Catch ex As Exception
        ExceptionHandler("TesterPTR", ex, ErrModID)
      End Try
    End Set
  End Property

#Region "iResource interface"
  Public Function GetLicenses() As Short Implements iResource.GetLicenses
    Return 0
  End Function
#End Region
#Region "iResResMain interface"
  Public Sub ShowAlign() Implements iResResMain.ShowAlign
  End Sub
  ''' <summary>
  ''' Shows the same diagnostics form as ShowDiagnostics.
  ''' </summary>
  Public Sub ShowControlWindow() Implements iResResMain.ShowControlWindow
    ShowDiagnostics()
  End Sub

  Public Sub ShowDiagnostics() Implements iResResMain.ShowDiagnostics
    Try
      ' Post queues the call and returns at once. The re-entered call then runs on the UI thread,
      ' where Current is set, so it passes this check and does the work there.
      If SynchronizationContext.Current Is Nothing Then
        SyncContext.Post(Sub() ShowDiagnostics(), Nothing)
        Exit Sub
      End If
      ' A user closing the form disposes it, so a fresh one is built rather than showing a dead
      ' instance.
      If gFrmMain Is Nothing OrElse gFrmMain.IsDisposed Then gFrmMain = New frmMain
      gFrmMain.Show()
      gFrmMain.BringToFront()
    Catch ex As Exception
      ExceptionHandler("ShowDiagnostics", ex, ErrModID)
    End Try
  End Sub


  Public Sub ShowUserMenu() Implements iResResMain.ShowUserMenu
    Try
      If SynchronizationContext.Current Is Nothing Then
        SyncContext.Post(Sub() ShowUserMenu(), Nothing)
        Exit Sub
      End If
      ' VideoHost builds the host form around gVideoCTRL on first use. Initialize must have
      ' created the control before this runs.
      VideoHost.Show()
      VideoHost.BringToFront()
    Catch ex As Exception
      ExceptionHandler("ShowUserMenu", ex, ErrModID)
    End Try
  End Sub
#End Region

  Public Sub SaveScreen(ByRef filename As String, Optional ByRef barnum As String = "") Implements iDriver.SaveScreen
    Try
      ' Send runs the save on the UI thread, whatever thread calls, and returns once the file
      ' is written.
      Dim file As String = filename
      SyncContext.Send(Sub() gVideoCTRL.SaveImage(file), Nothing)
    Catch ex As Exception
      ExceptionHandler("SaveScreen", ex, ErrModID)
    End Try
  End Sub
  Public Sub ScreenSetFocus() Implements iDriver.ScreenSetFocus
    Try
      ' Same pattern as ShowDiagnostics: calls from other threads are queued, so the caller
      ' returns before the window is focused.
      If SynchronizationContext.Current Is Nothing Then
        SyncContext.Post(Sub() ScreenSetFocus(), Nothing)
        Exit Sub
      End If
      VideoHost.Show()
      ' A minimized window is put back to Normal first, so bringing it to the front makes it
      ' visible.
      If VideoHost.WindowState = FormWindowState.Minimized Then VideoHost.WindowState = FormWindowState.Normal
      VideoHost.BringToFront()
    Catch ex As Exception
      ExceptionHandler("Screen", ex, ErrModID)
    End Try
  End Sub
  Public Sub ShowOCR(Optional ByRef VideoChan As Short = 1) Implements iDriver.ShowOCR
  End Sub
  Public Sub ShowUserWindow(ByRef hMirror As Short, ByRef vMirror As Short, Optional ByRef Channel0Based As Short = 1) Implements iDriver.ShowUserWindow
  End Sub

  Public Function EdgeDetect2(ByRef hornotVert As Boolean, ByRef roi() As Integer, Optional ByRef posScan As Boolean = True, Optional ByRef threshPercent As Single = 50, Optional ByRef score As Single = 0) As Integer Implements iDriver.EdgeDetect2
    Return 0
  End Function

  '' Place all needed one-time initialization here. Not much to do.
  Private ReadOnly Property VideoHost As Form
    Get
      ' Builds the host window from the saved size and position in gVSettings, and rebuilds it
      ' after it has been disposed. If construction throws, the handler logs it and the field's
      ' current value (possibly Nothing or a half-set form) is still returned.
      Try
        If gfrmVideoHost Is Nothing OrElse gfrmVideoHost.IsDisposed Then
          gfrmVideoHost = New Form
          gfrmVideoHost.Size = New Size(gVSettings.WindowWidth, gVSettings.WindowHeight)
          gfrmVideoHost.Location = New Point(gVSettings.WindowHPos, gVSettings.WindowVPos)
          gfrmVideoHost.Icon = Global.VDB10NET.My.Resources.Resources.videoIcon
          gfrmVideoHost.Text = "VDBasler10NET " + AssyBit + " Display"
          ' gVideoCTRL fills the form, and the form's activation, closing, move and resize events
          ' all go to the control. SizeChanged is routed to the same ParentForm_Move handler as
          ' Move.
          gfrmVideoHost.Controls.Add(gVideoCTRL)
          gVideoCTRL.Dock = DockStyle.Fill
          AddHandler gfrmVideoHost.Activated, AddressOf gVideoCTRL.ParentFormActivate
          AddHandler gfrmVideoHost.FormClosing, AddressOf gVideoCTRL.ParentFormClosing
          AddHandler gfrmVideoHost.Move, AddressOf gVideoCTRL.ParentForm_Move
          AddHandler gfrmVideoHost.SizeChanged, AddressOf gVideoCTRL.ParentForm_Move
        End If
      Catch ex As Exception
        ExceptionHandler("InitVideoForm", ex, ErrModID)
      End Try
      Return gfrmVideoHost
    End Get
  End Property
  ''' <summary>
  ''' AppPtr is not used; the work is done by Initialize.
  ''' </summary>
  Public Sub Initialize3(InstanceName As String, ByRef AppPtr As Object) Implements iDriver.Initialize3
    Try
      Initialize(InstanceName)
    Catch ex As Exception
      ExceptionHandler("Initialize3", ex, ErrModID)
    End Try
  End Sub
  Public Sub Initialize(InstanceName As String) Implements iDriver.Initialize
    'all I do is create the CTRL
    Try
      ' Initialize is posted when called from another thread, so it finishes after the caller has
      ' returned. gCallback.InitDone at the end is what signals completion.
      If SynchronizationContext.Current Is Nothing Then
        SyncContext.Post(Sub() Initialize(InstanceName), Nothing)
        Exit Sub
      End If
      GetAppDataPath()
      Dim lastUserFeeback As String = "Starting Pylon App"
      Me.UpdateUserFeedback(lastUserFeeback, 0)

      ' Settings are reset to defaults before the control exists. The saved ones are restored and
      ' applied only after the control and its host form are built.
      gVSettings.ResetVideoSettings()

      gVideoCTRL = New ctrlVideo
      ' Showing and then hiding the host creates its window handles up front. The window stays
      ' hidden until ShowUserMenu or ScreenSetFocus shows it.
      VideoHost.Show()
      VideoHost.Hide()

      lastUserFeeback = "Applying Previous Settings"
      Me.UpdateUserFeedback(lastUserFeeback)
      gVSettings.RestoreVideoSettings()
      gVideoCTRL.ApplySettingsToFormVideo(True)
      If gCallback IsNot Nothing Then gCallback.InitDone()
    Catch ex As Exception
      ExceptionHandler("Initialize", ex, ErrModID)
    End Try
  End Sub

  ''' <summary>
  ''' Always returns 0.
  ''' </summary>
  Private Function DetectLicenses() As Long
    Dim gWorkingLicensedCount As Long = 0

    Return gWorkingLicensedCount
  End Function


  ''' <summary>
  ''' Sets Message and Progress on each notifier by late binding, then reports to gCallback. An
  ''' exception from any notifier skips the remaining notifiers and the callback.
  ''' </summary>
  Public Sub UpdateUserFeedback(ByRef lastUserFeeback As String, Optional prg As Single = 0) Implements iResource.UpdateUserFeedback
    Try
      For Each Notifier In Notifiers
        Notifier.Message = lastUserFeeback
        Notifier.Progress = prg
      Next
      If gCallback IsNot Nothing Then gCallback.UpdateStatus(lastUserFeeback, prg)
    Catch ex As Exception
      ExceptionHandler("UpdateUserFeedback", ex, ErrModID)
    End Try
  End Sub


#Region "InspectCom interface"
  Public Sub PrepareForOCR(hMirror As Short, vMirror As Short, Optional OCRChannel0Based As Short = 1) Implements iInspectCom.PrepareForOCR
  End Sub

  ''' <summary>
  ''' Returns 1 when the channel is mirrored on the requested axis (Y if YnotX, otherwise X), else
  ''' 0. ch is used directly as an index, so an out-of-range channel ends in the handler and 0.
  ''' </summary>
  Public Function GrabDirection(ch As Byte, YnotX As Boolean) As Byte Implements iInspectCom.GrabDirection
    Try
      If YnotX Then
        Return IIf(gVSettings.VChanSettings(ch).MirrorY, 1, 0)
      Else
        Return IIf(gVSettings.VChanSettings(ch).MirrorX, 1, 0)
      End If
    Catch ex As Exception
      ExceptionHandler("GrabDirection", ex, ErrModID)
      Return 0
    End Try

  End Function

  Public Sub PrepareForModel(ByRef ModelChannel As Short) Implements iInspectCom.PrepareForModel
  End Sub

  Public Sub RestoreOriginalView() Implements iInspectCom.RestoreOriginalView
    Try
      ' During a fast OCR the current view is left as it is. Otherwise the stored settings are
      ' applied to the display again.
      If gVSettings.FastOCR Then Exit Sub 'Do nothing if we are performing a fast OCR
      gVideoCTRL.ApplySettingsToFormVideo(True)
    Catch ex As Exception
      ExceptionHandler("RestoreOriginalView", ex, ErrModID)
    End Try
  End Sub

  Public Sub ReadString(ByRef ResultString As String, ByRef score As Double) Implements iInspectCom.ReadString
  End Sub

  Public Sub ReadStrings(ByRef ResultString As String, ByRef score As Double, ByRef NumOfStrings As String) Implements iInspectCom.ReadStrings

  End Sub

  Public Function ReadModel() As Boolean Implements iInspectCom.ReadModel
    Return False
  End Function

  Public Sub GetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer) Implements iInspectCom.GetOCRRegion
  End Sub

  Public Function MaxOCRStringSize() As Short Implements iInspectCom.MaxOCRStringSize
    Return 0
  End Function
  Public Function SetConstraint(Index As Short, value As String) As Short Implements iInspectCom.SetConstraint

    Try

    Catch ex As Exception
      ExceptionHandler("SetContraint", ex, ErrModID)
      Return -1

    End Try
  End Function

  Public Sub SetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer) Implements iInspectCom.SetOCRRegion
  End Sub

  Public Sub LoadFont(FontFileName As String) Implements iInspectCom.LoadFont
  End Sub

  Public Sub UpdateConstraints(ByRef ConMatrix As Object) Implements iInspectCom.UpdateConstraints
  End Sub
  Public Function OCRStringSize() As Short Implements iInspectCom.OCRStringSize
    Return 0
  End Function

  Public Sub SetOCRStringSize(data As Short) Implements iInspectCom.SetOCRStringSize

  End Sub

  ''' <summary>
  ''' If LastOCRScore is empty, ScoreAr is left untouched. Otherwise ScoreAr ends up referring to
  ''' the LastOCRScore array itself, not a copy, so a caller's changes show up in LastOCRScore.
  ''' </summary>
  Public Sub GetPerCharScore(ByRef ScoreAr() As Double) Implements iInspectCom.GetPerCharScore
    Try
      If LastOCRScore.Length = 0 Then Exit Sub
      ReDim ScoreAr(LastOCRScore.Length - 1)
      ScoreAr = LastOCRScore
    Catch ex As Exception
      ExceptionHandler("GetPerCharScore", ex, ErrModID)
    End Try
  End Sub
  Public Function SortedCharList() As String Implements iInspectCom.SortedCharList
    Return 0
  End Function

  Public Function EdgeDetect(ByRef score As Double) As Integer Implements iInspectCom.EdgeDetect
    Return 0
  End Function
  Public Sub PrepareForED(ByRef EdgeChannel As Short, Optional ByRef hMirror As Short = 1) Implements iInspectCom.PrepareForED

  End Sub

  Public Sub InitializeED(ByRef MarkerFile As String) Implements iInspectCom.InitializeED

  End Sub
  Public Function OCRFirstCharXPos() As Single Implements iInspectCom.OCRFirstCharXPos
    ' Returns the x position stored by the last OCR run, without running a new one.
    Return LastOCRXPosition
  End Function


  Public Function FindShift(ByRef ModelNum As Short, ByRef CrudeXPxl As Double, ByRef CrudeYPxl As Double, Optional ByRef SearchVector As Short = -1) As Boolean Implements iInspectCom.FindShift
    Return False
  End Function

  Public Function FindBlobs(MaxDistance As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean Implements iInspectCom.FindBlobs
    Return False
  End Function
  Public Function FindBlobs2(ByRef method As Short, signedMaxOffset As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean Implements iInspectCom.FindBlobs2
    Return False
  End Function
  Public Sub FindShiftSearchRegion(ByRef X1 As Short, ByRef Y1 As Short, ByRef X2 As Short, ByRef Y2 As Short, Optional ByRef TargetX As Single = 0, Optional ByRef TargetY As Single = 0, Optional ByRef MaxShift As Single = 0) Implements iInspectCom.FindShiftSearchRegion
  End Sub

  ''' <summary>
  ''' Converts image coordinates to display coordinates with the control's zoom factors, e.g. HorPos
  ''' 100 at DispXZoom 0.5 draws at 50.
  ''' </summary>
  Public Sub ShowTarget(HorPos As Short, vertPos As Short) Implements iInspectCom.ShowTarget
    Try
      gVideoCTRL.ShowCrossAtPos(gVideoCTRL.DispXZoom * HorPos, gVideoCTRL.DispYZoom * vertPos, True, 0)
    Catch ex As Exception
      ExceptionHandler("ShowTarget", ex, ErrModID)
    End Try
  End Sub
  Public Function LastOPAScore() As Double Implements iInspectCom.LastOPAScore
    ' Returns the stored SavedPMScore; nothing is measured here.
    Return SavedPMScore
  End Function
  Public Sub LoadModel(data As String) Implements iInspectCom.LoadModel

  End Sub

  Public Function TotalModels() As Short Implements iInspectCom.TotalModels

  End Function

  Public Sub CopyImage(ImageID As Short, Optional ModelID As Short = 1) Implements iInspectCom.CopyImage
  End Sub

  Public Function FindFocus(ByRef Amplitude As Short) As Integer Implements iInspectCom.FindFocus
  End Function

  ' Shutdown the devices
  Public Sub Terminate() Implements iResource.Terminate
    ' Queued to the UI thread when called from elsewhere. AllowClose is set before the host form
    ' closes, because the host's FormClosing goes to gVideoCTRL. Settings are saved while the
    ' control still exists. Once gVideoCTRL is Nothing, members that use it fail into
    ' ExceptionHandler until Initialize runs again.
    Try
      If SynchronizationContext.Current Is Nothing Then
        SyncContext.Post(Sub() Terminate(), Nothing)
        Exit Sub
      End If
      Notifiers.Clear()
      ptrTester = Nothing
      gVideoCTRL.AllowClose = True
      gVSettings.SaveVideoSettings()
      If gFrmMain IsNot Nothing AndAlso Not gFrmMain.IsDisposed Then gFrmMain.Close()
      If gfrmVideoHost IsNot Nothing AndAlso Not gfrmVideoHost.IsDisposed Then gfrmVideoHost.Close()
      gVideoCTRL = Nothing
    Catch ex As Exception
      ExceptionHandler("Terminate", ex, ErrModID)
    End Try
  End Sub

  Public Function ID() As String Implements iResource.ID
    ' Fixed identifier that the host uses for this driver.
    Return "VDB10NET.Driver"
  End Function
  Public Function Recover(ByRef usrDescr As String) As Short Implements iResource.Recover
  End Function
  Public Sub NotifyOptionsUpdated() Implements iResource.NotifyOptionsUpdated
  End Sub
  Public Sub StartStop(ByRef doStart As Boolean) Implements iResource.StartStop
  End Sub
  ''' <summary>
  ''' Contains compares by Equals, so registering the same object twice leaves one entry and it is
  ''' notified only once.
  ''' </summary>
  Public Sub AddNotifier(ByRef objnot As Object) Implements iResource.AddNotifier
    Try
      If (Notifiers.Contains(objnot)) Then Exit Sub
      Notifiers.Add(objnot)
    Catch ex As Exception
      ExceptionHandler("AddNotifier", ex, ErrModID)
    End Try
  End Sub
  Public Function CheckHealth(ByRef usrDescr As String, PartLoadedState As Byte) As Short Implements iResource.CheckHealth
  End Function
  Public Sub ConnectHead(ByRef doConnect As Byte) Implements iResource.ConnectHead
  End Sub
  Public Sub CurrentHeadInitiate(ByRef hdnum As Short) Implements iResource.CurrentHeadInitiate
  End Sub
  Public Sub CurrentHeadTerminate(hdNum As Short) Implements iResource.CurrentHeadTerminate
  End Sub
  Public Sub DetectAllNew(ByRef Devs1Based() As String) Implements iResource.DetectAllNew
    Try

    Catch ex As Exception
      ExceptionHandler("DetectAllNew", ex, ErrModID)
    End Try
  End Sub
  Public ReadOnly Property EventInterests As Integer Implements iResource.EventInterests
    Get
      Return 0
    End Get
  End Property
  Public Sub GetChannels(ByRef Channels() As Short) Implements iResource.GetChannels
  End Sub
  Public Function GetNewProperties2(ByRef propDetails(,) As String) As Object Implements iResource.GetNewProperties2
    Return Nothing
  End Function
  Public WriteOnly Property NetHostCallBack() As Object Implements iResource.NetHostCallBack

    Set(value As Object)

    End Set
  End Property
  ''' <summary>
  ''' Removing an object that was never added does nothing.
  ''' </summary>
  Public Sub RemoveNotifier(ByRef objnot As Object) Implements iResource.RemoveNotifier
    Try
      If (Notifiers.Contains(objnot)) Then Notifiers.Remove(objnot)
    Catch ex As Exception
      ExceptionHandler("RemoveNotifier", ex, ErrModID)
    End Try
  End Sub
  Public Sub SetChannels(ByRef Channels() As Short) Implements iResource.SetChannels
  End Sub
  Public Sub SetupOpenClose(DoOpen As Boolean) Implements iResource.SetupOpenClose
  End Sub

  ''' <summary>
  ''' Always reports False; Status turns this into 0.
  ''' </summary>
  Public Function GetStatus() As Boolean Implements iResource.GetStatus
    Dim Result As Boolean = False   ' template: assume not ok
    Return Result
  End Function

#End Region


  '' I should never use my UserControl
  Public ReadOnly Property UserControl() As String Implements iResource.UserControl
    Get
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' Same value as the OCRFontFile property.
  ''' </summary>
  Public Function GetOCRFontFile() As String Implements iDriver.GetOCRFontFile
    Return gVSettings.LastOCRFont
  End Function

  Public Function GetScreen() As Boolean Implements iDriver.GetScreen
    ' Goes through the Screen getter, so it reads gVideoCTRL on the calling thread.
    Return Screen()
  End Function

  Public Function GetTopMost() As Boolean Implements iDriver.GetTopMost
    ' The Short from AlwaysOnTop converts to True for any nonzero value, including -1.
    Return AlwaysOnTop
  End Function

  Public Sub SetOCRFont(FontFileName As String) Implements iDriver.SetOCRFont

  End Sub

  Public Sub SetScreen(doShow As Boolean) Implements iDriver.SetScreen
    Screen = doShow
  End Sub

  Public Sub SetTopMost(doShow As Boolean) Implements iDriver.SetTopMost
    ' True becomes -1 as a Short, which the AlwaysOnTop setter turns back into True for TopMost.
    AlwaysOnTop = doShow
  End Sub

  ''' <summary>
  ''' ShowCenter in gVSettings is updated before AnnotateDisplay is called, so that call sees the
  ''' new value.
  ''' </summary>
  Public Sub ShowCrossHair(doShow As Boolean) Implements iResResMain.ShowCrossHair
    Try
      If doShow Then
        gVSettings.ShowCenter = True
      Else
        gVSettings.ShowCenter = False
      End If
      gVideoCTRL.AnnotateDisplay()
    Catch ex As Exception
      ExceptionHandler("ShowCrossHair", ex, ErrModID)
    End Try
  End Sub

  Public Sub SetCallback() Implements iDriver.SetCallback
    Try
      Dim mb = gCallback
    Catch ex As Exception
      ExceptionHandler("SetCallBack", ex, ErrModID)
    End Try
  End Sub

  ''' <summary>
  ''' Call this on the thread that should own the UI. Constructing frmDummy stores that thread's
  ''' SynchronizationContext.Current in SyncContext, and creating a WinForms form installs a
  ''' WindowsFormsSynchronizationContext there if none exists. Every later Send and Post in Driver
  ''' relies on this context; the form is shown and closed at once.
  ''' </summary>
  Public Sub SetThreadContext() Implements iDriver.SetThreadContext
    Try
      Dim app As New frmDummy
      app.Show()
      app.Close()
    Catch ex As Exception
      ExceptionHandler("SetThreadContext", ex, ErrModID)
    End Try
  End Sub

  Public Sub LEDNamesChanged(nm As String()) Implements iDriver.LEDNamesChanged
    Try
      ' Names are copied by index. If nm is longer than LedNames, the entries before the overflow
      ' are kept and the rest end in the handler.
      For r As Integer = 0 To UBound(nm)
        gVSettings.LedNames(r) = nm(r)
      Next
    Catch ex As Exception
      ExceptionHandler("LEDNamesChanged", ex, ErrModID)
    End Try
  End Sub

  Public Sub LEDPowerChanged(pwr As Single()) Implements iDriver.LEDPowerChanged
    Try
      ' pwr(r) sets the power of every channel whose LEDNum is r + 2, e.g. pwr(0) goes to LEDNum 2
      ' and pwr(1) to LEDNum 3. Channels with LEDNum 0 or 1 are never changed here.
      For Each VChan As clsVideoSettings.VChanSetting In gVSettings.VChanSettings
        For r As Integer = 0 To UBound(pwr)
          If VChan.LEDNum = 2 + r Then VChan.LEDPower = pwr(r)
        Next
      Next
    Catch ex As Exception
      ExceptionHandler("LEDPowerChanged", ex, ErrModID)
    End Try
  End Sub

  Public ReadOnly Property Status As Short Implements iDriver.Status
    Get
      ' CShort(False) gives 0 and True would give -1.
      Return CShort(GetStatus())
    End Get
  End Property
End Class

''' <summary>
''' A WCF service behavior that also acts as the error handler. When the host applies it, it puts
''' one new errorhandler on every channel dispatcher.
''' </summary>
Public Class errorhandler
  Implements IErrorHandler, IServiceBehavior
  Public Sub AddBindingParameters(serviceDescription As ServiceDescription, serviceHostBase As ServiceHostBase, endpoints As Collections.ObjectModel.Collection(Of ServiceEndpoint), bindingParameters As Channels.BindingParameterCollection) Implements IServiceBehavior.AddBindingParameters
  End Sub
  Public Sub ApplyDispatchBehavior(serviceDescription As ServiceDescription, serviceHostBase As ServiceHostBase) Implements IServiceBehavior.ApplyDispatchBehavior
    Dim h As IErrorHandler = New errorhandler
    For Each Disp In serviceHostBase.ChannelDispatchers
      ' ChannelDispatchers holds base-type entries, so only those that are actually
      ' ChannelDispatcher get the handler.
      Dim ChanDisp = TryCast(Disp, ChannelDispatcher)
      If ChanDisp IsNot Nothing Then ChanDisp.ErrorHandlers.Add(h)
    Next
  End Sub
  Public Function HandleError(ByVal [error] As Exception) As Boolean Implements IErrorHandler.HandleError
    ' Returning True tells WCF the error is handled, so the session and instance context are not
    ' aborted.
    Return True 'exception result can be returned to the service consumer
  End Function
  Public Sub Validate(ByVal serviceDescription As ServiceDescription, ByVal serviceHostBase As ServiceHostBase) Implements IServiceBehavior.Validate
  End Sub
  Public Sub ProvideFault(ByVal [error] As Exception, ByVal version As System.ServiceModel.Channels.MessageVersion, ByRef fault As Channels.Message) Implements IErrorHandler.ProvideFault
    'specify *FaultException message to return
    Dim faultException As New FaultException("Server error encountered.", New FaultCode("Server"), OperationContext.Current.IncomingMessageHeaders.Action)
    Dim messageFault = faultException.CreateMessageFault()
    'if we use all the detailing, set IncludeExceptionDetailInFaults to "true" in the config file
    fault = System.ServiceModel.Channels.Message.CreateMessage(version, messageFault, faultException.Action) 're-assign the error and fault message
  End Sub
End Class
''' <summary>
''' Lets the errorhandler behavior be added through WCF configuration. CreateBehavior builds a new
''' instance and BehaviorType names its type.
''' </summary>
Public Class ErrorHandlerElement
  Inherits System.ServiceModel.Configuration.BehaviorExtensionElement
  Protected Overrides Function CreateBehavior() As Object
    Return New errorhandler
  End Function
  Public Overrides ReadOnly Property BehaviorType() As Type
    Get
      Return GetType(errorhandler)
    End Get
  End Property
End Class
