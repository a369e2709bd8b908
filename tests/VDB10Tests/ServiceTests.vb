''' <summary>
''' Each call of the client's contract, through clsProxy against the service opened as Sub Main
''' opens it, and the in-process members that a COM host uses.
''' </summary>
<Collection("Driver")>
Public Class ServiceTests
    ''' <summary>
    ''' xunit passes the same DriverFixture to every test class in the "Driver" collection, so the
    ''' service, its UI thread and globals such as gVSettings, gVideoCTRL and ptrTester carry over
    ''' from one test to the next; each test sets the values it asserts on.
    ''' </summary>
    Private ReadOnly fx As DriverFixture

    Public Sub New(ByVal fixture As DriverFixture)
        fx = fixture
    End Sub

    <Fact>
    Public Sub ServiceOpenedAsSubMainOpensItAnswersID()
        ' A proxy of its own, not the Session's shared one. ID answers without SetCallback or
        ' Initialize being called first, and the proxy is aborted because it never received
        ' callbacks.
        Dim proxy As clsProxy = fx.Connect(New StatusRecorder)
        Assert.Equal("VDB10NET.Driver", proxy.ID())
        proxy.Abort()
    End Sub

    <Fact>
    Public Sub SettingsSavedByTerminateComeBackAfterResetAndRestore()
        Using s As New Session(fx)
            s.Proxy.SetTopMost(True)
            s.Proxy.LEDNamesChanged({"Ring", "Coax"})
            s.Proxy.Terminate()
            ' The empty OnUI call returns only after everything already posted to the UI thread
            ' has run, so the settings are read after Terminate's work there has finished.
            fx.OnUI(Sub()
                    End Sub)
            ' Reset sets AlwaysOnTop back to 0 in memory, so the nonzero value and "Coax" at index
            ' 1 after Restore can only come from what Terminate saved to the settings file.
            gVSettings.ResetVideoSettings()
            Assert.Equal(0, gVSettings.AlwaysOnTop)
            gVSettings.RestoreVideoSettings()
            Assert.NotEqual(0, gVSettings.AlwaysOnTop)
            Assert.Equal("Coax", gVSettings.LedNames(1))
        End Using
    End Sub

    <Fact>
    Public Sub InitializeReportsItsStepsThenInitDoneWithTheDisplayBuiltAndHidden()
        Using s As New Session(fx)
            ' Session cleared the recorder before Initialize and waited for InitDone, so the queue
            ' holds exactly the two statuses this Initialize sent, in order.
            Assert.Equal({"Starting Pylon App", "Applying Previous Settings"}, s.Recorder.Statuses.ToArray())
            Assert.NotNull(gVideoCTRL.ParentForm)
            Assert.False(s.Proxy.GetScreen())
        End Using
    End Sub

    <Fact>
    Public Sub DisplayShowsComesForwardHidesAndClosingOnlyHidesIt()
        Using s As New Session(fx)
            s.Proxy.ShowUserMenu()
            Assert.True(s.Proxy.GetScreen())
            s.Proxy.SetScreen(False)
            Assert.False(s.Proxy.GetScreen())
            s.Proxy.ScreenSetFocus()
            Assert.True(s.Proxy.GetScreen())
            Dim host As Form = gVideoCTRL.ParentForm
            ' Closing the host form on the UI thread only hides it: the same form is not disposed,
            ' and SetScreen(True) shows it again.
            fx.OnUI(Sub() host.Close())
            Assert.False(s.Proxy.GetScreen())
            Assert.False(host.IsDisposed)
            s.Proxy.SetScreen(True)
            Assert.True(s.Proxy.GetScreen())
        End Using
    End Sub

    <Fact>
    Public Sub TopMostIsKeptAndAppliedToTheShownDisplay()
        Using s As New Session(fx)
            s.Proxy.SetTopMost(True)
            Assert.True(s.Proxy.GetTopMost())
            ' TopMost set while the display is hidden is applied when it is shown; clearing it
            ' afterwards changes the shown form at once.
            s.Proxy.SetScreen(True)
            Assert.True(gVideoCTRL.ParentForm.TopMost)
            s.Proxy.SetTopMost(False)
            Assert.False(s.Proxy.GetTopMost())
            Assert.False(gVideoCTRL.ParentForm.TopMost)
        End Using
    End Sub

    <Fact>
    Public Sub ShowDiagnosticsOpensTheDiagnosticsWindow()
        Using s As New Session(fx)
            s.Proxy.ShowDiagnostics()
            ' OpenForms and Visible are read inside OnUI, on the UI thread; Single fails if there
            ' is no frmMain or more than one.
            fx.OnUI(Sub() Assert.True(Application.OpenForms.OfType(Of frmMain)().Single().Visible))
        End Using
    End Sub

    <Fact>
    Public Sub CrossHairAndTargetSetWhatTheDisplayShows()
        Using s As New Session(fx)
            s.Proxy.ShowCrossHair(True)
            Assert.True(gVSettings.ShowCenter)
            s.Proxy.ShowCrossHair(False)
            Assert.False(gVSettings.ShowCenter)
            s.Proxy.ShowTarget(100, 50)
            Assert.True(gVideoCTRL.chkShowResPos.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub LEDCallsAnswerFromTheChannelSettings()
        Using s As New Session(fx)
            ' Channel 3 is given LED 3 and channel 5 LED 2. After LEDPowerChanged({20, 35}),
            ' channel 3 holds 35 and channel 5 holds 20, while channel 0 stays at 0. Channel 1's
            ' MirrorY makes GrabDirection answer 1 when its second argument is True and 0 when it
            ' is False.
            gVSettings.VChanSettings(3).LEDNum = 3
            gVSettings.VChanSettings(5).LEDNum = 2
            gVSettings.VChanSettings(1).MirrorY = True
            s.Proxy.LEDNamesChanged({"Ring", "Coax"})
            Assert.Equal({"Ring", "Coax"}, gVSettings.LedNames.Take(2))
            s.Proxy.LEDPowerChanged({20, 35})
            Assert.Equal(35.0F, gVSettings.VChanSettings(3).LEDPower)
            Assert.Equal(20.0F, gVSettings.VChanSettings(5).LEDPower)
            Assert.Equal(0.0F, gVSettings.VChanSettings(0).LEDPower)
            Assert.Equal(3, s.Proxy.LEDNumbyVidChan(3))
            Assert.Equal(0, s.Proxy.LEDNumbyVidChan(8))
            Assert.Equal(1, s.Proxy.GrabDirection(1, True))
            Assert.Equal(0, s.Proxy.GrabDirection(1, False))
        End Using
    End Sub

    <Fact>
    Public Sub OCRCallsAnswerFromTheGlobals()
        Using s As New Session(fx)
            gVSettings.LastOCRFont = "digits.fnt"
            ' The globals are set directly and read back through the proxy; GetPerCharScore fills
            ' the ByRef array. LastOCRScore is emptied at the end so that later tests sharing this
            ' process do not see these scores.
            LastOCRScore = {0.5, 0.75}
            SavedPMScore = 0.875
            LastOCRXPosition = 12.5F
            Dim scores As Double() = Nothing
            s.Proxy.GetPerCharScore(scores)
            Assert.Equal({0.5, 0.75}, scores)
            Assert.Equal("digits.fnt", s.Proxy.GetOCRFontFile())
            Assert.Equal(0.875, s.Proxy.LastOPAScore())
            Assert.Equal(12.5F, s.Proxy.OCRFirstCharXPos())
            LastOCRScore = {}
        End Using
    End Sub

    <Fact>
    Public Sub RestoreOriginalViewReappliesTheSettingsUnlessFastOCR()
        Using s As New Session(fx)
            ' With FastOCR set, the form's Left does not become 70. This assumes it was not
            ' already 70. With FastOCR cleared, the same call moves it to WindowHPos.
            gVSettings.WindowHPos = 70
            gVSettings.FastOCR = True
            s.Proxy.RestoreOriginalView()
            Assert.NotEqual(70, gVideoCTRL.ParentForm.Left)
            gVSettings.FastOCR = False
            s.Proxy.RestoreOriginalView()
            Assert.Equal(70, gVideoCTRL.ParentForm.Left)
        End Using
    End Sub

    <Fact>
    Public Sub TerminateSavesAndClosesBothWindowsAndInitializeBuildsThemAgain()
        Using s As New Session(fx)
            s.Proxy.ShowDiagnostics()
            s.Proxy.ShowUserMenu()
            Dim host As Form = Nothing
            ' The host form is read on the UI thread before Terminate, so the test can check
            ' afterwards that it was disposed and that a different form hosts the display after
            ' Initialize.
            fx.OnUI(Sub() host = gVideoCTRL.ParentForm)
            s.Proxy.Terminate()
            fx.OnUI(Sub() Assert.Empty(Application.OpenForms.OfType(Of frmMain)()))
            Assert.True(host.IsDisposed)
            Assert.Null(gVideoCTRL)
            Assert.True(IO.File.Exists(clsVideoSettings.SettingsPath()))
            ' InitDoneSignal still holds the signal from the Session's Initialize; it is reset so
            ' that the wait sees only this second InitDone.
            s.Recorder.InitDoneSignal.Reset()
            s.Proxy.Initialize("again")
            Assert.True(s.Recorder.InitDoneSignal.WaitOne(30000))
            Assert.NotSame(host, gVideoCTRL.ParentForm)
        End Using
    End Sub

    ''' <summary>
    ''' Plays a COM host's notifier: Message and Progress are set late bound.
    ''' </summary>
    Public Class Notifier
        ''' <summary>
        ''' Every value assigned to Message is appended in order; the getter returns the last one,
        ''' and Last throws when nothing has been assigned yet.
        ''' </summary>
        Public Messages As New List(Of String)
        Public Progress As Single
        Public Property Message As String
            Get
                Return Messages.Last()
            End Get
            Set(ByVal value As String)
                Messages.Add(value)
            End Set
        End Property
    End Class

    <Fact>
    Public Sub NotifiersGetEachMessageOnceUntilRemoved()
        Using s As New Session(fx, initialize:=False)
            ' Typed Object so that Messages and Progress are reached late bound. Adding the same
            ' notifier twice must still deliver "Halfway" once. "Gone", sent after removal, must
            ' not arrive, and Progress keeps 0.5.
            Dim n As Object = New Notifier
            fx.InProcess(Sub()
                             fx.Drv.AddNotifier(n)
                             fx.Drv.AddNotifier(n)
                             fx.Drv.UpdateUserFeedback("Halfway", 0.5F)
                             fx.Drv.RemoveNotifier(n)
                             fx.Drv.UpdateUserFeedback("Gone")
                         End Sub)
            Assert.Equal({"Halfway"}, n.Messages)
            Assert.Equal(0.5F, n.Progress)
        End Using
    End Sub

    <Fact>
    Public Sub InProcessMembersActAsTheirCodeSays()
        Using s As New Session(fx, initialize:=False)
            Dim tester As New Object, shown As Boolean, onTop As Short, status As Short
            ' initialize:=False leaves the setup to Initialize3, called as a COM host calls it,
            ' yet InitDone is expected on the recorder that Session registered through
            ' SetCallback.
            fx.InProcess(Sub() fx.Drv.Initialize3("COM host", Nothing))
            Assert.True(s.Recorder.InitDoneSignal.WaitOne(30000))
            ' The results are copied into outer locals because they can be asserted only after the
            ' caller thread has been joined.
            fx.InProcess(Sub()
                             fx.Drv.Screen = True
                             shown = fx.Drv.Screen
                             fx.Drv.AlwaysOnTop = 1
                             onTop = fx.Drv.AlwaysOnTop
                             fx.Drv.CrossHair = 1
                             fx.Drv.TesterPTR = tester
                             status = fx.Drv.Status
                             fx.Drv.ShowControlWindow()
                         End Sub)
            Assert.True(shown)
            Assert.Equal(1, onTop)
            Assert.True(gVideoCTRL.ParentForm.TopMost)
            Assert.True(gVSettings.ShowCenter)
            Assert.Same(tester, ptrTester)
            Assert.Equal(0, status)
            fx.OnUI(Sub() Assert.Single(Application.OpenForms.OfType(Of frmMain)()))
        End Using
    End Sub

    <Fact>
    Public Sub AnErrorPastTheDriversHandlersReachesTheClientAsAServerFault()
        ' On this fresh proxy GetScreen fails inside the service, and the client sees only WCF's
        ' generic fault text, not the service's exception.
        Dim proxy As clsProxy = fx.Connect(New StatusRecorder)
        Dim fault = Assert.Throws(Of FaultException)(Sub() proxy.GetScreen())
        Assert.Equal("Server error encountered.", fault.Message)
        proxy.Abort()
    End Sub

    <Fact>
    Public Sub AnErrorBoxLeavesTheCallersThreadWithoutAContextAsItFoundIt()
        ' answer starts at 1, so the assert of 0 shows that GrabDirection(12, False) returned 0
        ' after its error box was closed. The closer thread polls OpenForms every 100 ms for a
        ' form titled "VDB10NET" and closes it through Invoke on the box's own thread; it keeps
        ' waiting until that box appears. The context is read after the box has closed and must
        ' still be Nothing, as the InProcess thread started without one.
        Dim answer As Byte = 1, context As SynchronizationContext = Nothing
        ' The test plays the operator: it waits for the error box and closes it.
        Dim closer As New Thread(Sub()
                                     Dim box As Form = Nothing
                                     Do Until box IsNot Nothing
                                         Thread.Sleep(100)
                                         box = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Text = "VDB10NET")
                                     Loop
                                     box.Invoke(Sub() box.Close())
                                 End Sub)
        closer.Start()
        fx.InProcess(Sub()
                         answer = fx.Drv.GrabDirection(12, False)
                         context = SynchronizationContext.Current
                     End Sub)
        closer.Join()
        Assert.Equal(0, answer)
        Assert.Null(context)
    End Sub
End Class
