' Stand-in for the vision host program VDM10Host (camera, LEDs, OCR engine), which is not to be had
' here. It serves iDriver at the address that clsHOption calls and prints one line per call. It has
' no camera: its image holds only the target placed with ShowTarget, and every vision call answers
' from its inputs and from what earlier calls set. It grants no licence.
Imports System.ServiceModel
Imports System.Threading

Module Program
    Public ReadOnly Ended As New ManualResetEvent(False)

    Sub Main()
        Dim host As New ServiceHost(New HostDriver)
        host.AddServiceEndpoint(GetType(iDriver), New NetNamedPipeBinding, "net.pipe://localhost/AlreLio/VDM10Host")
        host.Open()
        Console.WriteLine("VDM10Host stand-in listening")
        Ended.WaitOne()
        ' Lets the reply to Terminate go out before the program ends.
        Thread.Sleep(500)
        host.Abort()
        Environment.Exit(0)
    End Sub
End Module

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)> _
Public Class HostDriver
    Implements iDriver

    Private Const MaxChars As Short = 16
    Private callback As iDriverCallback
    Private initialised, screen, topMost As Boolean
    Private region() As Integer = {0, 0, 0, 0}
    Private stringSize As Short = 8
    Private fontFile As String = ""
    Private ReadOnly constraints As New Dictionary(Of Short, String)
    Private ReadOnly models As New List(Of String)
    Private markerFile As String = ""
    Private hMir, vMir As Short
    Private tx As Single = 320, ty As Single = 240
    Private lastScore As Double
    Private ledNames() As String = {}

    Private Sub Log(ByVal name As String, ByVal ParamArray args() As Object)
        Dim shown = args.Select(Function(a) If(TypeOf a Is Array, "{" & String.Join(",", CType(a, Array).Cast(Of Object)()) & "}", CStr(a)))
        Console.WriteLine(name & "(" & String.Join(", ", shown) & ")")
    End Sub

    Public Sub SetCallback() Implements iDriver.SetCallback
        Log("SetCallback")
        callback = OperationContext.Current.GetCallbackChannel(Of iDriverCallback)()
    End Sub
    Public Sub Initialize(ByVal InstanceName As String) Implements iDriver.Initialize
        Log("Initialize", InstanceName)
        initialised = True
        callback.InitDone()
    End Sub
    Public Function GetStatus() As Boolean Implements iDriver.GetStatus
        Log("GetStatus")
        Return initialised
    End Function
    Public Function ID() As String Implements iDriver.ID
        Log("ID")
        Return "VDM10Host stand-in"
    End Function
    Public Function GetLicenses() As Short Implements iDriver.GetLicenses
        Log("GetLicenses")
        Return 0
    End Function
    Public Function CheckHealth(ByRef usrDescr As String, ByVal PartLoadedState As Byte) As Short Implements iDriver.CheckHealth
        Log("CheckHealth", usrDescr, PartLoadedState)
        usrDescr = If(initialised, "Ready", "Not initialised")
        Return If(initialised, 0S, 1S)
    End Function
    Public Function Recover(ByRef usrDescr As String) As Short Implements iDriver.Recover
        Log("Recover", usrDescr)
        initialised = True
        usrDescr = "Recovered"
        Return 0
    End Function
    Public Sub Terminate() Implements iDriver.Terminate
        Log("Terminate")
        Ended.Set()
    End Sub
    Public Sub SetupOpenClose(ByVal DoOpen As Boolean) Implements iDriver.SetupOpenClose
        Log("SetupOpenClose", DoOpen)
        If Not DoOpen Then callback.NotifyOptionsUpdated()
    End Sub

    Public Sub SetScreen(ByVal doShow As Boolean) Implements iDriver.SetScreen
        Log("SetScreen", doShow)
        screen = doShow
    End Sub
    Public Function GetScreen() As Boolean Implements iDriver.GetScreen
        Log("GetScreen")
        Return screen
    End Function
    Public Sub SetTopMost(ByVal doShow As Boolean) Implements iDriver.SetTopMost
        Log("SetTopMost", doShow)
        topMost = doShow
    End Sub
    Public Function GetTopMost() As Boolean Implements iDriver.GetTopMost
        Log("GetTopMost")
        Return topMost
    End Function
    Public Sub ShowCrossHair(ByVal doShow As Boolean) Implements iDriver.ShowCrossHair
        Log("ShowCrossHair", doShow)
    End Sub
    Public Sub ScreenSetFocus() Implements iDriver.ScreenSetFocus
        Log("ScreenSetFocus")
    End Sub
    Public Sub ShowUserWindow(ByRef hMirror As Short, ByRef vMirror As Short, ByRef Channel0Based As Short) Implements iDriver.ShowUserWindow
        Log("ShowUserWindow", hMirror, vMirror, Channel0Based)
        hMir = hMirror
        vMir = vMirror
    End Sub
    Public Sub ShowUserMenu() Implements iDriver.ShowUserMenu
        Log("ShowUserMenu")
    End Sub
    Public Sub ShowDiagnostics() Implements iDriver.ShowDiagnostics
        Log("ShowDiagnostics")
    End Sub
    Public Sub ShowAlign() Implements iDriver.ShowAlign
        Log("ShowAlign")
    End Sub
    Public Sub ShowTarget(ByVal HorPos As Short, ByVal vertPos As Short) Implements iDriver.ShowTarget
        Log("ShowTarget", HorPos, vertPos)
        tx = HorPos
        ty = vertPos
    End Sub
    Public Sub RestoreOriginalView() Implements iDriver.RestoreOriginalView
        Log("RestoreOriginalView")
    End Sub
    Public Sub SaveScreen(ByRef filename As String, ByRef barnum As String) Implements iDriver.SaveScreen
        Log("SaveScreen", filename, barnum)
    End Sub

    Public Sub PrepareForOCR(ByVal hMirror As Short, ByVal vMirror As Short, ByVal OCRChannel0Based As Short) Implements iDriver.PrepareForOCR
        Log("PrepareForOCR", hMirror, vMirror, OCRChannel0Based)
        hMir = hMirror
        vMir = vMirror
    End Sub
    Public Sub ShowOCR(ByRef VideoChan As Short) Implements iDriver.ShowOCR
        Log("ShowOCR", VideoChan)
    End Sub
    Public Sub SetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer) Implements iDriver.SetOCRRegion
        Log("SetOCRRegion", X1, Y1, x2, y2)
        region = {X1, Y1, x2, y2}
    End Sub
    Public Sub GetOCRRegion(ByRef X1 As Integer, ByRef Y1 As Integer, ByRef X2 As Integer, ByRef Y2 As Integer) Implements iDriver.GetOCRRegion
        Log("GetOCRRegion")
        X1 = region(0) : Y1 = region(1) : X2 = region(2) : Y2 = region(3)
    End Sub
    Public Sub SetOCRStringSize(ByVal data As Short) Implements iDriver.SetOCRStringSize
        Log("SetOCRStringSize", data)
        stringSize = data
    End Sub
    Public Function OCRStringSize() As Short Implements iDriver.OCRStringSize
        Log("OCRStringSize")
        Return stringSize
    End Function
    Public Function MaxOCRStringSize() As Short Implements iDriver.MaxOCRStringSize
        Log("MaxOCRStringSize")
        Return MaxChars
    End Function
    Public Function SetConstraint(ByVal Index As Short, ByVal value As String) As Short Implements iDriver.SetConstraint
        Log("SetConstraint", Index, value)
        constraints(Index) = value
        Return 0
    End Function
    Public Function SortedCharList() As String Implements iDriver.SortedCharList
        Log("SortedCharList")
        Return New String(constraints.Values.SelectMany(Function(v) v).Distinct().OrderBy(Function(c) c).ToArray())
    End Function
    ' With no camera, each position reads the first character that its constraint allows.
    Public Sub ReadString(ByRef ResultString As String, ByRef score As Double) Implements iDriver.ReadString
        Log("ReadString")
        ReadChars(ResultString, score)
    End Sub
    Private Sub ReadChars(ByRef ResultString As String, ByRef score As Double)
        ResultString = ""
        For i As Short = 1 To stringSize
            ResultString &= If(constraints.ContainsKey(i) AndAlso constraints(i) <> "", constraints(i)(0), "?"c)
        Next
        score = If(stringSize > 0, CharScores().Average(), 0)
    End Sub
    Public Sub ReadStrings(ByRef ResultString As String, ByRef score As Double, ByRef NumOfStrings As String) Implements iDriver.ReadStrings
        Log("ReadStrings")
        ReadChars(ResultString, score)
        NumOfStrings = "1"
    End Sub
    Public Sub GetPerCharScore(ByRef ScoreAr() As Double) Implements iDriver.GetPerCharScore
        Log("GetPerCharScore")
        ScoreAr = CharScores()
    End Sub
    ' A position scores 1 where a constraint tells what it holds, else 0.
    Private Function CharScores() As Double()
        Return Enumerable.Range(1, stringSize).Select(Function(i) If(constraints.ContainsKey(CShort(i)), 1.0, 0.0)).ToArray()
    End Function
    Public Function OCRFirstCharXPos() As Single Implements iDriver.OCRFirstCharXPos
        Log("OCRFirstCharXPos")
        Return region(0)
    End Function
    Public Sub SetOCRFont(ByVal FontFileName As String) Implements iDriver.SetOCRFont
        Log("SetOCRFont", FontFileName)
        fontFile = FontFileName
    End Sub
    Public Function GetOCRFontFile() As String Implements iDriver.GetOCRFontFile
        Log("GetOCRFontFile")
        Return fontFile
    End Function

    Public Sub PrepareForModel(ByRef ModelChannel As Short) Implements iDriver.PrepareForModel
        Log("PrepareForModel", ModelChannel)
    End Sub
    Public Sub LoadModel(ByVal data As String) Implements iDriver.LoadModel
        Log("LoadModel", data)
        models.Add(data)
    End Sub
    Public Function ReadModel() As Boolean Implements iDriver.ReadModel
        Log("ReadModel")
        Return models.Count > 0
    End Function
    Public Function TotalModels() As Short Implements iDriver.TotalModels
        Log("TotalModels")
        Return CShort(models.Count)
    End Function
    Public Sub CopyImage(ByVal ImageID As Short, ByVal ModelID As Short) Implements iDriver.CopyImage
        Log("CopyImage", ImageID, ModelID)
        Do While models.Count < ModelID
            models.Add("")
        Loop
        models(ModelID - 1) = "image " & ImageID
    End Sub
    ' The model is found at the target when it has been loaded or copied.
    Public Function FindShift(ByRef ModelNum As Short, ByRef CrudeXPxl As Double, ByRef CrudeYPxl As Double, ByRef SearchVector As Short) As Boolean Implements iDriver.FindShift
        Log("FindShift", ModelNum, CrudeXPxl, CrudeYPxl, SearchVector)
        Dim found As Boolean = ModelNum >= 1 AndAlso ModelNum <= models.Count
        lastScore = If(found, 1, 0)
        CrudeXPxl = If(found, tx, 0)
        CrudeYPxl = If(found, ty, 0)
        Return found
    End Function
    Public Sub FindShiftSearchRegion(ByRef X1 As Short, ByRef Y1 As Short, ByRef X2 As Short, ByRef Y2 As Short, ByRef TargetX As Single, ByRef TargetY As Single, ByRef MaxShift As Single) Implements iDriver.FindShiftSearchRegion
        Log("FindShiftSearchRegion", X1, Y1, X2, Y2, TargetX, TargetY, MaxShift)
        TargetX = (X1 + X2) / 2.0F
        TargetY = (Y1 + Y2) / 2.0F
        MaxShift = Math.Min(MaxShift, Math.Max(X2 - X1, Y2 - Y1))
    End Sub
    Public Function LastOPAScore() As Double Implements iDriver.LastOPAScore
        Log("LastOPAScore")
        Return lastScore
    End Function

    Public Sub PrepareForED(ByRef EdgeChannel As Short, ByRef hMirror As Short) Implements iDriver.PrepareForED
        Log("PrepareForED", EdgeChannel, hMirror)
        hMir = hMirror
    End Sub
    Public Sub InitializeED(ByRef MarkerFile As String) Implements iDriver.InitializeED
        Log("InitializeED", MarkerFile)
        Me.markerFile = MarkerFile
    End Sub
    ' The edge is the target's side: its X, found once a marker is set.
    Public Function EdgeDetect(ByRef score As Double) As Integer Implements iDriver.EdgeDetect
        Log("EdgeDetect")
        score = If(markerFile <> "", 1, 0)
        Return If(markerFile <> "", CInt(tx), -1)
    End Function
    ' The edge is the target's X (or Y) when it lies inside the region, else none.
    Public Function EdgeDetect2(ByRef hornotVert As Boolean, ByRef roi() As Integer, ByRef posScan As Boolean, ByRef threshPercent As Single, ByRef score As Single) As Integer Implements iDriver.EdgeDetect2
        Log("EdgeDetect2", hornotVert, roi, posScan, threshPercent)
        Dim edge As Single = If(hornotVert, tx, ty)
        Dim lo As Integer = If(hornotVert, roi(0), roi(1)), hi As Integer = If(hornotVert, roi(2), roi(3))
        Dim inside As Boolean = edge >= lo AndAlso edge <= hi
        score = If(inside, threshPercent, 0)
        Return If(inside, CInt(edge), -1)
    End Function

    ' The one blob is the target: found when it lies within MaxDistance of the given position.
    Public Function FindBlobs(ByVal MaxDistance As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean Implements iDriver.FindBlobs
        Log("FindBlobs", MaxDistance, xPos, YPos)
        Return BlobWithin(MaxDistance, xPos, YPos)
    End Function
    Private Function BlobWithin(ByVal MaxDistance As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean
        Dim found As Boolean = Math.Sqrt((tx - xPos) ^ 2 + (ty - YPos) ^ 2) <= MaxDistance
        xPos = tx
        YPos = ty
        Return found
    End Function
    Public Function FindBlobs2(ByRef method As Short, ByVal signedMaxOffset As Double, ByRef xPos As Double, ByRef YPos As Double) As Boolean Implements iDriver.FindBlobs2
        Log("FindBlobs2", method, signedMaxOffset, xPos, YPos)
        Return BlobWithin(Math.Abs(signedMaxOffset), xPos, YPos)
    End Function
    ' The best focus lies in the middle of the swept amplitude.
    Public Function FindFocus(ByRef Amplitude As Short) As Integer Implements iDriver.FindFocus
        Log("FindFocus", Amplitude)
        Return Amplitude \ 2
    End Function

    Public Function GrabDirection(ByVal ch As Byte, ByVal YnotX As Boolean) As Byte Implements iDriver.GrabDirection
        Log("GrabDirection", ch, YnotX)
        Return CByte(If(If(YnotX, vMir, hMir) <> 0, 1, 0))
    End Function
    ' Video channel n is lit by the tester's LED n + 2, the first LED whose name it sends.
    Public Function LEDNumbyVidChan(ByVal vidchannum As Byte) As Byte Implements iDriver.LEDNumbyVidChan
        Log("LEDNumbyVidChan", vidchannum)
        Return CByte(vidchannum + 2)
    End Function
    Public Sub LEDNamesChanged(ByVal nm() As String) Implements iDriver.LEDNamesChanged
        Log("LEDNamesChanged", CObj(nm))
        ledNames = nm
    End Sub
    Public Sub LEDPowerChanged(ByVal pwr() As Single) Implements iDriver.LEDPowerChanged
        Log("LEDPowerChanged", pwr)
    End Sub
    ' The devices found are the LEDs that the tester named, from index 1.
    Public Sub DetectAllNew(ByRef Devs1Based() As String) Implements iDriver.DetectAllNew
        Log("DetectAllNew")
        Devs1Based = {""}.Concat(ledNames).ToArray()
    End Sub
End Class
