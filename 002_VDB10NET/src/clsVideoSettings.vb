''' <summary>
''' The display's settings, kept between runs in an XML file in GetAppDataPath's folder.
''' </summary>
Public Class clsVideoSettings
    ''' <summary>
    ''' The settings file, in GetAppDataPath's folder.
    ''' </summary>
    Friend Shared Function SettingsPath() As String
        Return IO.Path.Combine(GetAppDataPath(), "VideoSettings.xml")
    End Function

    ''' <summary>
    ''' One video channel's mirroring and the LED that lights it.
    ''' </summary>
    Public Class VChanSetting
        Public LEDNum As Byte
        Public LEDPower As Single
        Public MirrorX As Boolean
        Public MirrorY As Boolean
    End Class

    Public VChanSettings(7) As VChanSetting
    Public LedNames(7) As String
    Public WindowWidth As Integer, WindowHeight As Integer
    Public WindowHPos As Integer, WindowVPos As Integer
    Public AlwaysOnTop As Short
    Public AlwaysAcquire As Boolean
    Public ShowCenter As Boolean
    Public FastOCR As Boolean
    Public LastOCRFont As String
    Public CrosshairSize As Short, CrossHairSize2 As Short
    Public TargetX As Integer, Targety As Integer

    Public Sub ResetVideoSettings()
        For r As Integer = 0 To UBound(VChanSettings)
            VChanSettings(r) = New VChanSetting
            LedNames(r) = ""
        Next
        WindowWidth = 800
        WindowHeight = 600
        WindowHPos = 0
        WindowVPos = 0
        AlwaysOnTop = 0
        AlwaysAcquire = False
        ShowCenter = False
        FastOCR = False
        LastOCRFont = ""
        CrosshairSize = 50
        CrossHairSize2 = 25
        TargetX = 320
        Targety = 240
    End Sub

    Public Sub SaveVideoSettings()
        Using f As New IO.StreamWriter(SettingsPath())
            Dim xs As New Xml.Serialization.XmlSerializer(GetType(clsVideoSettings))
            xs.Serialize(f, Me)
        End Using
    End Sub

    ''' <summary>
    ''' Reads the saved file back over these settings; without a file they stay as they are.
    ''' </summary>
    Public Sub RestoreVideoSettings()
        Dim path As String = SettingsPath()
        If Not IO.File.Exists(path) Then Exit Sub
        Using f As New IO.StreamReader(path)
            Dim xs As New Xml.Serialization.XmlSerializer(GetType(clsVideoSettings))
            Dim saved As Object = xs.Deserialize(f)
            For Each fld In GetType(clsVideoSettings).GetFields()
                fld.SetValue(Me, fld.GetValue(saved))
            Next
        End Using
    End Sub
End Class
