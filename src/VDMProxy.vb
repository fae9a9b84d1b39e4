' Lets COM clients drive a separate host process. clsHOption forwards almost every call unchanged
' to clsProxy, which sends it over a duplex WCF named pipe channel, while calls coming back from
' the host arrive on a myCallBack instance. Initialize3 must run before any other member, because
' it alone creates prox and cb; earlier calls dereference Nothing. It connects to a fixed named
' pipe endpoint, starts the host executable and retries when no endpoint answers, then registers
' the callback and waits for its initdoneflag. The Notifiers list is shared by reference with the
' callback, so AddNotifier and RemoveNotifier change what the callback sees, and Terminate ends
' both the session and the host process.
Imports System.ServiceModel
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms
Imports Quasi97


''' <summary>
''' COM-visible client for the VDM10Host process.
''' Connects to the host over a duplex WCF named pipe channel. If the host is not
''' running, it is started and the connection is retried until a timeout.
''' </summary>
''' <remarks>
''' Once connected, the callback is set, the host is initialized and the initdoneflag
''' of the callback is polled (10 sec timeout).
''' </remarks>
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ComVisible(True)> _
Public Class clsHOption
    ''' <summary>
    ''' Bit flags, one per power of two, so interests can be combined with Or; for example
    ''' eCheckHealth Or eRecover gives 3.
    ''' </summary>
    Private Enum eEventInt
        eCheckHealth = 1
        eRecover = 2
        eStartStop = 4
        eConnectHead = 8
        eSetupOpenClose = 16
    End Enum

    ''' <summary>
    ''' Channel to the host. It is created in Initialize3 and set to Nothing in Terminate, so every
    ''' forwarding member needs Initialize3 first and fails after Terminate.
    ''' </summary>
    Private prox As clsProxy       'class below.
    ''' <summary>
    ''' Receives calls from the host. It holds the tester object behind TesterPtr, the Notifiers
    ''' list, and the initdoneflag that Initialize3 and Status read.
    ''' </summary>
    Private cb As myCallBack
    ''' <summary>
    ''' Passed as the error source to ExceptionHandler.
    ''' </summary>
    Private Const ErrModID As String = "clsHOption:"

    ' Track state before init of user winform
    Private mylocalScreen As Boolean = False
    ''' <summary>
    ''' Objects registered by the client. Initialize3 hands this same list instance to the callback.
    ''' AddNotifier skips objects already present, so each object appears at most once.
    ''' </summary>
    Private Notifiers As New List(Of Object)

