''' <summary>
''' The live feeds beside the betting API: the tennis scores of the exchange's scores service and
''' the tracking data of races.
''' </summary>
Partial Public Class exchAPI

    ''' <summary>
    ''' Live tennis scores; Nothing while scores are not in use.
    ''' </summary>
    Public Shared betfairTennisScores As tennisScoresRefresher
    ''' <summary>
    ''' Tracking data (positions, speeds) of races and the courses it covers.
    ''' </summary>
    Public Shared tpdStream As New TPDStream

    ''' <summary>
    ''' Calls one operation of the exchange's scores service (JSON-RPC, beside the betting
    ''' service at apiRPCURL) and returns its decoded result, or Nothing when the call failed.
    ''' </summary>
    Friend Shared Function callScoresOperation(ByVal operation As String, ByVal params As String, ByVal timeout As Integer) As Object
        Dim request As String = "{""jsonrpc"":""2.0"",""method"":""ScoresAPING/v1.0/" & operation & """,""params"":" & params & ",""id"":1}"
        Dim reply As String = postExchangeRequest(Replace(apiRPCURL, "/betting/", "/scores/"), request, timeout, True, False)
        Dim resp As Hashtable = TryCast(JSON.JSON.JsonDecode(reply), Hashtable)
        If IsNothing(resp) OrElse Not resp.ContainsKey("result") Then
            If verboseDiagnostic Then logDiagnostic(Nothing, "Scores " & operation & " failed: " & reply, Nothing)
            Return Nothing
        End If
        Return resp("result")
    End Function

End Class
