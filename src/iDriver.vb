Imports System.ServiceModel

''' <summary>
''' The service contract of the VDM10Host program, one operation per member of clsProxy.
''' </summary>
<ServiceContract(ConfigurationName:="iDriver", CallbackContract:=GetType(iDriverCallback), [Namespace]:="http://vendor.example")> _
Public Interface iDriver
    ''' <summary>
    ''' WCF builds each operation's action from the contract namespace, the contract name iDriver
    ''' and the operation name, so client and host must agree on all three, and renaming a member
    ''' breaks the pairing. Each operation here is request-reply, so every call blocks until the
    ''' host answers or the call times out.
    ''' </summary>
    <OperationContract()> Function GetLicenses() As Short
    ''' <summary>
    ''' ByRef parameters are sent to the host, and their values on return come back in the reply, so
    ''' roi, posScan, threshPercent and score may all be changed by the call.
    ''' </summary>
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
    ''' <summary>
    ''' The region is passed ByRef even though it is only being set, so the caller's four variables
    ''' take whatever values the host leaves in them.
    ''' </summary>
    <OperationContract()> Sub SetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer)
    <OperationContract()> Sub GetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer)
    <OperationContract()> Sub PrepareForModel(ByRef ModelChannel As Short)
    <OperationContract()> Sub RestoreOriginalView()
    <OperationContract()> Sub ReadString(ByRef ResultString As String, ByRef score As Double)
    ''' <summary>
    ''' The number of strings comes back as a String, not as a number.
    ''' </summary>
    <OperationContract()> Sub ReadStrings(ByRef ResultString As String, ByRef score As Double, ByRef NumOfStrings As String)
    <OperationContract()> Sub ShowAlign()
    <OperationContract()> Sub ShowDiagnostics()
    <OperationContract()> Sub ShowUserMenu()
    <OperationContract()> Sub SaveScreen(ByRef filename As String, ByRef barnum As String)
    <OperationContract()> Sub ScreenSetFocus()
    <OperationContract()> Sub ShowOCR(ByRef VideoChan As Short)
    <OperationContract()> Sub ShowUserWindow(ByRef hMirror As Short, ByRef vMirror As Short, ByRef Channel0Based As Short)
    <OperationContract()> Sub Initialize(ByVal InstanceName As String)
    <OperationContract()> Sub PrepareForOCR(ByVal hMirror As Short, ByVal vMirror As Short, ByVal OCRChannel0Based As Short)
    <OperationContract()> Sub SetOCRStringSize(ByVal data As Short)
    ''' <summary>
    ''' The host sends back a whole new array, and its length is the host's choice, not the
    ''' caller's.
    ''' </summary>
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
    ''' <summary>
    ''' Carries no data: a duplex service takes the caller's callback channel from the operation
    ''' context of a call, so the client must make a call such as this before the host can send it
    ''' InitDone or NotifyOptionsUpdated.
    ''' </summary>
    <OperationContract()> Sub SetCallback()
    <OperationContract()> Sub LEDNamesChanged(ByVal nm() As String)
    ''' <summary>
    ''' These are request-reply too, not one-way, so the caller waits until the host has taken the
    ''' whole array.
    ''' </summary>
    <OperationContract()> Sub LEDPowerChanged(ByVal pwr() As Single)
End Interface

''' <summary>
''' What the host calls back: initialisation done, and its settings changed.
''' </summary>
Public Interface iDriverCallback
    ''' <summary>
    ''' One-way, so the host does not wait for the client to handle the call: it can call back from
    ''' inside one of its own operations without blocking on a reply, and no error from the client's
    ''' handler reaches the host.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> Sub InitDone()
    <OperationContract(IsOneWay:=True)> Sub NotifyOptionsUpdated()
End Interface
