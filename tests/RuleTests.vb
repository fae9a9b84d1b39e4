Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The rules that those features rest on.
''' </summary>
Public Class RuleTests
    Inherits HostTest

    <Fact>
    Public Sub CheckHealthRefreshesTheCachedScreen()
        ' The second client keeps its own Screen value, so setting it through opt leaves other's
        ' copy False until other calls CheckHealth.
        Dim other As Object = Connect()
        opt.Screen = True
        Assert.False(other.Screen)
        Dim descr As String = ""
        other.CheckHealth(descr, 0)
        Assert.True(other.Screen)
    End Sub

    <Fact>
    Public Sub NotifiersAreKeptOnceAndRemoved()
        Dim n As New Notifier, witness As New Notifier
        opt.AddNotifier(n)
        ' Adding n twice must still give it a single call per event, as the count of 1 below
        ' checks.
        opt.AddNotifier(n)
        opt.AddNotifier(witness)
        opt.SetupOpenClose(False)
        ' Waiting on witness shows when the event has been delivered before n's count is checked.
        WaitFor(Function() witness.Count = 1)
        Assert.Equal(1, n.Count)
        ' After removal n stays at 1 while witness reaches 2.
        opt.RemoveNotifier(n)
        opt.SetupOpenClose(False)
        WaitFor(Function() witness.Count = 2)
        Assert.Equal(1, n.Count)
    End Sub

    <Fact>
    Public Sub TerminateEndsTheHostAndClearsNotifiers()
        Dim n As New Notifier
        opt.AddNotifier(n)
        opt.SetOCRFont("a.fnt")
        opt.Terminate()
        ' The pause gives Terminate time to finish before Initialize3 starts the host again.
        Threading.Thread.Sleep(1000)
        opt.Initialize3(HostPath, Nothing)
        ' After the restart, Status must read -1 and the OCR font set before Terminate must be
        ' cleared.
        Assert.Equal(-1S, CShort(opt.Status))
        Assert.Equal("", opt.GetOCRFontFile())
        Dim witness As New Notifier
        opt.AddNotifier(witness)
        opt.SetupOpenClose(False)
        WaitFor(Function() witness.Count = 1)
        ' n registered before Terminate received nothing, so Terminate dropped it.
        Assert.Equal(0, n.Count)
    End Sub
End Class

Public Class ErrorTests
    <Fact>
    Public Sub Initialize3ShowsAMissingHostInAMessageBox()
        Dim prompt As String = Nothing, title As String = Nothing
        ' A Windows Forms timer ticks on the message loop that the modal box pumps, so it can
        ' close the box while Initialize3 is blocked.
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms
                        title = box.Text
                        ' The prompt is read through reflection from a non-public msgbox_text
                        ' field on the form.
                        prompt = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                    Next
                    ' Until the box opens, each tick finds no form and retries 200 ms later.
                    If title IsNot Nothing Then
                        closer.Stop()
                        Application.OpenForms(0).Close()
                    End If
                End Sub
            closer.Start()
            ' The call is late-bound through the ProgID and returns only after the timer closes
            ' the box.
            CreateObject("VDM10Client.clsHOption").Initialize3("no-such-host.exe", Nothing)
        End Using
        Assert.StartsWith("[Initialize3] ", prompt)
        Assert.Equal("System", title)
    End Sub
End Class
