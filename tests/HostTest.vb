Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

' The stand-in host listens on one fixed port: no test runs beside another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test connects a clsHOption as the tester program does, and ends with Terminate.
''' </summary>
Public MustInherit Class HostTest
    Implements IDisposable

    Public Shared ReadOnly HostPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VDM10Host.exe")
    Protected opt As Object = Connect()

    Protected Shared Function Connect() As Object
        Dim o As Object = CreateObject("VDM10Client.clsHOption")
        o.Initialize3(HostPath, Nothing)
        Return o
    End Function

    ' The stand-in ends half a second after Terminate: the next test must not reach it before.
    Public Sub Dispose() Implements IDisposable.Dispose
        opt.Terminate()
        Thread.Sleep(1000)
    End Sub

    ' The host's notices arrive on another thread, or through this one's message loop.
    Protected Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(5)
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub
End Class

Public Class Notifier
    Public Count As Integer
    Public Sub NotifyOptionsUpdated()
        Interlocked.Increment(Count)
    End Sub
End Class

Public Class Tester
    Public Reads As New List(Of String)
    Public Function LEDName(ByVal i As Integer) As String
        Reads.Add("name" & i)
        Return "LED" & i
    End Function
    Public Function LEDIntensity(ByVal i As Integer) As Single
        Reads.Add("power" & i)
        Return i
    End Function
End Class
