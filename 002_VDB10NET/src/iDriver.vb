''' <summary>
''' The service side of the client's contract. Each base contract carries Name "iDriver", so its
''' operations take the actions http://dalraro.com/iDriver/&lt;operation&gt; that the client sends.
''' Members without OperationContract are for in-process (COM) callers only.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
<ServiceContract(Namespace:="http://dalraro.com", CallbackContract:=GetType(iDriverCallback))> _
Public Interface iDriver
    Inherits iResource, iResResMain, iInspectCom

    ''' <summary>
    ''' Properties cannot carry OperationContract, so none of these reach a remote client; such
    ''' clients reach display state only through the Set and Get operations.
    ''' </summary>
    Property Screen As Boolean
    Property AlwaysOnTop As Short
    ReadOnly Property OCRFontFile As String
    WriteOnly Property CrossHair As Short
    WriteOnly Property TesterPTR As Object
    ReadOnly Property Status As Short
    Sub Initialize3(ByVal InstanceName As String, ByRef AppPtr As Object)
    ''' <summary>
    ''' Main calls this on its own thread before it opens the ServiceHost and enters
    ''' Application.Run, so whatever it sets up is in place before the first client call arrives.
    ''' </summary>
    Sub SetThreadContext()

    ''' <summary>
    ''' ByRef parameters travel both ways over the service: the caller sends roi, posScan,
    ''' threshPercent and score, and gets back whatever values the service leaves in them, along
    ''' with the Integer result.
    ''' </summary>
    <OperationContract()> Function EdgeDetect2(ByRef hornotVert As Boolean, ByRef roi() As Integer, Optional ByRef posScan As Boolean = True, Optional ByRef threshPercent As Single = 50, Optional ByRef score As Single = 0) As Integer
    <OperationContract()> Sub SaveScreen(ByRef filename As String, Optional ByRef barnum As String = "")
    <OperationContract()> Sub ScreenSetFocus()
    <OperationContract()> Sub ShowOCR(Optional ByRef VideoChan As Short = 1)
    <OperationContract()> Sub ShowUserWindow(ByRef hMirror As Short, ByRef vMirror As Short, Optional ByRef Channel0Based As Short = 1)
    ''' <summary>
    ''' This call is one-way, so the client's call returns without waiting for initialization and
    ''' without learning of a failure. The example client therefore blocks until the InitDone
    ''' callback arrives before it calls ShowUserMenu.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> Sub Initialize(ByVal InstanceName As String)
    <OperationContract()> Function GetOCRFontFile() As String
    <OperationContract()> Sub SetOCRFont(ByVal FontFileName As String)
    <OperationContract()> Sub SetScreen(ByVal doShow As Boolean)
    <OperationContract()> Function GetScreen() As Boolean
    <OperationContract()> Sub SetTopMost(ByVal doShow As Boolean)
    <OperationContract()> Function GetTopMost() As Boolean
    <OperationContract()> Function LEDNumbyVidChan(ByVal vidchannum As Byte) As Byte
    ''' <summary>
    ''' The LED test calls this through the proxy after clearing the kept callback, and the LED
    ''' controls are enabled again afterwards, because the call runs inside that client's
    ''' OperationContext.
    ''' </summary>
    <OperationContract()> Sub SetCallback()
    <OperationContract()> Sub LEDNamesChanged(ByVal nm() As String)
    <OperationContract()> Sub LEDPowerChanged(ByVal pwr() As Single)
End Interface

