' Does the tester program's part: creates the option as a COM host does and drives it late-bound.
Module Program
    Sub Main(ByVal args() As String)
        ' With no argument, the host is looked for as VDM10Host.exe in this program's own folder.
        Dim hostPath As String = If(args.Length > 0, args(0), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VDM10Host.exe"))
        ' Created by ProgID and held as Object, so every member call below is bound by name at run
        ' time, and a misspelt member fails only when that line runs.
        Dim opt As Object = CreateObject("VDM10Client.clsHOption")
        opt.Initialize3(hostPath, Nothing)
        Console.WriteLine("Status: " & opt.Status)
        opt.TesterPtr = New Tester
        opt.AddNotifier(New Notifier)

        Dim descr As String = ""
        ' descr must be a variable, because a late-bound ByRef argument is copied back only into a
        ' variable, and CheckHealth writes its description there.
        Dim code As Short = opt.CheckHealth(descr, 0)
        Console.WriteLine("CheckHealth: " & code & " " & descr)

        opt.SetupOpenClose(True)
        opt.SetupOpenClose(False)

        opt.SetOCRRegion(10, 20, 110, 60)
        Dim x1, y1, x2, y2 As Integer
        opt.GetOCRRegion(x1, y1, x2, y2)
        Console.WriteLine("OCR region: " & x1 & "," & y1 & " - " & x2 & "," & y2)
        Dim text As String = "", score As Double
        opt.ReadString(text, score)
        Console.WriteLine("ReadString: " & text & " score " & score)

        opt.TesterPtr = Nothing
        opt.Terminate()
    End Sub
End Module

''' <summary>
''' Answers LED queries by index: for example, LED 3 is named "LED3" and has intensity 30.
''' </summary>
Public Class Tester
    Public Function LEDName(ByVal i As Integer) As String
        Return "LED" & i
    End Function
    Public Function LEDIntensity(ByVal i As Integer) As Single
        Return 10 * i
    End Function
End Class

''' <summary>
''' myCallBack calls NotifyOptionsUpdated by name on each object in its NT list, so this method must
''' keep that name and take no parameters.
''' </summary>
Public Class Notifier
    Public Sub NotifyOptionsUpdated()
        Console.WriteLine("Notifier: options updated")
    End Sub
End Class
