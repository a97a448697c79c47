Imports System.IO
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Messaging

''' <summary>
''' Server channel sink that IpInjectorSinkProvider puts in front of the next sink: it copies the
''' caller's IP address from the transport headers into the call context under "ClientIPAddress",
''' then hands the message on.
''' </summary>
Class IpInjectorSink
    Implements IServerChannelSink

    ''' <summary>
    ''' Every message this sink handles is forwarded here; it must not be Nothing, since
    ''' ProcessMessage calls it without a check.
    ''' </summary>
    Private ReadOnly _nextSink As IServerChannelSink

    Public Sub New(ByVal nextSink As IServerChannelSink)
        _nextSink = nextSink
    End Sub

    Public ReadOnly Property Properties() As IDictionary Implements IChannelSinkBase.Properties
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property NextChannelSink() As IServerChannelSink Implements IServerChannelSink.NextChannelSink
        Get
            Return _nextSink
        End Get
    End Property

    Public Function ProcessMessage(ByVal sinkStack As IServerChannelSinkStack, ByVal requestMsg As IMessage, ByVal requestHeaders As ITransportHeaders, ByVal requestStream As Stream, ByRef responseMsg As IMessage, ByRef responseHeaders As ITransportHeaders, ByRef responseStream As Stream) As ServerProcessing Implements IServerChannelSink.ProcessMessage
        ' With no headers the call context is left untouched and the message is still forwarded.
        If requestHeaders IsNot Nothing Then
            ' Whatever the headers hold under the IP address key is stored as is, with no parsing
            ' or check.
            CallContext.SetData("ClientIPAddress", requestHeaders(CommonTransportKeys.IPAddress))
        End If
        ' Setting the entry before forwarding lets sinks and code further down this call read it
        ' with CallContext.GetData("ClientIPAddress"); the ByRef response values are filled by the
        ' next sink and passed back through.
        Return _nextSink.ProcessMessage(sinkStack, requestMsg, requestHeaders, requestStream, responseMsg, responseHeaders, responseStream)
    End Function

    Public Sub AsyncProcessResponse(ByVal sinkStack As IServerResponseChannelSinkStack, ByVal state As Object, ByVal msg As IMessage, ByVal headers As ITransportHeaders, ByVal stream As Stream) Implements IServerChannelSink.AsyncProcessResponse
        ' ProcessMessage never pushes this sink onto the sink stack, so no asynchronous response
        ' is routed back to it.
        Throw New NotSupportedException()
    End Sub

    Public Function GetResponseStream(ByVal sinkStack As IServerResponseChannelSinkStack, ByVal state As Object, ByVal msg As IMessage, ByVal headers As ITransportHeaders) As Stream Implements IServerChannelSink.GetResponseStream
        ' Nothing tells the channel this sink supplies no response stream of its own.
        Return Nothing
    End Function
End Class
