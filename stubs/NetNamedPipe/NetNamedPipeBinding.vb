' Stand-in for the named-pipe transport, which Mono's WCF lacks (it has no duplex named-pipe
' channel): the same WCF duplex channel, carried over loopback TCP. Built off Windows only, where
' "New NetNamedPipeBinding" in namespace VDM10Client binds to this class before System.ServiceModel's.
Imports System.Net.Sockets
Imports System.ServiceModel
Imports System.ServiceModel.Channels

Public Class NetNamedPipeBinding
    Inherits NetTcpBinding

    ' The one loopback port that every net.pipe://localhost/<path> travels through.
    Friend Const Port As Integer = 8731

    Public Sub New()
        MyBase.New(SecurityMode.None)
    End Sub

    Public Overrides ReadOnly Property Scheme As String
        Get
            Return "net.pipe"
        End Get
    End Property

    Public Overrides Function CreateBindingElements() As BindingElementCollection
        Dim elements As BindingElementCollection = MyBase.CreateBindingElements()
        Dim tcp As TcpTransportBindingElement = elements.Find(Of TcpTransportBindingElement)()
        elements(elements.IndexOf(tcp)) = New PipeOverTcpElement(tcp)
        Return elements
    End Function

    Friend Shared Function ToTcp(ByVal pipe As Uri) As Uri
        Return New UriBuilder("net.tcp", "localhost", Port, pipe.AbsolutePath).Uri
    End Function
End Class

Friend Class PipeOverTcpElement
    Inherits TcpTransportBindingElement

    Public Sub New(ByVal tcp As TcpTransportBindingElement)
        MyBase.New(tcp)
    End Sub

    Public Overrides Function Clone() As BindingElement
        Return New PipeOverTcpElement(Me)
    End Function

    Public Overrides Function BuildChannelFactory(Of TChannel)(ByVal context As BindingContext) As IChannelFactory(Of TChannel)
        Return New PipeOverTcpFactory(Of TChannel)(MyBase.BuildChannelFactory(Of TChannel)(context))
    End Function

    Public Overrides Function BuildChannelListener(Of TChannel As {Class, IChannel})(ByVal context As BindingContext) As IChannelListener(Of TChannel)
        context.ListenUriBaseAddress = NetNamedPipeBinding.ToTcp(context.ListenUriBaseAddress)
        Return MyBase.BuildChannelListener(Of TChannel)(context)
    End Function
End Class

''' <summary>
''' Sends each channel via the TCP port; the address stays as sent. As a pipe does, it raises
''' EndpointNotFoundException when nothing listens.
''' </summary>
Friend Class PipeOverTcpFactory(Of TChannel)
    Inherits ChannelFactoryBase(Of TChannel)

    Private ReadOnly inner As IChannelFactory(Of TChannel)

    Public Sub New(ByVal inner As IChannelFactory(Of TChannel))
        Me.inner = inner
    End Sub

    Protected Overrides Function OnCreateChannel(ByVal address As EndpointAddress, ByVal via As Uri) As TChannel
        Try
            Using probe As New TcpClient("localhost", NetNamedPipeBinding.Port)
            End Using
        Catch ex As SocketException
            Throw New EndpointNotFoundException("Nothing listens at " & via.ToString(), ex)
        End Try
        Return inner.CreateChannel(address, NetNamedPipeBinding.ToTcp(via))
    End Function

    Protected Overrides Sub OnOpen(ByVal timeout As TimeSpan)
        inner.Open(timeout)
    End Sub

    Protected Overrides Function OnBeginOpen(ByVal timeout As TimeSpan, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Return inner.BeginOpen(timeout, callback, state)
    End Function

    Protected Overrides Sub OnEndOpen(ByVal result As IAsyncResult)
        inner.EndOpen(result)
    End Sub
End Class
