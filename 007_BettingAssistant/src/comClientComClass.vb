Imports System.IO.Pipes
Imports System.IO
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.Reflection
Imports System.Threading
Imports System.Runtime.Remoting.Messaging
Imports System.Data.Odbc

''' <summary>
''' Serves one request pipe connection: each incoming line is a JSON command naming a public method
''' on comServer, which is called by reflection and answered with one JSON line on the same pipe.
''' </summary>
Public Class ComClientComClass

#Region "Event Subscriptions"

    ''' <summary>
    ''' Signalled only when the connection ends, after "shutdown" has been queued in msgQueue.
    ''' </summary>
    Private msgReady As New ManualResetEvent(False)
    Private msgQueue As New ArrayList
    Private msqQueueSync As New Object

#End Region

#Region "Globals"

    Private bf As New BetfairAPI(True)
    Private exchAPI As New exchAPI
    Private outPipeClient As NamedPipeClientStream
    ''' <summary>
    ''' Object whose public methods the client may call by name.
    ''' </summary>
    Private comServer As Object

#End Region
    Public Sub New(pipeServerIn As NamedPipeServerStream, thrName As String, server As Object)
        comServer = server
        ' Runs the read loop on the constructing thread, so New does not return until the
        ' connection ends.
        handleConnection(pipeServerIn, thrName)
    End Sub

