' Acts as the client-side duplex proxy for the iDriver service contract: each member forwards its
' arguments unchanged to the channel held by DuplexClientBase and returns whatever the service
' replies. The InstanceContext passed to a constructor carries the local object that implements
' iDriverCallback, and the service uses it to push status and LED notifications back over the same
' session. Apart from Initialize, calls block until the reply arrives. Service faults and
' communication errors are not caught here, so they reach the caller directly.
Imports System.ServiceModel

''' <summary>
''' Repeats the interface's contract name and callback contract on the proxy class.
''' ComVisible(False) keeps this class out of COM type export, while the iDriver interface itself is
''' marked COM-visible.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
<ServiceContract(Namespace:="http://dalraro.com", ConfigurationName:="iDriver", CallbackContract:=GetType(iDriverCallback))> _
Public Class clsProxy
    Inherits DuplexClientBase(Of iDriver)
    Implements iDriver

    ''' <summary>
    ''' With only the callback context, the endpoint is taken from the application configuration
    ''' entry whose contract is iDriver. The wrapped object must implement iDriverCallback for as
    ''' long as the proxy is in use, or callbacks from the service cannot be delivered.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext)
        MyBase.New(callbackInstance)
    End Sub

    ''' <summary>
    ''' Selects a named client endpoint from configuration, so several iDriver endpoints can coexist
    ''' in one config file.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String)
        MyBase.New(callbackInstance, endpointConfigurationName)
    End Sub

    ''' <summary>
    ''' The binding still comes from the named configuration entry, but this address string replaces
    ''' the address configured there.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Binding and address are both supplied in code, so no configuration entry is needed for this
    ''' overload.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(callbackInstance, binding, remoteAddress)
    End Sub

    ''' <summary>
    ''' All forwarding members below go through MyBase.Channel. The channel is opened on the first
    ''' call if Open was not called before. Once a call fails at the communication level, the
    ''' channel is faulted, and every later call throws until a new proxy is created.
    ''' </summary>
    Public Function GetLicenses() As Short Implements iDriver.GetLicenses
        Return MyBase.Channel.GetLicenses()
    End Function

    ''' <summary>
    ''' All five arguments are ByRef, so they travel to the service and the reply's values are
    ''' written back into the caller's variables. This includes roi, which afterwards refers to the
    ''' array deserialized from the reply rather than the array that was passed in.
    ''' </summary>
    Public Function EdgeDetect2(ByRef hornotVert As Boolean, ByRef roi() As Integer, ByRef posScan As Boolean, ByRef threshPercent As Single, ByRef score As Single) As Integer Implements iDriver.EdgeDetect2
        Return MyBase.Channel.EdgeDetect2(hornotVert, roi, posScan, threshPercent, score)
    End Function

    Public Function GrabDirection(ByVal ch As Byte, ByVal YnotX As Boolean) As Byte Implements iDriver.GrabDirection
        Return MyBase.Channel.GrabDirection(ch, YnotX)
    End Function

    Public Function ReadModel() As Boolean Implements iDriver.ReadModel
        Return MyBase.Channel.ReadModel()
    End Function

    Public Function MaxOCRStringSize() As Short Implements iDriver.MaxOCRStringSize
        Return MyBase.Channel.MaxOCRStringSize()
    End Function

    Public Function SetConstraint(ByVal Index As Short, ByVal value As String) As Short Implements iDriver.SetConstraint
        Return MyBase.Channel.SetConstraint(Index, value)
    End Function

    Public Function OCRStringSize() As Short Implements iDriver.OCRStringSize
        Return MyBase.Channel.OCRStringSize()
    End Function

    Public Function SortedCharList() As String Implements iDriver.SortedCharList
        Return MyBase.Channel.SortedCharList()
    End Function

    Public Function EdgeDetect(ByRef score As Double) As Integer Implements iDriver.EdgeDetect
        Return MyBase.Channel.EdgeDetect(score)
    End Function

    ''' <summary>
    ''' usrDescr is sent and then overwritten by the service's reply. PartLoadedState only travels
    ''' to the service.
    ''' </summary>
    Public Function CheckHealth(ByRef usrDescr As String, ByVal PartLoadedState As Byte) As Short Implements iDriver.CheckHealth
        Return MyBase.Channel.CheckHealth(usrDescr, PartLoadedState)
    End Function

    Public Function ID() As String Implements iDriver.ID
        Return MyBase.Channel.ID()
    End Function

    Public Function Recover(ByRef usrDescr As String) As Short Implements iDriver.Recover
        Return MyBase.Channel.Recover(usrDescr)
    End Function

    Public Function FindFocus(ByRef Amplitude As Short) As Integer Implements iDriver.FindFocus
        Return MyBase.Channel.FindFocus(Amplitude)
    End Function

    Public Function TotalModels() As Short Implements iDriver.TotalModels
        Return MyBase.Channel.TotalModels()
    End Function

    Public Function OCRFirstCharXPos() As Single Implements iDriver.OCRFirstCharXPos
        Return MyBase.Channel.OCRFirstCharXPos()
    End Function

    ''' <summary>
    ''' All four arguments round-trip. ModelNum and SearchVector can come back changed just as the
    ''' crude pixel positions can, so callers should not rely on them keeping their input values.
    ''' </summary>
    Public Function FindShift(ByRef ModelNum As Short, ByRef CrudeXPxl As Double, ByRef CrudeYPxl As Double, ByRef SearchVector As Short) As Boolean Implements iDriver.FindShift
        Return MyBase.Channel.FindShift(ModelNum, CrudeXPxl, CrudeYPxl, SearchVector)
    End Function

    ''' <summary>
    ''' MaxDistance goes only to the service, while xPos and YPos are replaced by the values in the
    ''' reply.
    ''' </summary>
    Public Function FindBlobs(ByVal MaxDistance As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean Implements iDriver.FindBlobs
        Return MyBase.Channel.FindBlobs(MaxDistance, xPos, YPos)
    End Function

    Public Function FindBlobs2(ByRef method As Short, ByVal signedMaxOffset As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean Implements iDriver.FindBlobs2
        Return MyBase.Channel.FindBlobs2(method, signedMaxOffset, xPos, YPos)
    End Function

    Public Function LastOPAScore() As Double Implements iDriver.LastOPAScore
        Return MyBase.Channel.LastOPAScore()
    End Function

    ''' <summary>
    ''' The region coordinates are ByRef, so after the call they hold the values returned by the
    ''' service, which may differ from those passed in.
    ''' </summary>
    Public Sub SetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer) Implements iDriver.SetOCRRegion
        MyBase.Channel.SetOCRRegion(X1, Y1, x2, y2)
    End Sub

    ''' <summary>
    ''' The region reaches the caller only through the four ByRef arguments. Their input values are
    ''' still sent to the service before being overwritten by the reply.
    ''' </summary>
    Public Sub GetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer) Implements iDriver.GetOCRRegion
        MyBase.Channel.GetOCRRegion(X1, Y1, X2, Y2)
    End Sub

    Public Sub PrepareForModel(ByRef ModelChannel As Short) Implements iDriver.PrepareForModel
        MyBase.Channel.PrepareForModel(ModelChannel)
    End Sub

    Public Sub RestoreOriginalView() Implements iDriver.RestoreOriginalView
        MyBase.Channel.RestoreOriginalView()
    End Sub

    ''' <summary>
    ''' The string and score are returned through ByRef arguments rather than a return value, so the
    ''' caller's variables are replaced when the reply arrives.
    ''' </summary>
    Public Sub ReadString(ByRef ResultString As String, ByRef score As Double) Implements iDriver.ReadString
        MyBase.Channel.ReadString(ResultString, score)
    End Sub

    Public Sub ReadStrings(ByRef ResultString As String, ByRef score As Double, ByRef NumOfStrings As String) Implements iDriver.ReadStrings
        MyBase.Channel.ReadStrings(ResultString, score, NumOfStrings)
    End Sub

    Public Sub ShowAlign() Implements iDriver.ShowAlign
        MyBase.Channel.ShowAlign()
    End Sub

    Public Sub ShowDiagnostics() Implements iDriver.ShowDiagnostics
        MyBase.Channel.ShowDiagnostics()
    End Sub

    Public Sub ShowUserMenu() Implements iDriver.ShowUserMenu
        MyBase.Channel.ShowUserMenu()
    End Sub

    Public Sub SaveScreen(ByRef filename As String, ByRef barnum As String) Implements iDriver.SaveScreen
        MyBase.Channel.SaveScreen(filename, barnum)
    End Sub

    Public Sub ScreenSetFocus() Implements iDriver.ScreenSetFocus
        MyBase.Channel.ScreenSetFocus()
    End Sub

    Public Sub ShowOCR(ByRef VideoChan As Short) Implements iDriver.ShowOCR
        MyBase.Channel.ShowOCR(VideoChan)
    End Sub

    Public Sub ShowUserWindow(ByRef hMirror As Short, ByRef vMirror As Short, ByRef Channel0Based As Short) Implements iDriver.ShowUserWindow
        MyBase.Channel.ShowUserWindow(hMirror, vMirror, Channel0Based)
    End Sub

    ''' <summary>
    ''' Initialize is declared one-way, so this call returns as soon as the message is sent. No
    ''' result or fault comes back through it, and any outcome can reach the client only through the
    ''' callback contract.
    ''' </summary>
    Public Sub Initialize(ByVal InstanceName As String) Implements iDriver.Initialize
        MyBase.Channel.Initialize(InstanceName)
    End Sub

    Public Sub PrepareForOCR(ByVal hMirror As Short, ByVal vMirror As Short, ByVal OCRChannel0Based As Short) Implements iDriver.PrepareForOCR
        MyBase.Channel.PrepareForOCR(hMirror, vMirror, OCRChannel0Based)
    End Sub

    Public Sub SetOCRStringSize(ByVal data As Short) Implements iDriver.SetOCRStringSize
        MyBase.Channel.SetOCRStringSize(data)
    End Sub

    ''' <summary>
    ''' The caller's ScoreAr variable is replaced by the array deserialized from the reply. Its
    ''' length is whatever the service sends, not the length passed in.
    ''' </summary>
    Public Sub GetPerCharScore(ByRef ScoreAr() As Double) Implements iDriver.GetPerCharScore
        MyBase.Channel.GetPerCharScore(ScoreAr)
    End Sub

    Public Sub PrepareForED(ByRef EdgeChannel As Short, ByRef hMirror As Short) Implements iDriver.PrepareForED
        MyBase.Channel.PrepareForED(EdgeChannel, hMirror)
    End Sub

    Public Sub InitializeED(ByRef MarkerFile As String) Implements iDriver.InitializeED
        MyBase.Channel.InitializeED(MarkerFile)
    End Sub

    Public Sub FindShiftSearchRegion(ByRef X1 As Short, ByRef Y1 As Short, ByRef X2 As Short, ByRef Y2 As Short, ByRef TargetX As Single, ByRef TargetY As Single, ByRef MaxShift As Single) Implements iDriver.FindShiftSearchRegion
        MyBase.Channel.FindShiftSearchRegion(X1, Y1, X2, Y2, TargetX, TargetY, MaxShift)
    End Sub

    Public Sub ShowTarget(ByVal HorPos As Short, ByVal vertPos As Short) Implements iDriver.ShowTarget
        MyBase.Channel.ShowTarget(HorPos, vertPos)
    End Sub

    Public Sub LoadModel(ByVal data As String) Implements iDriver.LoadModel
        MyBase.Channel.LoadModel(data)
    End Sub

    Public Sub CopyImage(ByVal ImageID As Short, ByVal ModelID As Short) Implements iDriver.CopyImage
        MyBase.Channel.CopyImage(ImageID, ModelID)
    End Sub

    Public Sub Terminate() Implements iDriver.Terminate
        MyBase.Channel.Terminate()
    End Sub

    ''' <summary>
    ''' As with GetPerCharScore, Devs1Based is replaced by the array the service returns.
    ''' </summary>
    Public Sub DetectAllNew(ByRef Devs1Based() As String) Implements iDriver.DetectAllNew
        MyBase.Channel.DetectAllNew(Devs1Based)
    End Sub

    Public Sub SetupOpenClose(ByVal DoOpen As Boolean) Implements iDriver.SetupOpenClose
        MyBase.Channel.SetupOpenClose(DoOpen)
    End Sub

    Public Function GetOCRFontFile() As String Implements iDriver.GetOCRFontFile
        Return MyBase.Channel.GetOCRFontFile()
    End Function

    Public Sub SetOCRFont(ByVal FontFileName As String) Implements iDriver.SetOCRFont
        MyBase.Channel.SetOCRFont(FontFileName)
    End Sub

    Public Sub ShowCrossHair(ByVal doShow As Boolean) Implements iDriver.ShowCrossHair
        MyBase.Channel.ShowCrossHair(doShow)
    End Sub

    Public Sub SetScreen(ByVal doShow As Boolean) Implements iDriver.SetScreen
        MyBase.Channel.SetScreen(doShow)
    End Sub

    Public Function GetScreen() As Boolean Implements iDriver.GetScreen
        Return MyBase.Channel.GetScreen()
    End Function

    Public Sub SetTopMost(ByVal doShow As Boolean) Implements iDriver.SetTopMost
        MyBase.Channel.SetTopMost(doShow)
    End Sub

    Public Function GetTopMost() As Boolean Implements iDriver.GetTopMost
        Return MyBase.Channel.GetTopMost()
    End Function

    Public Function GetStatus() As Boolean Implements iDriver.GetStatus
        Return MyBase.Channel.GetStatus()
    End Function

    Public Function LEDNumbyVidChan(ByVal vidchannum As Byte) As Byte Implements iDriver.LEDNumbyVidChan
        Return MyBase.Channel.LEDNumbyVidChan(vidchannum)
    End Function

    Public Sub SetCallback() Implements iDriver.SetCallback
        MyBase.Channel.SetCallback()
    End Sub

    ''' <summary>
    ''' Arrays passed ByVal only go to the service, and nothing is written back. The call still
    ''' waits for the service's reply before returning.
    ''' </summary>
    Public Sub LEDNamesChanged(ByVal nm() As String) Implements iDriver.LEDNamesChanged
        MyBase.Channel.LEDNamesChanged(nm)
    End Sub

    Public Sub LEDPowerChanged(ByVal pwr() As Single) Implements iDriver.LEDPowerChanged
        MyBase.Channel.LEDPowerChanged(pwr)
    End Sub

End Class
