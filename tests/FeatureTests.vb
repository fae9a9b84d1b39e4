Imports Xunit

''' <summary>
''' One test for each feature of clsHOption, called after Initialize3, against the stand-in host.
''' </summary>
Public Class FeatureTests
    Inherits HostTest

    <Fact>
    Public Sub Initialize3StartsTheHostAndReportsReady()
        ' Status is expected as -1, which is VB True converted to Short.
        Assert.Equal(-1S, CShort(opt.Status))
        Assert.True(opt.GetStatus())
    End Sub

    <Fact>
    Public Sub GetLicensesGivesTheHostsMask()
        ' HostDriver.GetLicenses returns 0 in every case.
        Assert.Equal(0S, CShort(opt.GetLicenses()))
    End Sub

    <Fact>
    Public Sub CheckHealthAndRecoverAnswerWithDescription()
        Dim descr As String = ""
        ' Initialize has set HostDriver's flag, so CheckHealth answers 0 with "Ready". Recover
        ' then overwrites descr with "Recovered".
        Assert.Equal(0S, CShort(opt.CheckHealth(descr, 0)))
        Assert.Equal("Ready", descr)
        Assert.Equal(0S, CShort(opt.Recover(descr)))
        Assert.Equal("Recovered", descr)
    End Sub

    <Fact>
    Public Sub ScreenAndWindowBridges()
        opt.Screen = True
        Assert.True(opt.GetScreen())
        opt.SetScreen(False)
        Assert.False(opt.Screen)
        ' Any nonzero value is expected to read back as -1.
        opt.AlwaysOnTop = 5S
        Assert.Equal(-1S, CShort(opt.AlwaysOnTop))
        opt.AlwaysOnTop = 0S
        Assert.False(opt.GetTopMost())
        opt.CrossHair = 1S
        opt.ShowUserWindow(1S, 0S)
        opt.ShowControlWindow()
        opt.SaveScreen("screen.bmp")
    End Sub

    <Fact>
    Public Sub ClosingSetupNotifiesEachNotifier()
        Dim n As New Notifier
        opt.AddNotifier(n)
        opt.SetupOpenClose(True)
        opt.SetupOpenClose(False)
        ' The notice arrives one-way on another thread, hence the wait. HostDriver sends it only
        ' when DoOpen is False, so exactly one notice arrives.
        WaitFor(Function() n.Count > 0)
        Assert.Equal(1, n.Count)
    End Sub

    <Fact>
    Public Sub OCRRegionSizeAndReading()
        opt.PrepareForOCR(0S, 0S)
        opt.ShowOCR()
        opt.SetOCRRegion(10, 20, 110, 60)
        Dim x1, y1, x2, y2 As Integer
        opt.GetOCRRegion(x1, y1, x2, y2)
        Assert.Equal({10, 20, 110, 60}, {x1, y1, x2, y2})
        Assert.Equal(10.0F, CSng(opt.OCRFirstCharXPos()))
        opt.SetOCRStringSize(3S)
        Assert.Equal(3S, CShort(opt.OCRStringSize()))
        Dim text As String = "", score As Double = -1, count As String = ""
        opt.ReadStrings(text, score, count)
        ' No constraints are set, so each of the 3 positions reads "?". Each per-character score
        ' is 0, so their average prints as "0", and the count is "1".
        Assert.Equal({"???", "0", "1"}, {text, CStr(score), count})
        Dim scores() As Double = Nothing
        opt.GetPerCharScore(scores)
        Assert.Equal(3, scores.Length)
    End Sub

    <Fact>
    Public Sub ConstraintsReachTheHostOnlyWhereAllowed()
        Dim matrix(15, 1) As Object
        For r As Integer = 0 To 15
            matrix(r, 0) = r + 1
            matrix(r, 1) = "X"
        Next
        ' All 16 rows carry an index and "X", yet none of them is expected to reach the host. The
        ' direct SetConstraint then gives its distinct characters sorted, so "CA" becomes "AC".
        opt.UpdateConstraints(matrix)
        Assert.Equal("", opt.SortedCharList())
        opt.SetConstraint(2S, "CA")
        Assert.Equal("AC", opt.SortedCharList())
    End Sub

    <Fact>
    Public Sub OCRFontIsSetAndRead()
        opt.SetOCRFont("a.fnt")
        Assert.Equal("a.fnt", opt.GetOCRFontFile())
        opt.LoadFont("b.fnt")
        Assert.Equal("b.fnt", opt.OCRFontFile())
    End Sub

    <Fact>
    Public Sub ModelsAreLoadedCopiedAndFound()
        opt.PrepareForModel(1S)
        ' LoadModel makes 1 model, and CopyImage(1, 3) pads the list to 3 and fills model 3.
        ' FindShift(3) is therefore in range and returns the target 100, 50 with score 1.
        opt.LoadModel("model")
        opt.CopyImage(1S, 3S)
        Assert.Equal(3S, CShort(opt.TotalModels()))
        Assert.True(opt.ReadModel())
        opt.ShowTarget(100S, 50S)
        Dim x, y As Double
        Assert.True(opt.FindShift(3S, x, y))
        Assert.Equal({100.0, 50.0, 1.0}, {x, y, CDbl(opt.LastOPAScore())})
        Dim tx, ty As Single, maxShift As Single = 640
        ' The region 0,0 to 200,100 centres at 100, 50, and MaxShift becomes the smaller of 640
        ' and the wider side, 200.
        opt.FindShiftSearchRegion(0S, 0S, 200S, 100S, tx, ty, maxShift)
        Assert.Equal({100.0F, 50.0F, 200.0F}, {tx, ty, maxShift})
    End Sub

    <Fact>
    Public Sub EdgesAreDetected()
        opt.PrepareForED(1S, 0S)
        opt.InitializeED("marker.bmp")
        opt.ShowTarget(100S, 50S)
        Dim score As Double
        ' With a marker file set, EdgeDetect gives the target's X, 100. EdgeDetect2 with False
        ' tests the target's Y, 50, against roi(1) to roi(3), which is 0 to 100, so it returns 50
        ' with the 40 threshold as its score.
        Assert.Equal(100, CInt(opt.EdgeDetect(score)))
        Assert.Equal(1.0, score)
        Dim roi() As Integer = {0, 0, 200, 100}, score2 As Single
        Assert.Equal(50, CInt(opt.EdgeDetect2(False, roi, True, 40.0F, score2)))
        Assert.Equal(40.0F, score2)
    End Sub

    <Fact>
    Public Sub BlobsAreFoundWithinTheDistance()
        opt.ShowTarget(30S, 40S)
        Dim x, y As Double
        ' The target at 30, 40 lies 50 from the start 0, 0, which is within 60, and its position
        ' is written back. FindBlobs2 allows only 10, the size of -10, which is less than 50.
        Assert.True(opt.FindBlobs(60.0, x, y))
        Assert.Equal({30.0, 40.0}, {x, y})
        x = 0 : y = 0
        Assert.False(opt.FindBlobs2(0S, -10.0, x, y))
    End Sub

    <Fact>
    Public Sub FocusIsFound()
        Assert.Equal(20, CInt(opt.FindFocus(40S)))
    End Sub

    <Fact>
    Public Sub TesterLEDsReachTheHost()
        Dim t As New Tester
        opt.TesterPtr = t
        Assert.Same(t, opt.TesterPtr)
        Dim expected As New List(Of String)
        For i As Integer = 2 To 11
            expected.AddRange({"name" & i, "power" & i})
        Next
        ' Setting the tester is expected to read the name, then the intensity, for LEDs 2 to 11,
        ' which is 20 reads; clearing it should add none.
        Assert.Equal(expected, t.Reads)
        opt.TesterPtr = Nothing
        Assert.Equal(20, t.Reads.Count)
        Assert.Null(opt.TesterPtr)
        ' Channel 0 maps to 0 + 2. PrepareForOCR's second argument sets the vertical mirror to 1,
        ' which GrabDirection returns when YnotX is True.
        Assert.Equal(2, CInt(opt.LEDNumbyVidChan(0)))
        opt.PrepareForOCR(0S, 1S)
        Assert.Equal(1, CInt(opt.GrabDirection(1, True)))
    End Sub

    <Fact>
    Public Sub DetectAllNewListsTheDevices()
        opt.TesterPtr = New Tester
        Dim devs() As String = Nothing
        opt.DetectAllNew(devs)
        ' The ten names LED2 to LED11 follow an empty entry 0, giving 11 entries with "LED2" at
        ' index 1.
        Assert.Equal(11, devs.Length)
        Assert.Equal("LED2", devs(1))
    End Sub
End Class
