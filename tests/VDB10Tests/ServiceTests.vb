''' <summary>
''' Each call of the client's contract, through clsProxy against the service opened as Sub Main
''' opens it, and the in-process members that a COM host uses.
''' </summary>
<Collection("Driver")>
Public Class ServiceTests
    Private ReadOnly fx As DriverFixture

    Public Sub New(ByVal fixture As DriverFixture)
        fx = fixture
    End Sub

    <Fact>
    Public Sub ServiceOpenedAsSubMainOpensItAnswersID()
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
            fx.OnUI(Sub()
                    End Sub)
            gVSettings.ResetVideoSettings()
            Assert.Equal(0, gVSettings.AlwaysOnTop)
            gVSettings.RestoreVideoSettings()
            Assert.NotEqual(0, gVSettings.AlwaysOnTop)
            Assert.Equal("Coax", gVSettings.LedNames(1))
        End Using
    End Sub

End Class
