''' <summary>
''' Receives the host's calls back. NT is the notifier list of clsHOption; Tptr is the tester.
''' </summary>
Public Class myCallBack
    Implements iDriverCallback

    Public NT As List(Of Object)
    Public Tptr As Object
    Public initdoneflag As Boolean

    Public Sub InitDone() Implements iDriverCallback.InitDone
        initdoneflag = True
    End Sub
    Public Sub NotifyOptionsUpdated() Implements iDriverCallback.NotifyOptionsUpdated
        For Each n As Object In NT
            n.NotifyOptionsUpdated()
        Next
    End Sub
End Class
