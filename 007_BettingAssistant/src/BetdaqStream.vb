''' <summary>
''' Price stream of the second exchange. exchAPI reads prices from it before it asks the service.
''' It holds the latest compressed price string and traded volume string of each streamed market;
''' the stream's market updates come in through marketUpdated.
''' </summary>
Public Class BetdaqStream

    ''' <summary>
    ''' Raised after a streamed market's prices changed.
    ''' </summary>
    Public Shared Event pricesUpdated(ByVal marketId As Integer)

    ''' <summary>
    ''' Set while a client of the automation interface is connected.
    ''' </summary>
    Public comInterfaceConnected As Boolean

    Private ReadOnly prices As New Hashtable
    Private ReadOnly tradedVolumes As New Hashtable
    Private ReadOnly pricesSync As New Object

    ''' <summary>
    ''' The streamed price string of a market, or "" when the stream does not hold the market.
    ''' resultCode gets the market's streamed traded volume string ("" when there is none).
    ''' </summary>
    Public Function getPricesString(ByVal marketId As Integer, ByRef resultCode As String) As String
        SyncLock pricesSync
            If Not prices.ContainsKey(marketId) Then
                resultCode = ""
                Return ""
            End If
            resultCode = If(CStr(tradedVolumes(marketId)), "")
            Return prices(marketId)
        End SyncLock
    End Function

    ''' <summary>
    ''' Stores a market update of the stream and raises pricesUpdated.
    ''' </summary>
    Public Sub marketUpdated(ByVal marketId As Integer, ByVal pricesString As String, ByVal tradedVolumeString As String)
        SyncLock pricesSync
            prices(marketId) = pricesString
            tradedVolumes(marketId) = tradedVolumeString
        End SyncLock
        RaiseEvent pricesUpdated(marketId)
    End Sub

End Class