#Region "VideoCapture.dll Passthroughs"
    ''' <summary>
    ''' Short view of the host's Boolean topmost setting. Reading converts True to -1 and False to
    ''' 0, and writing treats any nonzero value, such as 1 or -1, as True.
    ''' </summary>
    Public Property AlwaysOnTop() As Short
        Get
            Return GetTopMost()
        End Get
        Set(ByVal Value As Short)
            SetTopMost(Value)
        End Set
    End Property 'AlwaysOnTop
    ''' <summary>
    ''' Refreshes the cached screen setting from the host before the health check, so Screen and
    ''' GetScreen match the host after each check; usrDescr is passed ByRef straight through to the
    ''' proxy.
    ''' </summary>
    Public Function CheckHealth(ByRef usrDescr As String, ByVal PartLoadedState As Byte) As Short
        mylocalScreen = prox.GetScreen
        CheckHealth = prox.CheckHealth(usrDescr, PartLoadedState)
    End Function 'CheckHealth
    ''' <summary>
    ''' Reading always gives 0. Writing forwards to ShowCrossHair, where any nonzero Short converts
    ''' to True.
    ''' </summary>
    Public Property CrossHair() As Short
        Get
            Return 0
        End Get
        Set(ByVal Value As Short)
            ShowCrossHair(Value)
        End Set
    End Property 'CrossHair

    Public Property Screen() As Boolean
        Get
            ' No real state recording here, just capture last control setting
            ' as specified by user.
            Screen = mylocalScreen
        End Get

        Set(ByVal setting As Boolean)
            ' The cache is set before the host call, so if that call throws, the cache already
            ' holds the new value; SetScreen instead updates the cache only after its host call
            ' returns.
            mylocalScreen = setting
            prox.SetScreen(setting)
        End Set
    End Property

    ''' <summary>
    ''' Returns whatever object was last stored in the callback, or Nothing before any assignment
    ''' reached it.
    ''' </summary>
    Public Property TesterPtr() As Object
        Get
            Return cb.Tptr
        End Get
        Set(ByVal Value As Object)
            ' Clients set This to Nothing when exiting
            cb.Tptr = Value
            If Value Is Nothing Then
                ' Exiting the application - client gets notified
            Else
                ' Updating LED names/intensities
                ' Tester (HMI) must already be loaded
                Dim LEDNames(9) As String
                Dim LEDPowers(9) As Single
                ' Copies ten LED entries: tester indexes 2 through 11 go into array slots 0
                ' through 9, so slot 0 takes LEDName(2) and slot 9 takes LEDName(11). The calls
                ' are late bound on Object, so the tester must expose LEDName and LEDIntensity, or
                ' the setter throws.
                For i As Integer = 0 To UBound(LEDNames)
                    LEDNames(i) = Value.LEDName(i + 2)
                    LEDPowers(i) = Value.LEDIntensity(i + 2)
                Next i
                ' Names are sent before powers, and both arrays always hold exactly ten entries.
                prox.LEDNamesChanged(LEDNames)
                prox.LEDPowerChanged(LEDPowers)
            End If

        End Set
    End Property

    ''' <summary>
    ''' UpdateConstraints reads this result as a bit mask.
    ''' </summary>
    Public Function GetLicenses() As Short
        GetLicenses = prox.GetLicenses
    End Function 'GetLicenses
    ''' <summary>
    ''' posScan and threshPercent are ByVal here, so although the proxy takes them ByRef, only
    ''' hornotVert, roi and score can carry values back to the caller.
    ''' </summary>
    Public Function EdgeDetect2(ByRef hornotVert As Boolean, ByRef roi() As Integer, Optional ByVal posScan As Boolean = True, Optional ByVal threshPercent As Single = 50, Optional ByRef score As Single = 0) As Integer
        ' roi - rectangle corresponding to region to search
        ' score - output value returned to client.
        EdgeDetect2 = prox.EdgeDetect2(hornotVert, roi, posScan, threshPercent, score)
    End Function 'EdgeDetect2
    Public Function GrabDirection(ByVal ch As Byte, ByVal YnotX As Boolean) As Byte
        GrabDirection = prox.GrabDirection(ch, YnotX)
    End Function 'GrabDirection
    Public Function ReadModel() As Boolean
        ReadModel = prox.ReadModel
    End Function 'ReadModel
    Public Function MaxOCRStringSize() As Short
        MaxOCRStringSize = prox.MaxOCRStringSize
    End Function 'MaxOCRStringSize
    Public Function SetConstraint(ByVal Index As Short, ByVal value As String) As Short
        SetConstraint = prox.SetConstraint(Index, value)
    End Function 'SetConstraint
    Public Function OCRStringSize() As Short
        OCRStringSize = prox.OCRStringSize
    End Function 'OCRStringSize
    Public Function SortedCharList() As String
        SortedCharList = prox.SortedCharList
    End Function 'SortedCharList
    Public Function EdgeDetect(ByRef score As Double) As Integer
        EdgeDetect = prox.EdgeDetect(score)
    End Function 'EdgeDetect
    Public Function ID() As String
        ID = prox.ID
    End Function 'ID
    Public Function Recover(ByRef usrDescr As String) As Short
        Recover = prox.Recover(usrDescr)
    End Function 'Recover
    Public Function FindFocus(ByRef Amplitude As Short) As Integer
        FindFocus = prox.FindFocus(Amplitude)
    End Function 'FindFocus
    Public Function TotalModels() As Short
        TotalModels = prox.TotalModels
    End Function 'TotalModels
    Public Function OCRFirstCharXPos() As Single
        OCRFirstCharXPos = prox.OCRFirstCharXPos
    End Function 'OCRFirstCharXPos
    ''' <summary>
    ''' ModelNum and SearchVector are copies, so only CrudeXPxl and CrudeYPxl can come back changed.
    ''' An omitted SearchVector is sent as -1.
    ''' </summary>
    Public Function FindShift(ByVal ModelNum As Short, ByRef CrudeXPxl As Double, ByRef CrudeYPxl As Double, Optional ByVal SearchVector As Short = -1) As Boolean
        FindShift = prox.FindShift(ModelNum, CrudeXPxl, CrudeYPxl, SearchVector)
    End Function 'FindShift
    Public Function FindBlobs(ByVal MaxDistance As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean
        FindBlobs = prox.FindBlobs(MaxDistance, xPos, YPos)
    End Function 'FindBlobs
    Public Function FindBlobs2(ByRef method As Short, ByVal signedMaxOffset As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean
        FindBlobs2 = prox.FindBlobs2(method, signedMaxOffset, xPos, YPos)
    End Function 'FindBlobs2
    Public Function LastOPAScore() As Double
        LastOPAScore = prox.LastOPAScore
    End Function 'LastOPAScore
    Public Sub SetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer)
        prox.SetOCRRegion(X1, Y1, x2, y2)
    End Sub

    ''' <summary>
    ''' All four coordinates are ByRef, so the values the proxy leaves in them reach the caller's
    ''' variables.
    ''' </summary>
    Public Sub GetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer)
        prox.GetOCRRegion(X1, Y1, X2, Y2)
    End Sub
    Public Sub PrepareForModel(ByRef ModelChannel As Short)
        prox.PrepareForModel(ModelChannel)
    End Sub
    Public Sub RestoreOriginalView()
        prox.RestoreOriginalView()
    End Sub
    Public Sub ReadString(ByRef ResultString As String, ByRef score As Double)
        prox.ReadString(ResultString, score)
    End Sub
    Public Sub ReadStrings(ByRef ResultString As String, ByRef score As Double, _
    ByRef NumOfStrings As String)
        prox.ReadStrings(ResultString, score, NumOfStrings)
    End Sub
    Public Sub ShowAlign()
        prox.ShowAlign()
    End Sub
    Public Sub ShowDiagnostics()
        prox.ShowDiagnostics()
    End Sub
    Public Sub ShowUserMenu()
        prox.ShowUserMenu()
    End Sub
    Public Sub ShowControlWindow()
        ' Makes the same host call as ShowUserMenu.
        ShowUserMenu()
    End Sub
    Public Sub SaveScreen(ByVal filename As String, ByVal barnum As String)
        prox.SaveScreen(filename, barnum)
    End Sub
    ''' <summary>
    ''' The shorter overloads fill in defaults: this one sends an empty barnum, ShowOCR() uses
    ''' channel 1, and the two-argument ShowUserWindow uses channel 1.
    ''' </summary>
    Public Sub SaveScreen(ByVal filename As String)
        prox.SaveScreen(filename, "")
    End Sub
    Public Sub ScreenSetFocus()
        prox.ScreenSetFocus()
    End Sub
    Public Sub ShowOCR(ByVal VideoChan As Short)
        prox.ShowOCR(VideoChan)
    End Sub
    Public Sub ShowOCR()
        prox.ShowOCR(1)
    End Sub
    Public Sub ShowUserWindow(ByVal hMirror As Short, ByVal vMirror As Short, ByVal Channel0Based As Short)
        prox.ShowUserWindow(hMirror, vMirror, Channel0Based)
    End Sub
    Public Sub ShowUserWindow(ByVal hMirror As Short, ByVal vMirror As Short)
        prox.ShowUserWindow(hMirror, vMirror, 1)
    End Sub
    Public Sub Initialize(ByVal InstanceName As String)
        ' Sends the given name to the host and returns without waiting for the callback flag,
        ' unlike Initialize3, which sends an empty name and waits.
        prox.Initialize(InstanceName)
    End Sub
    Public Sub PrepareForOCR(ByVal hMirror As Short, ByVal vMirror As Short, Optional ByVal OCRChannel0Based As Short = 1)
        prox.PrepareForOCR(hMirror, vMirror, OCRChannel0Based)
    End Sub
    Public Sub SetOCRStringSize(ByVal data As Short)
        prox.SetOCRStringSize(data)
    End Sub
    Public Sub GetPerCharScore(ByRef ScoreAr() As Double)
        prox.GetPerCharScore(ScoreAr)
    End Sub
    Public Sub PrepareForED(ByRef EdgeChannel As Short, ByRef hMirror As Short)
        prox.PrepareForED(EdgeChannel, hMirror)
    End Sub
    Public Sub InitializeED(ByRef MarkerFile As String)
        prox.InitializeED(MarkerFile)
    End Sub
    ''' <summary>
    ''' Omitted targets default to 0,0 and MaxShift to 640. Because these optional parameters are
    ''' ByRef, values written by the proxy reach the caller only when variables are passed.
    ''' </summary>
    Public Sub FindShiftSearchRegion(ByVal X1 As Short, ByVal Y1 As Short, ByVal X2 As Short, ByVal Y2 As Short, Optional ByRef TargetX As Single = 0, Optional ByRef TargetY As Single = 0, Optional ByRef MaxShift As Single = 640)
        prox.FindShiftSearchRegion(X1, Y1, X2, Y2, TargetX, TargetY, MaxShift)
    End Sub
    Public Sub ShowTarget(ByVal HorPos As Short, ByVal vertPos As Short)
        prox.ShowTarget(HorPos, vertPos)
    End Sub
    Public Sub LoadModel(ByVal data As String)
        prox.LoadModel(data)
    End Sub
    Public Sub CopyImage(ByVal ImageID As Short, Optional ByVal ModelID As Short = 1)
        prox.CopyImage(ImageID, ModelID)
    End Sub
    Public Sub Terminate()
        ' Empties Notifiers first, so the shared list the callback holds is empty from this point
        ' on.
        Notifiers.Clear()
        Try

            ' Failures of the host Terminate call, such as a channel that is already closed, are
            ' ignored, so the process kill below still runs.
            prox.Terminate()

        Catch ex As Exception

        End Try
        prox = Nothing
        ' Kills every process named VDM10Host on the machine, not only one started by Initialize3.
        ' When none is running, GetProcessesByName returns an empty array, UBound gives -1, and
        ' the loop body does not run.
        Dim p() As Process = Process.GetProcessesByName("VDM10Host")
        For i As Integer = 0 To UBound(p)
            p(i).Kill()
        Next i
    End Sub
    Public Sub DetectAllNew(ByRef Devs1Based() As String)
        prox.DetectAllNew(Devs1Based)
    End Sub
    Public Sub SetupOpenClose(ByVal DoOpen As Boolean)
        prox.SetupOpenClose(DoOpen)
    End Sub
    Public Function GetOCRFontFile() As String
        Return prox.GetOCRFontFile()
    End Function
    Public Sub SetOCRFont(ByVal FontFileName As String)
        prox.SetOCRFont(FontFileName)
    End Sub
    ' Here for backward compatability with DataMask
    Public Sub LoadFont(ByVal FontFileName As String)
        prox.SetOCRFont(FontFileName)
    End Sub
    Public Function OCRFontFile() As String
        Return GetOCRFontFile()
    End Function
    Public Sub ShowCrossHair(ByVal doShow As Boolean)
        prox.ShowCrossHair(doShow)
    End Sub
    Public Sub SetScreen(ByVal doShow As Boolean)
        ' The cache changes only after the host call returns; GetScreen below reads this cache,
        ' not the host.
        prox.SetScreen(doShow)
        mylocalScreen = doShow
    End Sub
    Public Function GetScreen() As Boolean
        Return mylocalScreen
    End Function
    Public Sub SetTopMost(ByVal doShow As Boolean)
        prox.SetTopMost(doShow)
    End Sub
    Public Function GetTopMost() As Boolean
        Return prox.GetTopMost
    End Function
    Public Function GetStatus() As Boolean
        Return prox.GetStatus
    End Function
    Public Function LEDNumbyVidChan(ByVal vidchannum As Byte) As Byte
        Return prox.LEDNumbyVidChan(vidchannum)
    End Function
    Public Sub AddNotifier(ByRef objnot As Object)
        ' List.Contains uses the objects' Equals, so adding the same object twice leaves one
        ' entry.
        If Not Notifiers.Contains(objnot) Then
            Notifiers.Add(objnot)
        End If
    End Sub

    ''' <summary>
    ''' Creates cb and shares Notifiers with it, then tries the endpoint once. If no endpoint
    ''' answers, it starts InstanceName as a process and retries, then registers the callback, calls
    ''' Initialize and waits. Any exception, including a failed connection, goes to ExceptionHandler
    ''' instead of the caller.
    ''' </summary>
    Public Sub Initialize3( _
    ByVal InstanceName As String, _
    ByRef AppPtr As Object)
        Try
            ' localhost/AlreLio/VDM10Host/
            Dim sw As New Quasi97.CStopWatchMM
            cb = New myCallBack
            cb.NT = Notifiers
            Try
                ' Building the client does not contact the host; the ID call makes the first real
                ' round trip, so this is what raises EndpointNotFoundException when the host is
                ' absent.
                prox = New clsProxy(New InstanceContext(cb), New NetNamedPipeBinding, New EndpointAddress("net.pipe://localhost/AlreLio/VDM10Host"))
                prox.ID()
            Catch ex As EndpointNotFoundException
                ' InstanceName is used as the thing to launch, so it must be a path or name that
                ' Process.Start accepts.
                Process.Start(InstanceName)
                sw.Reset()
                ' Each attempt builds a new client and waits 500 ms before probing, giving the
                ' started host time to open its pipe. A failed probe sets prox to Nothing, which
                ' keeps the loop going until the stopwatch reaches 10000; other exception types
                ' leave the loop and reach the outer handler.
                Do
                    Try
                        prox = New clsProxy(New InstanceContext(cb), New NetNamedPipeBinding, New EndpointAddress("net.pipe://localhost/AlreLio/VDM10Host"))
                        Thread.Sleep(500)
                        prox.ID()
                    Catch ex2 As EndpointNotFoundException
                        prox = Nothing

                    End Try

                Loop While prox Is Nothing And sw.ElapsedTime < 10000
            End Try

            ' If the retry window closed without a connection, prox is Nothing here, and this call
            ' throws into the outer handler. The callback is registered and the flag cleared
            ' before Initialize, so a flag set in response to Initialize is not wiped out.
            prox.SetCallback()
            cb.initdoneflag = False
            sw.Reset()
            prox.Initialize("")
            ' DoEvents keeps this thread's message queue running while waiting. The loop also ends
            ' without error once the stopwatch passes 10000, leaving initdoneflag False so that
            ' Status keeps returning 0.
            Do While Not cb.initdoneflag And sw.ElapsedMilliseconds < 10000
                Application.DoEvents()
            Loop
        Catch ex As Exception
            ExceptionHandler("Initialize3", ex, ErrModID)
        End Try

    End Sub
    ''' <summary>
    ''' Reports 0 until the callback has set initdoneflag; after that, the host's Boolean status
    ''' converts to -1 for True and 0 for False.
    ''' </summary>
    Public ReadOnly Property Status() As Short
        Get
            Status = 0
            If cb.initdoneflag Then
                Status = prox.GetStatus
            End If
        End Get
    End Property
    Public Sub ConnectHead(ByRef doConnect As Byte)
        ' NotImplemented
    End Sub
    Public Sub SetChannels(ByRef Channels() As Short)
        ' NotImplemented
    End Sub

    Public Sub StartStop(ByRef doStart As Boolean)
        'NotImplemented
    End Sub
    Public Sub CurrentHeadInitiate(ByRef hdnum As Short)
        'NotImplemented
    End Sub
    Public Sub CurrentHeadTerminate(ByVal hdNum As Short)
        'NotImplemented
    End Sub
    ''' <summary>
    ''' Returns 1, the eCheckHealth bit alone.
    ''' </summary>
    Public ReadOnly Property EventInterests() As Integer 'available to VB+ & .Net Clients ONLY
        Get
            'Returned Value determines events
            '                       recieved by host
            EventInterests = eEventInt.eCheckHealth

        End Get
    End Property
    Public Sub GetChannels(ByRef Channels() As Short)
        'NotImplemented
    End Sub
    'NOT Used
    Public Function GetNewProperties2(ByRef propDetails(,) As String) As Object
        'NotImplemented
        GetNewProperties2 = Nothing
    End Function
    Public WriteOnly Property NetHostCallBack() As Object
        'NotImplemented
        Set(ByVal Value As Object)

        End Set
    End Property
    Public Sub NotifyOptionsUpdated()
        'NotImplemented
    End Sub
    ''' <summary>
    ''' Removes one matching entry; an object that was never added is ignored.
    ''' </summary>
    Public Sub RemoveNotifier(ByRef objnot As Object)
        If Notifiers.Contains(objnot) Then
            Notifiers.Remove(objnot)
        End If
    End Sub
    Public ReadOnly Property UserControl() As String
        Get
            UserControl = ""
        End Get
    End Property

    ''' <summary>
    ''' Sends per-position OCR constraints from a two-column matrix: column 0 holds a character
    ''' position and column 1 the constraint text, one row per position for MaxOCRStringSize rows.
    ''' </summary>
    Public Sub UpdateConstraints(ByRef ConMatrix As Object)
        Try
            ' The And tests bit 2 of the license mask: 6 And 4 gives 4, so constraints are sent,
            ' while 3 And 4 gives 0 and nothing is sent.
            If GetLicenses() And 4 Then ' VDM has OCR
                Dim j As Short
                Dim BoxR As Short
                Dim constraint As String
                Dim maxSize As Integer = MaxOCRStringSize()
                ' With maxSize 0 or less, the body never runs. ConMatrix needs at least maxSize
                ' rows; otherwise the index error sends control to the handler, with the earlier
                ' rows already applied.
                For BoxR = 0 To maxSize - 1
                    ' Positions are counted from the far end. With maxSize = 8, position 8 gives j = 0
                    ' and SetConstraint(1), and position 1 gives j = 7 and SetConstraint(8).
                    j = maxSize - CShort(ConMatrix(BoxR, 0))
                    constraint = CStr(ConMatrix(BoxR, 1))
                    SetConstraint(1 + j, constraint)
                Next BoxR            'Loop for each text character
            End If
        Catch ex As Exception
            ExceptionHandler("UpdateContraints", ex, ErrModID)
        End Try


    End Sub
