Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ConnectTests
    Public Shared ReadOnly HostPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VDM10Host.exe")

    <Fact>
    Public Sub Initialize3StartsTheHostAndReportsReady()
        Dim opt As Object = CreateObject("VDM10Client.clsHOption")
        opt.Initialize3(HostPath, Nothing)
        Assert.Equal(-1S, opt.Status)
        opt.Terminate()
    End Sub
End Class