#Region "General"

    Private Sub handleConnection(pipeServerIn As NamedPipeServerStream, thrName As String)
        Try
            Dim sr As New StreamReader(pipeServerIn)
            Dim sw As New StreamWriter(pipeServerIn)
            Dim temp As String = ""
            'Infinite loop
            While (True)
                ' Each request is one line and every reply is one line; each write is flushed so
                ' the client does not wait on buffered data.
                temp = sr.ReadLine
                If temp = "" Then logDiagnostic(Nothing, String.Format("Empty string received on thread:{0}", thrName))
                logDiagnostic(Nothing, String.Format("Received from client:{0} on thread:{1}", temp, thrName))
                ' The decoded command is expected to be a Hashtable holding FunctionName and an
                ' Arguments list; anything else gets a false result.
                Dim cmdHt = JSON.JSON.JsonDecode(temp)
                If Not IsNothing(cmdHt) Then
                    Dim cmd As Hashtable = cmdHt
                    If cmd.ContainsKey("FunctionName") Then
                        CallFunctionByName(CType(cmd("FunctionName"), String), cmd, sw)
                    Else
                        sw.WriteLine("{""result"":""false""}")
                        sw.Flush()
                    End If
                Else
                    sw.WriteLine("{""result"":""false""}")
                    sw.Flush()
                End If
            End While
        Catch e As IOException
            ' This HResult is logged as a broken pipe, which is how the loop ends when the client
            ' disconnects; other I/O errors log the full exception.
            If e.HResult = -2147024664 Then
                logDiagnostic(Nothing, String.Format("Broken pipe. Probably client disconnected on thread:{0}.", thrName))
            Else
                logDiagnostic(Nothing, e.ToString)
            End If
        Catch e As Exception
            logDiagnostic(Nothing, e.ToString)
        End Try

        ' Whatever ended the loop, the pipe is released and the shutdown marker is queued and
        ' signalled.
        If pipeServerIn IsNot Nothing Then pipeServerIn.Dispose()
        msgQueue.Add("shutdown")
        msgReady.Set()
    End Sub

    Public Sub CallFunctionByName(ByVal functionName As String, cmd As Hashtable, ByVal writer As System.IO.StreamWriter)
        Try
            ' Looks up a public method by name on comServer's runtime type; an overloaded name is
            ' ambiguous, throws, and is reported as ERROR_INVOKING_FUNCTION by the outer catch.
            Dim mi As MethodInfo = comServer.GetType().GetMethod(functionName)
            ' Calls that run longer than 15 seconds are answered with ***TIMEOUT***.
            Dim timeOutMs As Integer = 15000
            If mi IsNot Nothing Then
                Dim pi() As ParameterInfo = mi.GetParameters
                Dim numParams As Integer
                If Not IsNothing(pi) Then numParams = pi.Length

                'Get arguments from dictionary.
                Dim args As ArrayList = CType(cmd("Arguments"), ArrayList)
                ' Arguments are matched to the method's parameters by position and converted to
                ' the parameter types below.
                Dim parameters() As Object = args.ToArray
                Dim res As Object
                If parameters.Length > 0 Then
                    For i = 0 To parameters.Length - 1
                        'Transform ArrayList to integer array.
                        If TypeOf parameters(i) Is ArrayList Then
                            Dim a As ArrayList = parameters(i)
                            If a.Count > 0 Then
                                ' Only the first element decides the conversion; a numeric list
                                ' becomes Double(), Byte() or, for any other parameter type,
                                ' Integer().
                                If TypeOf a(0) Is Integer Or TypeOf a(0) Is Double Or TypeOf a(0) Is Byte Then
                                    If pi(i).ParameterType Is GetType(Double()) Then
                                        parameters(i) = arrayListToDouble(a)
                                    ElseIf pi(i).ParameterType Is GetType(Byte()) Then
                                        parameters(i) = arrayListToByte(a)
                                    Else
                                        parameters(i) = arrayListToInteger(a)
                                    End If

                                End If
                                If TypeOf a(0) Is String Then
                                    parameters(i) = arrayListToString(a)
                                End If
                            End If
                        End If

                        'change double parameters to integer.
                        If TypeOf parameters(i) Is Double Then
                            ' CType from Double rounds halves to even, so for an Integer parameter
                            ' 2.5 becomes 2 and 3.5 becomes 4.
                            If pi(i).ParameterType = GetType(Integer) Then
                                parameters(i) = CType(parameters(i), Integer)
                            End If
                            If pi(i).ParameterType = GetType(Byte) Then
                                parameters(i) = CType(parameters(i), Byte)
                            End If
                        End If

                    Next

                    'Extend the number of parameters if not enough supplied.
                    If parameters.Length < numParams Then
                        ' Missing trailing arguments are padded with Nothing, so a three-parameter
                        ' method called with one argument is invoked with (arg, Nothing, Nothing).
                        ReDim Preserve parameters(numParams - 1)
                    End If

                    ' The call runs on a pool task so a hung method cannot hold up the reply;
                    ' exceptions inside it are logged and turned into Nothing.
                    Dim task = System.Threading.Tasks.Task(Of Object).Run(Function()
                                                                               Try
                                                                                   Return mi.Invoke(comServer, parameters)
                                                                               Catch ex As Exception
                                                                                   logDiagnostic(Nothing, ex.ToString)
                                                                                   Return Nothing
                                                                               End Try
                                                                           End Function)
                    If task.Wait(timeOutMs) Then
                        res = task.Result
                    Else
                        ' Wait only stops waiting; after a timeout the task keeps running and its
                        ' result is discarded.
                        res = "***TIMEOUT***"
                    End If
                Else
                    'No parameters supplied so pad them to the expected count and invoke it.
                    ReDim parameters(numParams - 1)
                    ' With no arguments supplied, the array is sized to the parameter count so
                    ' every parameter receives Nothing; a parameterless method gets an empty
                    ' array.
                    Dim task = System.Threading.Tasks.Task(Of Object).Run(Function()
                                                                               Try
                                                                                   Return mi.Invoke(comServer, parameters)
                                                                               Catch ex As Exception
                                                                                   logDiagnostic(Nothing, ex.ToString)
                                                                                   Return Nothing
                                                                               End Try
                                                                           End Function)
                    If task.Wait(timeOutMs) Then
                        res = task.Result
                    Else
                        res = "***TIMEOUT***"
                    End If
                End If

                ' A Nothing result, whether from a caught exception or from a method that returns
                ' nothing, is reported as ERROR_INVOKING_FUNCTION.
                If IsNothing(res) Then res = "ERROR_INVOKING_FUNCTION"
                If TypeOf res Is String Then
                    If res <> "" Then
                        ' Line feeds are swapped for ¬ so a multi-line string cannot break the
                        ' one-line-per-reply framing.
                        res = Replace(res, vbLf, "¬")
                    End If
                End If

                Dim jsonOutStr As String = ""

                Dim oe As Object
                ' These response types are serialized as they are; any other value is wrapped in
                ' callResult so it appears under a result field, like the fixed replies.
                If TypeOf res Is tradedVolumeStruc Or _
                TypeOf res Is UpdateBetsResp Or _
                TypeOf res Is GetAccountFundsResp Or _
                TypeOf res Is marketDepthStruc Or _
                TypeOf res Is BA_COM_Betfair.SelectionMetaData Then
                    oe = res
                Else
                    Dim r As New callResult
                    r.result = res
                    oe = r
                End If

                jsonOutStr = objectToJson(oe)
                writer.WriteLine(jsonOutStr)
                writer.Flush()
            Else
                'Didn't find matching sub so write blank line.
                writer.WriteLine("{""result"":""FUNCTION_NOT_FOUND""}")
                writer.Flush()
            End If
        Catch e As Exception
            ' Any failure, including a failed argument conversion, still sends exactly one reply
            ' line so the client is not left waiting.
            writer.WriteLine("{""result"":""ERROR_INVOKING_FUNCTION""}")
            writer.Flush()
            logDiagnostic(Nothing, String.Format("Error calling function:{0} by name: ", functionName) & e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Converts each element with CInt; a Nothing list gives Nothing, and an element that cannot
    ''' convert throws to the caller's catch.
    ''' </summary>
    Private Function arrayListToInteger(l As ArrayList) As Integer()
        If IsNothing(l) Then Return Nothing
        Dim s() As Object = l.ToArray
        Return (From x In s Select CInt(x)).ToArray
    End Function

    Private Function arrayListToByte(l As ArrayList) As Byte()
        If IsNothing(l) Then Return Nothing
        Dim s() As Object = l.ToArray
        Return (From x In s Select CByte(x)).ToArray
    End Function
    Private Function arrayListToDouble(l As ArrayList) As Double()
        If IsNothing(l) Then Return Nothing
        Dim s() As Object = l.ToArray
        Return (From x In s Select CDbl(x)).ToArray
    End Function
    Private Function arrayListToString(l As ArrayList) As String()
        If IsNothing(l) Then Return Nothing
        Dim s() As Object = l.ToArray
        Return (From x In s Select CStr(x)).ToArray
    End Function

    ''' <summary>
    ''' Wrapper that gives plain return values a result field when serialized.
    ''' </summary>
    Public Structure callResult
        Dim result As Object
    End Structure

#End Region

End Class