''' <summary>
''' Because iDriver inherits this contract and the other two base contracts, the host exposes all
''' their operations as one contract, so an operation name must not repeat across them.
''' </summary>
<ServiceContract(Namespace:="http://dalraro.com", Name:="iDriver")> _
Public Interface iResource
    <OperationContract()> Function GetLicenses() As Short
    <OperationContract()> Function CheckHealth(ByRef usrDescr As String, ByVal PartLoadedState As Byte) As Short
    <OperationContract()> Function ID() As String
    <OperationContract()> Function Recover(ByRef usrDescr As String) As Short
    ''' <summary>
    ''' The display tests check that this stops the camera stream and switches the light off. After
    ''' it, the example client aborts its channel rather than closing it.
    ''' </summary>
    <OperationContract()> Sub Terminate()
    ''' <summary>
    ''' Devs1Based comes back to the caller filled in, through ByRef.
    ''' </summary>
    <OperationContract()> Sub DetectAllNew(ByRef Devs1Based() As String)
    <OperationContract()> Sub SetupOpenClose(ByVal DoOpen As Boolean)
    <OperationContract()> Function GetStatus() As Boolean

    Sub UpdateUserFeedback(ByRef lastUserFeeback As String, Optional ByVal prg As Single = 0)
    Sub NotifyOptionsUpdated()
    Sub StartStop(ByRef doStart As Boolean)
    Sub AddNotifier(ByRef objnot As Object)
    Sub RemoveNotifier(ByRef objnot As Object)
    Sub ConnectHead(ByRef doConnect As Byte)
    Sub CurrentHeadInitiate(ByRef hdnum As Short)
    Sub CurrentHeadTerminate(ByVal hdNum As Short)
    ReadOnly Property EventInterests As Integer
    Sub GetChannels(ByRef Channels() As Short)
    Sub SetChannels(ByRef Channels() As Short)
    Function GetNewProperties2(ByRef propDetails(,) As String) As Object
    WriteOnly Property NetHostCallBack As Object
    ReadOnly Property UserControl As String
End Interface

<ServiceContract(Namespace:="http://dalraro.com", Name:="iDriver")> _
Public Interface iResResMain
    <OperationContract()> Sub ShowAlign()
    <OperationContract()> Sub ShowDiagnostics()
    ''' <summary>
    ''' The example client calls this only after InitDone, so the display opens on a driver that has
    ''' finished initializing.
    ''' </summary>
    <OperationContract()> Sub ShowUserMenu()
    ''' <summary>
    ''' Passing True draws red lines through the centre of the picture, and passing False removes
    ''' them.
    ''' </summary>
    <OperationContract()> Sub ShowCrossHair(ByVal doShow As Boolean)

    Sub ShowControlWindow()
End Interface

<ServiceContract(Namespace:="http://dalraro.com", Name:="iDriver")> _
Public Interface iInspectCom
    <OperationContract()> Function GrabDirection(ByVal ch As Byte, ByVal YnotX As Boolean) As Byte
    <OperationContract()> Function ReadModel() As Boolean
    <OperationContract()> Function MaxOCRStringSize() As Short
    <OperationContract()> Function SetConstraint(ByVal Index As Short, ByVal value As String) As Short
    <OperationContract()> Function OCRStringSize() As Short
    <OperationContract()> Function SortedCharList() As String
    <OperationContract()> Function EdgeDetect(ByRef score As Double) As Integer
    <OperationContract()> Function FindFocus(ByRef Amplitude As Short) As Integer
    <OperationContract()> Function TotalModels() As Short
    <OperationContract()> Function OCRFirstCharXPos() As Single
    <OperationContract()> Function FindShift(ByRef ModelNum As Short, ByRef CrudeXPxl As Double, ByRef CrudeYPxl As Double, Optional ByRef SearchVector As Short = -1) As Boolean
    <OperationContract()> Function FindBlobs(ByVal MaxDistance As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean
    <OperationContract()> Function FindBlobs2(ByRef method As Short, ByVal signedMaxOffset As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean
    <OperationContract()> Function LastOPAScore() As Double
    <OperationContract()> Sub SetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer)
    ''' <summary>
    ''' All four coordinates are ByRef, so a remote caller receives the region in them rather than
    ''' as a return value.
    ''' </summary>
    <OperationContract()> Sub GetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer)
    <OperationContract()> Sub PrepareForModel(ByRef ModelChannel As Short)
    <OperationContract()> Sub RestoreOriginalView()
    <OperationContract()> Sub ReadString(ByRef ResultString As String, ByRef score As Double)
    <OperationContract()> Sub ReadStrings(ByRef ResultString As String, ByRef score As Double, ByRef NumOfStrings As String)
    <OperationContract()> Sub PrepareForOCR(ByVal hMirror As Short, ByVal vMirror As Short, Optional ByVal OCRChannel0Based As Short = 1)
    <OperationContract()> Sub SetOCRStringSize(ByVal data As Short)
    <OperationContract()> Sub GetPerCharScore(ByRef ScoreAr() As Double)
    <OperationContract()> Sub PrepareForED(ByRef EdgeChannel As Short, Optional ByRef hMirror As Short = 1)
    <OperationContract()> Sub InitializeED(ByRef MarkerFile As String)
    <OperationContract()> Sub FindShiftSearchRegion(ByRef X1 As Short, ByRef Y1 As Short, ByRef X2 As Short, ByRef Y2 As Short, Optional ByRef TargetX As Single = 0, Optional ByRef TargetY As Single = 0, Optional ByRef MaxShift As Single = 0)
    ''' <summary>
    ''' Draws a lime cross centred on the given picture position.
    ''' </summary>
    <OperationContract()> Sub ShowTarget(ByVal HorPos As Short, ByVal vertPos As Short)
    <OperationContract()> Sub LoadModel(ByVal data As String)
    <OperationContract()> Sub CopyImage(ByVal ImageID As Short, Optional ByVal ModelID As Short = 1)

    Sub LoadFont(ByVal FontFileName As String)
    Sub UpdateConstraints(ByRef ConMatrix As Object)
End Interface
