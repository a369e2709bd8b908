' Defines the duplex service contract used between this client and the driver service, together
' with the callback contract the client implements. iDriver carries the client's requests: every
' operation except Initialize is request-reply, and ByRef parameters are returned to the caller in
' the reply. iDriverCallback carries one-way messages from the service back to the client over the
' same session. The proxy class implements iDriver by forwarding each operation, so any change to
' a signature here must be mirrored there.
Imports System.ServiceModel

''' <summary>
''' ComVisible(True) exposes this interface to COM clients. ConfigurationName is the contract name
''' that configuration entries must use to bind to it. Declaring a CallbackContract means the
''' endpoint needs a binding that supports duplex communication.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
<ServiceContract(Namespace:="http://dalraro.com", ConfigurationName:="iDriver", CallbackContract:=GetType(iDriverCallback))> _
Public Interface iDriver
    ''' <summary>
    ''' Operations without IsOneWay are request-reply: the client waits for the reply or a timeout.
    ''' ByRef parameters become in/out parts of both the request and the reply message.
    ''' </summary>
    <OperationContract()> Function GetLicenses() As Short
    <OperationContract()> Function EdgeDetect2(ByRef hornotVert As Boolean, ByRef roi() As Integer, ByRef posScan As Boolean, ByRef threshPercent As Single, ByRef score As Single) As Integer
    <OperationContract()> Function GrabDirection(ByVal ch As Byte, ByVal YnotX As Boolean) As Byte
    <OperationContract()> Function ReadModel() As Boolean
    <OperationContract()> Function MaxOCRStringSize() As Short
    <OperationContract()> Function SetConstraint(ByVal Index As Short, ByVal value As String) As Short
    <OperationContract()> Function OCRStringSize() As Short
    <OperationContract()> Function SortedCharList() As String
    <OperationContract()> Function EdgeDetect(ByRef score As Double) As Integer
    <OperationContract()> Function CheckHealth(ByRef usrDescr As String, ByVal PartLoadedState As Byte) As Short

    <OperationContract()> Function ID() As String
    <OperationContract()> Function Recover(ByRef usrDescr As String) As Short
    <OperationContract()> Function FindFocus(ByRef Amplitude As Short) As Integer
    <OperationContract()> Function TotalModels() As Short
    <OperationContract()> Function OCRFirstCharXPos() As Single
    <OperationContract()> Function FindShift(ByRef ModelNum As Short, ByRef CrudeXPxl As Double, ByRef CrudeYPxl As Double, ByRef SearchVector As Short) As Boolean
    <OperationContract()> Function FindBlobs(ByVal MaxDistance As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean
    <OperationContract()> Function FindBlobs2(ByRef method As Short, ByVal signedMaxOffset As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean

    <OperationContract()> Function LastOPAScore() As Double
    <OperationContract()> Sub SetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer)
    <OperationContract()> Sub GetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer)
    <OperationContract()> Sub PrepareForModel(ByRef ModelChannel As Short)
    <OperationContract()> Sub RestoreOriginalView()
    <OperationContract()> Sub ReadString(ByRef ResultString As String, ByRef score As Double)
    <OperationContract()> Sub ReadStrings(ByRef ResultString As String, ByRef score As Double, ByRef NumOfStrings As String)
    <OperationContract()> Sub ShowAlign()
    <OperationContract()> Sub ShowDiagnostics()
    <OperationContract()> Sub ShowUserMenu()
    <OperationContract()> Sub SaveScreen(ByRef filename As String, ByRef barnum As String)
    <OperationContract()> Sub ScreenSetFocus()
    <OperationContract()> Sub ShowOCR(ByRef VideoChan As Short)
    <OperationContract()> Sub ShowUserWindow(ByRef hMirror As Short, ByRef vMirror As Short, ByRef Channel0Based As Short)
    ''' <summary>
    ''' This is the only one-way operation on iDriver, so it has to remain a Sub without a return
    ''' value or ByRef parameters.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> Sub Initialize(ByVal InstanceName As String)

    <OperationContract()> Sub PrepareForOCR(ByVal hMirror As Short, ByVal vMirror As Short, ByVal OCRChannel0Based As Short)
    <OperationContract()> Sub SetOCRStringSize(ByVal data As Short)
    <OperationContract()> Sub GetPerCharScore(ByRef ScoreAr() As Double)
    <OperationContract()> Sub PrepareForED(ByRef EdgeChannel As Short, ByRef hMirror As Short)
    <OperationContract()> Sub InitializeED(ByRef MarkerFile As String)
    <OperationContract()> Sub FindShiftSearchRegion(ByRef X1 As Short, ByRef Y1 As Short, ByRef X2 As Short, ByRef Y2 As Short, ByRef TargetX As Single, ByRef TargetY As Single, ByRef MaxShift As Single)
    <OperationContract()> Sub ShowTarget(ByVal HorPos As Short, ByVal vertPos As Short)
    <OperationContract()> Sub LoadModel(ByVal data As String)
    <OperationContract()> Sub CopyImage(ByVal ImageID As Short, ByVal ModelID As Short)
    <OperationContract()> Sub Terminate()
    <OperationContract()> Sub DetectAllNew(ByRef Devs1Based() As String)

    <OperationContract()> Sub SetupOpenClose(ByVal DoOpen As Boolean)
    <OperationContract()> Function GetOCRFontFile() As String
    <OperationContract()> Sub SetOCRFont(ByVal FontFileName As String)
    <OperationContract()> Sub ShowCrossHair(ByVal doShow As Boolean)
    <OperationContract()> Sub SetScreen(ByVal doShow As Boolean)
    <OperationContract()> Function GetScreen() As Boolean
    <OperationContract()> Sub SetTopMost(ByVal doShow As Boolean)
    <OperationContract()> Function GetTopMost() As Boolean
    <OperationContract()> Function GetStatus() As Boolean

    <OperationContract()> Function LEDNumbyVidChan(ByVal vidchannum As Byte) As Byte
    <OperationContract()> Sub SetCallback()
    <OperationContract()> Sub LEDNamesChanged(ByVal nm() As String)
    <OperationContract()> Sub LEDPowerChanged(ByVal pwr() As Single)

End Interface

''' <summary>
''' Implemented on the client side and invoked by the service over the session opened through
''' iDriver. Every operation here is one-way, so the service does not wait for the client's handler
''' to finish, and exceptions thrown in a handler are not reported back to the service.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
<ServiceContract(Namespace:="http://dalraro.com")> _
Public Interface iDriverCallback

    <OperationContract(IsOneWay:=True)> _
    Sub UpdateStatus(ByVal stat As String, ByVal progress As Double)
    <OperationContract(IsOneWay:=True)> _
    Sub MoveLens(ByVal eqn As Double)
    <OperationContract(IsOneWay:=True)> _
    Sub LEDDimmer(ByVal lednum As Byte, ByVal pwr As Single)
    <OperationContract(IsOneWay:=True)> _
    Sub TurnLEDON(ByVal LedNum As Byte)

    ''' <summary>
    ''' Takes no arguments, so this call carries no data beyond the notification itself.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub InitDone()
End Interface