#End Region

End Class 'clsHOption

''' <summary>
''' Typed WCF duplex client for the iDriver contract. Each member forwards its arguments unchanged
''' to Channel, which the base class opens on first use, and ByRef parameters are passed straight
''' through, so output values from the host reach the caller.
''' </summary>
<ComVisible(False)> _
<ServiceContract(ConfigurationName:="iDriver", CallbackContract:=GetType(iDriverCallback), [Namespace]:="http://vendor.example")> _
Public Class clsProxy
    Inherits DuplexClientBase(Of iDriver)
    Implements iDriver

    Public Sub New(ByVal callbackInstance As InstanceContext)
        MyBase.New(callbackInstance)
    End Sub
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String)
        MyBase.New(callbackInstance, endpointConfigurationName)
    End Sub
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As EndpointAddress)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub
    ''' <summary>
    ''' The constructor Initialize3 uses. It takes an explicit binding and address, so it needs no
    ''' configuration file entry.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As EndpointAddress)
        MyBase.New(callbackInstance, binding, remoteAddress)
    End Sub

    Public Function GetLicenses() As Short Implements iDriver.GetLicenses
        Return Me.Channel.GetLicenses()
    End Function
    Public Function EdgeDetect2(ByRef hornotVert As Boolean, ByRef roi() As Integer, ByRef posScan As Boolean, ByRef threshPercent As Single, ByRef score As Single) As Integer Implements iDriver.EdgeDetect2
        Return Me.Channel.EdgeDetect2(hornotVert, roi, posScan, threshPercent, score)
    End Function
    Public Function GrabDirection(ByVal ch As Byte, ByVal YnotX As Boolean) As Byte Implements iDriver.GrabDirection
        Return Me.Channel.GrabDirection(ch, YnotX)
    End Function
    Public Function ReadModel() As Boolean Implements iDriver.ReadModel
        Return Me.Channel.ReadModel()
    End Function
    Public Function MaxOCRStringSize() As Short Implements iDriver.MaxOCRStringSize
        Return Me.Channel.MaxOCRStringSize()
    End Function
    Public Function SetConstraint(ByVal Index As Short, ByVal value As String) As Short Implements iDriver.SetConstraint
        Return Me.Channel.SetConstraint(Index, value)
    End Function
    Public Function OCRStringSize() As Short Implements iDriver.OCRStringSize
        Return Me.Channel.OCRStringSize()
    End Function
    Public Function SortedCharList() As String Implements iDriver.SortedCharList
        Return Me.Channel.SortedCharList()
    End Function
    Public Function EdgeDetect(ByRef score As Double) As Integer Implements iDriver.EdgeDetect
        Return Me.Channel.EdgeDetect(score)
    End Function
    Public Function CheckHealth(ByRef usrDescr As String, ByVal PartLoadedState As Byte) As Short Implements iDriver.CheckHealth
        Return Me.Channel.CheckHealth(usrDescr, PartLoadedState)
    End Function
    Public Function ID() As String Implements iDriver.ID
        Return Me.Channel.ID()
    End Function
    Public Function Recover(ByRef usrDescr As String) As Short Implements iDriver.Recover
        Return Me.Channel.Recover(usrDescr)
    End Function
    Public Function FindFocus(ByRef Amplitude As Short) As Integer Implements iDriver.FindFocus
        Return Me.Channel.FindFocus(Amplitude)
    End Function
    Public Function TotalModels() As Short Implements iDriver.TotalModels
        Return Me.Channel.TotalModels()
    End Function
    Public Function OCRFirstCharXPos() As Single Implements iDriver.OCRFirstCharXPos
        Return Me.Channel.OCRFirstCharXPos()
    End Function
    ''' <summary>
    ''' Every parameter is ByRef here, unlike the clsHOption wrapper, which passes ModelNum and
    ''' SearchVector by value.
    ''' </summary>
    Public Function FindShift(ByRef ModelNum As Short, ByRef CrudeXPxl As Double, ByRef CrudeYPxl As Double, ByRef SearchVector As Short) As Boolean Implements iDriver.FindShift
        Return Me.Channel.FindShift(ModelNum, CrudeXPxl, CrudeYPxl, SearchVector)
    End Function
    Public Function FindBlobs(ByVal MaxDistance As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean Implements iDriver.FindBlobs
        Return Me.Channel.FindBlobs(MaxDistance, xPos, YPos)
    End Function
    Public Function FindBlobs2(ByRef method As Short, ByVal signedMaxOffset As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean Implements iDriver.FindBlobs2
        Return Me.Channel.FindBlobs2(method, signedMaxOffset, xPos, YPos)
    End Function
    Public Function LastOPAScore() As Double Implements iDriver.LastOPAScore
        Return Me.Channel.LastOPAScore()
    End Function
    Public Sub SetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer) Implements iDriver.SetOCRRegion
        Me.Channel.SetOCRRegion(X1, Y1, x2, y2)
    End Sub
    Public Sub GetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer) Implements iDriver.GetOCRRegion
        Me.Channel.GetOCRRegion(X1, Y1, X2, Y2)
    End Sub
    Public Sub PrepareForModel(ByRef ModelChannel As Short) Implements iDriver.PrepareForModel
        Me.Channel.PrepareForModel(ModelChannel)
    End Sub
    Public Sub RestoreOriginalView() Implements iDriver.RestoreOriginalView
        Me.Channel.RestoreOriginalView()
    End Sub
    Public Sub ReadString(ByRef ResultString As String, ByRef score As Double) Implements iDriver.ReadString
        Me.Channel.ReadString(ResultString, score)
    End Sub
    Public Sub ReadStrings(ByRef ResultString As String, ByRef score As Double, ByRef NumOfStrings As String) Implements iDriver.ReadStrings
        Me.Channel.ReadStrings(ResultString, score, NumOfStrings)
    End Sub
    Public Sub ShowAlign() Implements iDriver.ShowAlign
        Me.Channel.ShowAlign()
    End Sub
    Public Sub ShowDiagnostics() Implements iDriver.ShowDiagnostics
        Me.Channel.ShowDiagnostics()
    End Sub
    Public Sub ShowUserMenu() Implements iDriver.ShowUserMenu
        Me.Channel.ShowUserMenu()
    End Sub
    Public Sub SaveScreen(ByRef filename As String, ByRef barnum As String) Implements iDriver.SaveScreen
        Me.Channel.SaveScreen(filename, barnum)
    End Sub
    Public Sub ScreenSetFocus() Implements iDriver.ScreenSetFocus
        Me.Channel.ScreenSetFocus()
    End Sub
    Public Sub ShowOCR(ByRef VideoChan As Short) Implements iDriver.ShowOCR
        Me.Channel.ShowOCR(VideoChan)
    End Sub
    Public Sub ShowUserWindow(ByRef hMirror As Short, ByRef vMirror As Short, ByRef Channel0Based As Short) Implements iDriver.ShowUserWindow
        Me.Channel.ShowUserWindow(hMirror, vMirror, Channel0Based)
    End Sub
    Public Sub Initialize(ByVal InstanceName As String) Implements iDriver.Initialize
        Me.Channel.Initialize(InstanceName)
    End Sub
    Public Sub PrepareForOCR(ByVal hMirror As Short, ByVal vMirror As Short, ByVal OCRChannel0Based As Short) Implements iDriver.PrepareForOCR
        Me.Channel.PrepareForOCR(hMirror, vMirror, OCRChannel0Based)
    End Sub
    Public Sub SetOCRStringSize(ByVal data As Short) Implements iDriver.SetOCRStringSize
        Me.Channel.SetOCRStringSize(data)
    End Sub
    Public Sub GetPerCharScore(ByRef ScoreAr() As Double) Implements iDriver.GetPerCharScore
        Me.Channel.GetPerCharScore(ScoreAr)
    End Sub
    Public Sub PrepareForED(ByRef EdgeChannel As Short, ByRef hMirror As Short) Implements iDriver.PrepareForED
        Me.Channel.PrepareForED(EdgeChannel, hMirror)
    End Sub
    Public Sub InitializeED(ByRef MarkerFile As String) Implements iDriver.InitializeED
        Me.Channel.InitializeED(MarkerFile)
    End Sub
    Public Sub FindShiftSearchRegion(ByRef X1 As Short, ByRef Y1 As Short, ByRef X2 As Short, ByRef Y2 As Short, ByRef TargetX As Single, ByRef TargetY As Single, ByRef MaxShift As Single) Implements iDriver.FindShiftSearchRegion
        Me.Channel.FindShiftSearchRegion(X1, Y1, X2, Y2, TargetX, TargetY, MaxShift)
    End Sub
    Public Sub ShowTarget(ByVal HorPos As Short, ByVal vertPos As Short) Implements iDriver.ShowTarget
        Me.Channel.ShowTarget(HorPos, vertPos)
    End Sub
    Public Sub LoadModel(ByVal data As String) Implements iDriver.LoadModel
        Me.Channel.LoadModel(data)
    End Sub
    Public Sub CopyImage(ByVal ImageID As Short, ByVal ModelID As Short) Implements iDriver.CopyImage
        Me.Channel.CopyImage(ImageID, ModelID)
    End Sub
    Public Sub Terminate() Implements iDriver.Terminate
        Me.Channel.Terminate()
    End Sub
    Public Sub DetectAllNew(ByRef Devs1Based() As String) Implements iDriver.DetectAllNew
        Me.Channel.DetectAllNew(Devs1Based)
    End Sub
    Public Sub SetupOpenClose(ByVal DoOpen As Boolean) Implements iDriver.SetupOpenClose
        Me.Channel.SetupOpenClose(DoOpen)
    End Sub
    Public Function GetOCRFontFile() As String Implements iDriver.GetOCRFontFile
        Return Me.Channel.GetOCRFontFile()
    End Function
    Public Sub SetOCRFont(ByVal FontFileName As String) Implements iDriver.SetOCRFont
        Me.Channel.SetOCRFont(FontFileName)
    End Sub
    Public Sub ShowCrossHair(ByVal doShow As Boolean) Implements iDriver.ShowCrossHair
        Me.Channel.ShowCrossHair(doShow)
    End Sub
    Public Sub SetScreen(ByVal doShow As Boolean) Implements iDriver.SetScreen
        Me.Channel.SetScreen(doShow)
    End Sub
    Public Function GetScreen() As Boolean Implements iDriver.GetScreen
        Return Me.Channel.GetScreen()
    End Function
    Public Sub SetTopMost(ByVal doShow As Boolean) Implements iDriver.SetTopMost
        Me.Channel.SetTopMost(doShow)
    End Sub
    Public Function GetTopMost() As Boolean Implements iDriver.GetTopMost
        Return Me.Channel.GetTopMost()
    End Function
    Public Function GetStatus() As Boolean Implements iDriver.GetStatus
        Return Me.Channel.GetStatus()
    End Function
    Public Function LEDNumbyVidChan(ByVal vidchannum As Byte) As Byte Implements iDriver.LEDNumbyVidChan
        Return Me.Channel.LEDNumbyVidChan(vidchannum)
    End Function
    ''' <summary>
    ''' Initialize3 calls this right after connecting and before Initialize.
    ''' </summary>
    Public Sub SetCallback() Implements iDriver.SetCallback
        Me.Channel.SetCallback()
    End Sub
    ''' <summary>
    ''' Receives the ten-entry arrays built in the TesterPtr setter.
    ''' </summary>
    Public Sub LEDNamesChanged(ByVal nm() As String) Implements iDriver.LEDNamesChanged
        Me.Channel.LEDNamesChanged(nm)
    End Sub
    Public Sub LEDPowerChanged(ByVal pwr() As Single) Implements iDriver.LEDPowerChanged
        Me.Channel.LEDPowerChanged(pwr)
    End Sub
End Class 'clsProxy
