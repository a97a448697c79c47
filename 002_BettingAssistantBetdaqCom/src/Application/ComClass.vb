' Exposes a COM object whose methods forward requests by name to a pipe client chosen by port,
' then turn the delimited text or lists that come back into arrays of price, bet, market-depth and
' traded-volume objects. The constructor puts the instance in a shared list. It then sets up one
' shared daily log listener, reads the port from a config file beside the assembly, and makes sure
' the shared table holds one PipeRequestClient for that port. Every request passes through
' callAPIFunction, which runs the call on a task and gives Nothing after 25 seconds. Messages
' pushed back arrive as JSON through a shared handler. They are decoded, mostly filtered by
' tabIndex, and raised as COM events. Disposing the last instance disposes every pipe client and
' closes the log listener.
Imports System.Collections.Generic
Imports System.IO
Imports System.IO.Pipes
Imports System.Globalization
Imports JSON
Imports Microsoft.VisualBasic.Logging
Imports System.Runtime.InteropServices


Namespace Application
''' <summary>
''' Betting Assistant for Betdaq - external client application
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.ComSourceInterfaces(GetType(baEvents))>
Public Class ComClass
    Implements IDisposable
    ''' <summary>
    ''' Passed as an argument to many server calls and never changed here; the pipe actually used is
    ''' chosen by serverPort, not by this value.
    ''' </summary>
    Private serverIP As String = "127.0.0.1"
    ''' <summary>
    ''' Key into the shared pipeClients table. It is set from the first line of ServerPort.config or
    ''' to "9000", and setIPAddress can change it later.
    ''' </summary>
    Private serverPort As String
    ''' <summary>
    ''' Events are raised from the handlers at the end of the class after eventReceived has decoded
    ''' a pushed message; most of them only fire when the message's tab matches this instance's
    ''' tabIndex.
    ''' </summary>
    Public Event pricesUpdated()
    Public Event betPlaced(ByVal ref As String, selecId As Integer, avgPriceMatched As Double, sizeMatched As Double, resultCode As String, token As String)
    ''' <summary>
    ''' Unlike most events, betsUpdated is raised for every tab; the receiving tab index is passed
    ''' as an argument so the client can filter for itself.
    ''' </summary>
    Public Event betsUpdated(ByRef bets() As Object, ByVal betsCount As Integer, ByVal tabIndex As Integer, ByVal marketId As Integer, ByVal marketName As String, ByVal port As String)
    Public Event getMarketDepthComplete(ByVal marfketDepth As Object, ByVal resultCode As String)
    Public Event getAllTradedVolumeComplete(ByVal tradedVolume As Object, ByVal resultCode As String)
    ''' <summary>
    ''' Raised only through serverSoccerScoresUpdated, which passes its arguments through unchanged
    ''' and applies no tab filter.
    ''' </summary>
    Public Event soccerScoresUpdated(ByVal marketId As Integer, ByVal score As String, scorer As String, ByVal scorePeriod As Integer, ByVal scoreTime As Integer)
    Public Event getBetStatusComplete(ByRef bets() As Object)
    ''' <summary>
    ''' Shared by every instance in the process, keyed by port string with PipeRequestClient values,
    ''' so instances that use the same port share one client.
    ''' </summary>
    Private Shared pipeClients As New Hashtable
    ''' <summary>
    ''' Live instances. Its count gives each new instance its number and tells cleanup when the
    ''' shared clients and log listener can be released.
    ''' </summary>
    Private Shared instances As New List(Of ComClass)
    ''' <summary>
    ''' Read only by getPrices to decide whether non-runner records are kept; the value is local and
    ''' is never sent to the server.
    ''' </summary>
    Private inclNonRunners As Boolean = False
    ''' <summary>
    ''' Captured from the current culture in Init and consulted by getVal on every numeric field
    ''' parsed.
    ''' </summary>
    Private decimalSeparator As String
    ''' <summary>
    ''' Selects the GUI tab that most calls act on and the tab whose pushed events this instance
    ''' raises; a new instance starts at 0.
    ''' </summary>
    Public tabIndex As Integer
    ''' <summary>
    ''' When True, betPlaced is raised for bet results from any tab, not only this instance's tab.
    ''' </summary>
    Public raiseBetPlacedAllTabs As Boolean
    ''' <summary>
    ''' Init only does its work while this flag is False.
    ''' </summary>
    Private initialised As Boolean
    ''' <summary>
    ''' Default exchangeId that getBet and updateBet send when the caller gives none.
    ''' </summary>
    Private Const compileExchange As Byte = 1
    ''' <summary>
    ''' One listener for the whole process: the first instance creates it in createLogFiles and the
    ''' last instance to dispose closes it in cleanup.
    ''' </summary>
    Private Shared objTraceListener As FileLogTraceListener
    ''' <summary>
    ''' The list count right after this instance was added, so the first instance is 1. After a
    ''' disposal the numbers can repeat: with two live instances, disposing the first and creating
    ''' another gives the new one the number 2 again. Used to tag log lines and passed to new pipe
    ''' clients.
    ''' </summary>
    Private thisInstance As Integer
    ''' <summary>
    ''' Set once cleanup has run so later Dispose calls do nothing.
    ''' </summary>
    Private disposed As Boolean
    ''' <summary>
    ''' The order matters. The instance is added before thisInstance is read from the count, and the
    ''' listener exists before the first log line. getServerPort runs before Init because Init uses
    ''' serverPort as the table key.
    ''' </summary>
    Public Sub New()
        instances.Add(Me)
        thisInstance = instances.Count
        createLogFiles()
        getServerPort()
        logDiagnostic(String.Format("New ComClass instance number {0} created.", instances.Count), thisInstance)
        Init()
        ' eventReceived is a shared event of PipeRequestClient, so every live instance receives
        ' every pushed message and does its own tab filtering.
        AddHandler PipeRequestClient.eventReceived, AddressOf eventReceived
        ' Runs cleanup if the host unloads the application domain without the client calling free
        ' or Dispose.
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf OnDomainUnload
    End Sub

    ''' <summary>
    ''' Handler for DomainUnload; it goes through Dispose so that the disposed flag still stops a
    ''' second cleanup.
    ''' </summary>
    Private Sub OnDomainUnload(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the shared log listener only when none exists yet. Any exception is swallowed so that
    ''' a logging problem never stops the constructor, and later Trace writes simply have no file
    ''' target.
    ''' </summary>
    Private Sub createLogFiles()
        Try
            If IsNothing(objTraceListener) Then
                ' The log folder sits under the user's roaming application-data folder and is
                ' created on first use.
                Dim folder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Raldador Software\Betting Assistant for Betdaq\Diagnostic Logs"
                If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
                objTraceListener = New FileLogTraceListener
                objTraceListener.AutoFlush = True
                objTraceListener.Location = LogFileLocation.Custom
                objTraceListener.CustomLocation = folder
                objTraceListener.BaseFileName = "BA_COM_Diagnostic"
                objTraceListener.MaxFileSize = 104857600 ' Set to 100 Mb.
                ' A new file is started each day, and once disk space runs out messages are
                ' dropped instead of raising errors.
                objTraceListener.LogFileCreationSchedule = LogFileCreationScheduleOption.Daily
                objTraceListener.DiskSpaceExhaustedBehavior = DiskSpaceExhaustedOption.DiscardMessages
                Trace.Listeners.Add(objTraceListener)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shared so it can be called with any instance number. It writes one timestamped line and
    ''' times that write, adding a second line when it took over 100 ms. When obj is given it also
    ''' dumps obj's public fields and properties by reflection. Errors are written to the trace, and
    ''' a failure while doing that is ignored.
    ''' </summary>
    Public Shared Sub logDiagnostic(ByVal msg As String, ByVal thisInstance As Integer, Optional ByVal obj As Object = Nothing)
        Try
            Dim stpObj As New Stopwatch
            stpObj.Reset()
            stpObj.Start()
            ' An empty message skips the main line, but the object dump below still runs.
            If msg <> "" Then
                ' Line layout: day, month, year, then hours:minutes:seconds, a colon, the
                ' three-digit millisecond, and the instance number in parentheses before the
                ' message.
                Trace.WriteLine(Format(Now, "ddMMyyyy HH:mm:ss") & ":" & Format(Now.Millisecond, "000") & ":(" & thisInstance & ") " & msg)
            End If
            stpObj.Stop()
            ' The stopwatch covered only the Trace.WriteLine above, so this flags a slow log
            ' target, not slow work by the caller.
            If stpObj.ElapsedMilliseconds > 100 Then
                msg = "Slow log output, ms:" & stpObj.ElapsedMilliseconds & ": " & msg
                Trace.WriteLine(Format(Now, "ddMMyyyy HH:mm:ss") & ":" & Format(Now.Millisecond, "000") & ":(" & thisInstance & ") " & msg)
            End If
            If Not IsNothing(obj) Then
                Dim tp As Type = obj.GetType
                Trace.Write("Object type:" & tp.Name & ",Members: ")
                ' GetMembers with no flags returns only public members, so private fields of obj
                ' are not dumped.
                Dim Members As System.Reflection.MemberInfo() = tp.GetMembers()
                Dim propMembers As System.Reflection.MemberInfo()
                For Each member As System.Reflection.MemberInfo In Members
                    If member.MemberType = Reflection.MemberTypes.Field Then
                        Dim fld As Reflection.FieldInfo = member
                        ' A field value that CStr cannot convert throws. This ends the dump part
                        ' way and the exception text is logged instead.
                        Trace.Write(member.Name & ":" & CStr(fld.GetValue(obj)) & ";")
                    End If
                Next
                Trace.WriteLine("")
                Trace.Write("Object type:" & tp.Name & ",Properties: ")
                ' Members are fetched a second time, now keeping only properties. An indexed
                ' property makes GetValue with Nothing for the index throw, which also ends the
                ' dump.
                propMembers = tp.GetMembers()
                For Each member As System.Reflection.MemberInfo In propMembers
                    If member.MemberType = Reflection.MemberTypes.Property Then
                        Dim prop As Reflection.PropertyInfo = member
                        Trace.Write(member.Name & ":" & CStr(prop.GetValue(obj, Nothing)) & ";")
                    End If
                Next
                Trace.WriteLine("")
            End If
        Catch ex As Exception
            Try
                Trace.WriteLine(ex.ToString)
            Catch ex1 As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Records the culture's decimal separator and makes sure a pipe client exists for the current
    ''' port. When another instance already made one for this port, it is reused and not replaced.
    ''' </summary>
    Private Sub Init()
        Try
            If Not initialised Then
                Dim errStr As String = ""
                decimalSeparator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                If Not pipeClients.ContainsKey(serverPort) Then
                    pipeClients.Add(serverPort, New PipeRequestClient(thisInstance))
                End If
            End If
        Catch ex As Exception
            ' Failures are logged and the instance is left without a client in the table, so
            ' callAPIFunction will then return Nothing for every call.
            logDiagnostic(ex.ToString, thisInstance)
            initialised = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder of this assembly file rather than the host process. CodeBase is a file
    ''' URI, and UnescapeDataString turns escapes such as %20 in its path back into spaces before
    ''' the directory is taken.
    ''' </summary>
    Private Function assemblyDirectory() As String
        Dim builder = New UriBuilder(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)
        Return System.IO.Path.GetDirectoryName(System.Uri.UnescapeDataString(builder.Path))
    End Function

    ''' <summary>
    ''' Central gateway for every server request. It finds the pipe client for the current
    ''' serverPort and runs the named call on a thread-pool task. It waits at most 25 seconds and
    ''' returns the result, or Nothing on timeout, on an exception inside the call, or when no
    ''' client exists for the port. Callers depend on Nothing converting to 0, False or an empty
    ''' value, or they catch the error caused by using it.
    ''' </summary>
    Private Function callAPIFunction(ByVal functionName As String, ParamArray args() As Object) As Object
        Try
            If pipeClients.ContainsKey(serverPort) Then
                Dim res As Object = Nothing
                Dim client As PipeRequestClient = CType(pipeClients(serverPort), PipeRequestClient)
                ' The call runs on a separate task so that the wait below can be limited; on
                ' timeout the task is abandoned and its late result is ignored.
                Dim t = Task(Of Object).Run(Function()
                                                Try
                                                    Return client.callAPIFunction(functionName, args)
                                                Catch e As Exception
                                                    Return Nothing
                                                End Try
                                            End Function)
                ' Wait returns False when 25000 ms pass first; res then stays Nothing.
                If t.Wait(25000) Then res = t.Result
                Return res
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes the port from the first line of ServerPort.config in the assembly folder, or uses
    ''' "9000" when the file is missing or reading it fails.
    ''' </summary>
    Private Sub getServerPort()
        Try
            Dim cnfFileName As String = assemblyDirectory() & "\ServerPort.config"
            If File.Exists(cnfFileName) Then
                ' Uses the legacy VB file number 1; if that number is already open elsewhere in
                ' the process, FileOpen throws and the catch falls back to "9000".
                FileOpen(1, cnfFileName, OpenMode.Input, OpenAccess.Read)
                Try
                    ' The whole first line becomes the port key as read, with no trimming or
                    ' numeric check.
                    serverPort = LineInput(1)
                Finally
                    FileClose(1)
                End Try
            Else
                'File not found, use default values
                serverPort = "9000"
            End If
        Catch ex As Exception
            serverPort = "9000"
        End Try
    End Sub

    'Function to accommodate different decimal separators.  Normally we always need to use "."
    Private Function getVal(ByVal s As String) As Decimal
        ' Val only understands "." as a decimal point, so under a comma culture commas are turned
        ' into points first: "2,5" becomes "2.5" and gives 2.5. Under a "." culture the text goes
        ' to Val as is, and Val stops at the first character it cannot read.
        If decimalSeparator = "." Then
            Return Val(s)
        Else
            s = Replace(s, ",", ".")
            Return Val(s)
        End If
    End Function

    ''' <summary>
    ''' Gives COM callers an explicit release call that runs the same Dispose path.
    ''' </summary>
    Public Sub free()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Changes the port number for the betting server.  The default port is 9000.
    ''' </summary>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <remarks></remarks>
    Public Sub setIPAddress(ByVal ip As String, ByVal port As String)
        ' Only the port matters here: the ip argument is not used and serverIP keeps its value. A
        ' client for a new port is created once and stays in the shared table until the last
        ' instance is disposed.
        Try
            If port <> serverPort Then
                If Not pipeClients.ContainsKey(port) Then
                    pipeClients.Add(port, New PipeRequestClient(thisInstance))
                End If
                ' From here on every call from this instance goes through the new port's client;
                ' other instances still using the old port are unaffected.
                serverPort = port
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns Betdaq user name
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getUserName() As String
        Try
            ' On timeout callAPIFunction gives Nothing, which is returned as is; the catch only
            ' covers a failed conversion to String.
            Return callAPIFunction("getUserName", serverIP)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the saddle cloth number from the horse name.
    ''' </summary>
    ''' <param name="horse"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getSaddleCloth(ByVal horse As String) As Integer
        ' The horse-form response holds one record per runner separated by "~", with fields
        ' separated by "|": name, form, saddle cloth, days since last run, and metadata. For
        ' "A|x|7|14|..." and horse "A" the result is 7. The match on field 0 is an exact string
        ' comparison, and 0 comes back when no record matches or the response is empty.
        Dim resStr As String = callAPIFunction("getHorseForm", tabIndex)
        Dim res() As String = Split(resStr, "~")
        If res.Length <> 0 Then
            For i = 0 To res.Length - 1
                Dim unit() As String = Split(res(i), "|")
                ' At least four fields are needed to read the saddle cloth; records that are
                ' shorter are skipped.
                If unit.Length >= 4 Then
                    If unit(0) = horse Then
                        ' getVal parses the number and Convert.ToInt32 rounds a Decimal to the
                        ' nearest integer, sending halves to the even neighbour.
                        Return Convert.ToInt32(getVal(unit(2)))
                    End If
                End If
            Next
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Sends the workbook and worksheet names and discards whatever the server returns.
    ''' </summary>
    Public Sub processExcelTriggers(ByVal workbookName As String, worksheetName As String)
        callAPIFunction("processExcelTriggers", workbookName, worksheetName)
    End Sub

    ''' <summary>
    ''' Returns the meta data from the runners page for the supplied horse name
    ''' </summary>
    ''' <param name="horse"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMetaData(ByVal horse As String) As selectionMetaData
        ' Uses the same horse-form response as getSaddleCloth but needs exactly five fields,
        ' because field 4 holds the metadata text. When no record qualifies the result is Nothing.
        ' The loop does not stop at a match, so if a name appears twice the last record wins.
        Dim resStr As String = callAPIFunction("getHorseForm", tabIndex)
        Dim mData As selectionMetaData = Nothing
        Dim res() As String = Split(resStr, "~")
        If res.Length <> 0 Then
            For i = 0 To res.Length - 1
                Dim unit() As String = Split(res(i), "|")
                If unit.Length = 5 Then
                    If unit(0) = horse Then
                        mData = New selectionMetaData
                        mData.selection = horse
                        mData.saddleCloth = unit(2)
                        splitMetaData(unit(4), mData)
                    End If
                End If
            Next
        End If
        Return mData
    End Function

    ''' <summary>
    ''' Field 4 is a list of "Label:value" entries separated by "¬"; each known label fills one
    ''' property of mData. The label is trimmed but the value is not, so "Jockey: X" stores " X". A
    ''' value holding a colon is cut at that colon. Unknown labels are ignored. A known label with
    ''' no colon throws on parts(1), which ends parsing but keeps the fields already set.
    ''' </summary>
    Private Sub splitMetaData(ByVal t As String, ByRef mData As selectionMetaData)
        Try
            Dim items() As String = Split(t, "¬")
            Dim parts() As String
            For Each item As String In items
                parts = Split(item, ":")
                Select Case Trim(parts(0))
                    Case "Jockey"
                        mData.jockey = parts(1)
                    Case "Trainer"
                        mData.trainer = parts(1)
                    Case "Owner"
                        mData.owner = parts(1)
                    Case "Age/weight"
                        mData.ageWeight = parts(1)
                    Case "Jockey claim"
                        mData.jockeyClaim = parts(1)
                    Case "Bred"
                        mData.bred = parts(1)
                    Case "Dam"
                        mData.dam = parts(1)
                    Case "Sire"
                        mData.sire = parts(1)
                    Case "DamSire"
                        mData.damSire = parts(1)
                    Case "Colour/Sex"
                        mData.colourSex = parts(1)
                    Case "Form"
                        mData.form = parts(1)
                    Case "Official rating"
                        mData.officialRating = parts(1)
                    Case "Forecast price"
                        mData.forecastPrice = parts(1)
                    Case "Days since last run"
                        mData.daysSinceLastRun = parts(1)
                    Case "Wearing"
                        mData.wearing = parts(1)
                    Case "Stall draw"
                        mData.stallDraw = parts(1)
                End Select
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Retrieves the form from the runners page for the supplied horse name
    ''' </summary>
    ''' <param name="horse"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getHorseForm(ByVal horse As String) As String
        ' Returns field 1 of the first record whose name matches, or "" when none does; needs at
        ' least four fields as in getSaddleCloth.
        Dim resStr As String = callAPIFunction("getHorseForm", tabIndex)
        Dim res() As String = Split(resStr, "~")
        If res.Length <> 0 Then
            For i = 0 To res.Length - 1
                Dim unit() As String = Split(res(i), "|")
                If unit.Length >= 4 Then
                    If unit(0) = horse Then
                        Return unit(1)
                    End If
                End If
            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Retrieves the days since last run from the runners page for the supplied horse name
    ''' </summary>
    ''' <param name="horse"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDaysSinceLastRun(ByVal horse As String) As Integer
        ' Returns field 3 of the first matching record, parsed with getVal; text that is not a
        ' number reads as 0, as does a horse that is not found.
        Dim resStr As String = callAPIFunction("getHorseForm", tabIndex)
        Dim res() As String = Split(resStr, "~")
        If res.Length <> 0 Then
            For i = 0 To res.Length - 1
                Dim unit() As String = Split(res(i), "|")
                If unit.Length >= 4 Then
                    If unit(0) = horse Then
                        Return Convert.ToInt32(getVal(unit(3)))
                    End If
                End If
            Next
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns an array of sports.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getSports() As Object()
        ' The server result is expected to be a list of "name|id" strings, and each becomes a
        ' BfSport. An empty list and a failed call both give a one-element array holding Nothing,
        ' so callers see the same shape either way.
        Try
            Dim res As Object = callAPIFunction("getSports", serverIP)
            Dim sports(0) As Object
            Dim index As Integer = -1
            Dim unit() As String
            sports(0) = Nothing
            For Each sportStr As String In res
                index += 1
                ' index starts at -1, so the first item overwrites the placeholder slot 0 and each
                ' further item grows the array by one.
                ReDim Preserve sports(index)
                unit = Split(sportStr, "|")
                ' A missing or non-numeric id throws, and the catch then discards every sport
                ' already parsed.
                sports(index) = New BfSport(unit(0), CInt(unit(1)))
            Next
            Return sports
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Dim sports(0) As Object
            Return sports
        End Try
    End Function

    ''' <summary>
    ''' Returns an array of the events below the given event.
    ''' </summary>
    ''' <param name="eventId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getEvents(ByVal eventId As Double) As Object()
        Try
            ' Each "|" record maps field 1, field 2 as Long, field 3 as Date, field 4 as Integer,
            ' field 0, field 5 and field 6 in that order onto the BfEvent constructor. A seventh
            ' field is optional and "" is used when it is missing. CDate reads the date text with
            ' the current culture. On any failure a single BfEvent with empty and zero values is
            ' returned rather than Nothing.
            Dim res As Object = callAPIFunction("getEvents", eventId, serverIP)
            Dim events(0) As Object
            Dim index As Integer = -1
            Dim unit() As String
            events(0) = Nothing
            For Each eventStr As String In res
                index += 1
                ReDim Preserve events(index)
                unit = Split(eventStr, "|")
                If unit.Length >= 7 Then
                    events(index) = New BfEvent(unit(1), CLng(unit(2)), CDate(unit(3)), CInt(unit(4)), unit(0), unit(5), unit(6))
                Else
                    events(index) = New BfEvent(unit(1), CLng(unit(2)), CDate(unit(3)), CInt(unit(4)), unit(0), unit(5), "")
                End If
            Next
            Return events
        Catch ex As Exception
            Dim events(0) As Object
            events(0) = New BfEvent("", 0, Date.MinValue, 0, 0, "", "")
            Return events
        End Try
    End Function

    ''' <summary>
    ''' Selects and opens the given market.  Returns a string containing the result of the call.
    ''' </summary>
    ''' <param name="eventId"></param>
    ''' <param name="exchangeId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function openMarket(ByVal eventId As Integer, ByVal exchangeId As Integer) As String
        ' Passes this instance's tabIndex so the market opens on its own tab; the server's result
        ' text is returned as is.
        Dim resStr As String = callAPIFunction("openMarket", eventId, exchangeId, serverIP, tabIndex)
        Return resStr
    End Function


    ''' <summary>
    ''' Returns a string array containing the prices and stakes to lay the field at the supplied odds and stake.
    ''' </summary>
    ''' <param name="ODDS"></param>
    ''' <param name="STAKE"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function layField(ByVal odds As Double, ByVal stake As Double) As String()
        ' The result must be an ArrayList; it is copied into a String array. Nothing, or another
        ' type, throws on use and gives a one-element array holding Nothing.
        Try
            Dim al As ArrayList = callAPIFunction("layField", odds, stake, serverIP, tabIndex)
            Return al.ToArray(GetType(String))
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Dim res(0) As String
            Return res
        End Try
    End Function

    ''' <summary>
    ''' Returns a string array containing the prices and stakes to back the field at the supplied odds and stake.
    ''' </summary>
    ''' <param name="ODDS"></param>
    ''' <param name="STAKE"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function backField(ByVal odds As Double, ByVal stake As Double) As String()
        ' Same shape and failure handling as layField, for backing instead of laying.
        Try
            Dim al As ArrayList = callAPIFunction("backField", odds, stake, serverIP, tabIndex)
            Return al.ToArray(GetType(String))
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Dim res(0) As String
            Return res
        End Try
    End Function

    ''' <summary>
    ''' Places a single bet.  See placeBets() function below.
    ''' </summary>
    ''' <param name="selecId"></param>
    ''' <param name="betType"></param>
    ''' <param name="odds"></param>
    ''' <param name="stake"></param>
    ''' <param name="waitForResult"></param>
    ''' <param name="token"></param>
    ''' <param name="fillKillDelay"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function placeBet(ByVal selecId As Integer, ByVal betType As String, ByVal odds As Double,
                              ByVal stake As Double, Optional ByVal waitForResult As Boolean = True,
                              Optional ByVal token As String = "", Optional ByVal fillKillDelay As Double = -1, Optional ByVal keepBetType As Byte = 3) As String
        ' Sends one bet through the server's placeBets call using one-element arrays and returns
        ' the first entry of the result list. Any failure, including a Nothing result that cannot
        ' be indexed, gives "".
        Try
            Dim keepBetTypeArray(0) As Byte
            ' keepBetType 3 is treated as "not given" and sends Nothing instead of an array, the
            ' same as the default placeBets sends.
            If keepBetType = 3 Then
                keepBetTypeArray = Nothing
            Else
                keepBetTypeArray(0) = keepBetType
            End If
            ' This goes straight to the server, not through placeBets below, so the token is sent
            ' exactly as given, including "".
            Return callAPIFunction("placeBets", New Integer() {selecId}, New String() {betType},
                                      New Double() {odds}, New Double() {stake}, serverIP, tabIndex, waitForResult,
                                      New String() {token}, fillKillDelay, keepBetTypeArray)(0)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Places bets on the current market.  The selecId value MUST be the Betdaq selection Id.  This may be obtained
    ''' from the price array.  If the "waitForResult" argument is set to True, the function will not return until the
    ''' transaction has completed.  If it is set to False, the function returns immediately and the result is
    ''' reported by the betPlaced event.
    ''' </summary>
    ''' <param name="selecId"></param>
    ''' <param name="betType"></param>
    ''' <param name="odds"></param>
    ''' <param name="stake"></param>
    ''' <param name="waitForResult"></param>
    ''' <param name="fillKillDelay"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function placeBets(ByVal selecId() As Integer, ByVal betType() As String, ByVal odds() As Double,
                              ByVal stake() As Double, Optional ByVal waitForResult As Boolean = True,
                              Optional ByVal token() As String = Nothing, Optional ByVal fillKillDelay As Double = -1, Optional ByVal keepBetType() As Byte = Nothing) As String()
        ' The argument arrays run in parallel by index, one entry per bet. Only the tokens get a
        ' default here; the other arrays are sent as given without any length check.
        Try
            If IsNothing(token) Then
                ' With three selections and no tokens this builds {"", "", ""}, keeping the token
                ' array the same length as selecId.
                ReDim token(selecId.Length - 1)
                For i = 0 To token.Length - 1
                    token(i) = ""
                Next
            End If
            ' With waitForResult False the server returns straight away and each result later
            ' comes back through the betPlaced event.
            Dim al As ArrayList = callAPIFunction("placeBets", selecId, betType, odds, stake, serverIP, tabIndex, waitForResult, token, fillKillDelay, keepBetType)
            Return al.ToArray(GetType(String))
        Catch ex As Exception
            ' On failure the array has one empty slot per requested bet, so callers can still
            ' index it per bet.
            Dim res(selecId.Length - 1) As String
            Return res
        End Try

    End Function

    ''' <summary>
    ''' Returns an array of price objects for the selections on the current market.  Non runners are only
    ''' included if includeNonRunners is set.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getPrices() As Object()
        ' The response holds one selection per record separated by "|", with a trailing "|", and
        ' 28 fields per record separated by "~". An empty response gives a one-element array
        ' holding Nothing. When every record is filtered out, prceList is still Nothing and
        ' Nothing is returned.
        Try
            Dim res As String = callAPIFunction("getPrices", tabIndex)
            If res <> "" Then
                Dim prices() As String = Split(res, "|")
                Dim unit() As String
                Dim index As Integer = -1
                Dim prceList() As Object = Nothing
                ' Stopping at Length - 2 skips the empty piece after the trailing "|":
                ' "A~...|B~...|" splits into three pieces and two selections are read.
                For i As Integer = 0 To prices.Length - 2
                    unit = Split(prices(i), "~")
                    ' Field 21 is the non-runner flag. "0" is always kept, "1" only when
                    ' includeNonRunners is set, and any other value is skipped.
                    If unit(21) = "0" Or (unit(21) = "1" And inclNonRunners) Then
                        index += 1
                        ReDim Preserve prceList(index)
                        prceList(index) = New Price
                        prceList(index).selection = unit(0)
                        ' Fields 1 to 6 are the back side from third-best to best and fields 7 to
                        ' 12 the lay side from best to third-best, each as an odds and money pair.
                        prceList(index).backOdds3 = getVal(unit(1))
                        prceList(index).backMoney3 = getVal(unit(2))
                        prceList(index).backOdds2 = getVal(unit(3))
                        prceList(index).backMoney2 = getVal(unit(4))
                        prceList(index).backOdds1 = getVal(unit(5))
                        prceList(index).backMoney1 = getVal(unit(6))
                        prceList(index).layOdds1 = getVal(unit(7))
                        prceList(index).layMoney1 = getVal(unit(8))
                        prceList(index).layOdds2 = getVal(unit(9))
                        prceList(index).layMoney2 = getVal(unit(10))
                        prceList(index).layOdds3 = getVal(unit(11))
                        prceList(index).layMoney3 = getVal(unit(12))
                        prceList(index).liability = getVal(unit(13))
                        prceList(index).reductionFactor = getVal(unit(14))
                        prceList(index).lastMatched = getVal(unit(15))
                        prceList(index).totalMatched = getVal(unit(16))
                        prceList(index).averagePriceMatched = getVal(unit(17))
                        ' Only the exact text "False" gives False; any other value, including ""
                        ' or "false", sets the flag to True.
                        If unit(18) = "False" Then
                            prceList(index).inPlay = False
                        Else
                            prceList(index).inPlay = True
                        End If
                        If unit(19) = "False" Then
                            prceList(index).suspended = False
                        Else
                            prceList(index).suspended = True
                        End If
                        If unit(20) = "False" Then
                            prceList(index).closed = False
                        Else
                            prceList(index).closed = True
                        End If
                        ' Field 22 is stored as text, with no parsing.
                        prceList(index).timeOfWithdrawal = unit(22)
                        If unit(21) = "0" Then
                            prceList(index).nonRunner = False
                        Else
                            prceList(index).nonRunner = True
                        End If
                        ' Field 23 goes in as text while fields 24 to 27 are parsed with getVal.
                        prceList(index).marketId = unit(23)
                        prceList(index).numberOfWinners = getVal(unit(24))
                        prceList(index).inPlayDelay = getVal(unit(25))
                        prceList(index).selectionId = getVal(unit(26))
                        prceList(index).sp = getVal(unit(27))
                    End If
                Next
                Return prceList
            Else
                Dim prceList(0) As Object
                Return prceList
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Dim prceList(0) As Object
            Return prceList
        End Try
    End Function

    ''' <summary>
    ''' Returns an array of tracking data objects for the selections on the current market.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getTpd() As Object()
        ' Same record and field separators as getPrices but with 24 fields per record and no
        ' trailing-separator rule; empty records are skipped wherever they occur. All values are
        ' stored as the raw text fields. An empty response gives a one-element array holding
        ' Nothing.
        Try
            Dim res As String = callAPIFunction("getTpd", tabIndex)
            If res <> "" Then
                Dim prices() As String = Split(res, "|")
                Dim unit() As String
                Dim index As Integer = -1
                Dim prceList() As Object = Nothing
                For i As Integer = 0 To prices.Length - 1
                    ' Jumps to the label just before Next, so an empty record is passed over
                    ' without growing the array.
                    If prices(i) = "" Then GoTo nextSel
                    unit = Split(prices(i), "~")
                    index += 1
                    ReDim Preserve prceList(index)
                    prceList(i) = New TpdSelection
                    prceList(i).marketId = unit(0)
                    prceList(i).selectionId = unit(1)
                    prceList(i).distanceToGoInMetres = unit(2)
                    prceList(i).fastestSpeed = unit(3)
                    prceList(i).leaderDirection = unit(4)
                    prceList(i).leaderDistance = unit(5)
                    prceList(i).leaderSpeed = unit(6)
                    prceList(i).runningTimeInSeconds = unit(7)
                    prceList(i).slowestSpeed = unit(8)
                    prceList(i).timestamp = unit(9)
                    prceList(i).totalDistanceInMetres = unit(10)
                    prceList(i).saddleCloth = unit(11)
                    prceList(i).active = unit(12)
                    prceList(i).cadenceError = unit(13)
                    prceList(i).metresBackFromLeader = unit(14)
                    prceList(i).progress = unit(15)
                    prceList(i).runningOrder = unit(16)
                    prceList(i).speed = unit(17)
                    prceList(i).speedCoursePar = unit(18)
                    prceList(i).speedRanking = unit(19)
                    prceList(i).strideFrequency = unit(20)
                    prceList(i).strideFrequencyCoursePar = unit(21)
                    prceList(i).velocityError = unit(22)
                    prceList(i).velocityFluctuation = unit(23)
nextSel:
                Next
                Return prceList
            Else
                Dim prceList(0) As Object
                Return prceList
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Dim prceList(0) As Object
            Return prceList
        End Try
    End Function

    ''' <summary>
    ''' Return an array of properties for each bet placed on the current market.  If there are no bets the array has a
    ''' single empty element.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getBets() As Object()
        ' Records are "|" separated with a trailing "|", and fields are "~" separated. The fields
        ' are selection, reference, date, type, stake, odds, a matched flag, selection id,
        ' sub-market and market id. The array is sized from the piece count, so a non-empty
        ' response with no "|" gives an empty array. An empty response or any failure gives one
        ' Nothing slot.
        Try
            Dim res As String = callAPIFunction("getBets", tabIndex)
            If res <> "" Then
                Dim unit() As String
                Dim bets() As String = Split(res, "|")
                Dim betList(bets.Length - 2) As Object
                For i As Integer = 0 To bets.Length - 2
                    unit = Split(bets(i), "~")
                    betList(i) = New BetDetail
                    betList(i).selection = unit(0)
                    betList(i).ref = unit(1)
                    betList(i).betDate = unit(2)
                    betList(i).betType = unit(3)
                    ' Stake and odds go through getVal for the culture, while the three ids below
                    ' use Val directly, which is enough for whole numbers.
                    betList(i).stake = getVal(unit(4))
                    betList(i).odds = getVal(unit(5))
                    ' A bet counts as matched only when field 6 is exactly "M"; any other code
                    ' means unmatched.
                    betList(i).matched = CBool(unit(6) = "M")
                    betList(i).selectionId = Val(unit(7))
                    betList(i).subMarket = Val(unit(8))
                    betList(i).marketId = Val(unit(9))
                Next
                Return betList
            Else
                Dim betList(0) As Object
                Return betList
            End If
        Catch ex As Exception
            Dim betList(0) As Object
            Return betList
        End Try
    End Function

    ''' <summary>
    ''' Get or set refresh rate in seconds.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property refreshRate() As Double
        Get
            ' A Nothing result after a timeout converts to 0.
            Return callAPIFunction("getRefreshRate", serverIP, tabIndex)
        End Get
        Set(ByVal Value As Double)
            callAPIFunction("setRefreshRate", Value, serverIP, tabIndex)
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the display format of the prices ladder in the GUI
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property interfaceType() As Integer
        Get
            Return callAPIFunction("getInterfaceType", tabIndex)
        End Get
        Set(ByVal Value As Integer)
            ' The setter sends the tab before the value, the reverse of setRefreshRate and
            ' setKeepBetType, so the argument order must be kept for each server function.
            callAPIFunction("setInterfaceType", tabIndex, Value)
        End Set
    End Property

    ''' <summary>
    ''' GET Only - Returns the ID of the current market.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property marketId() As Integer
        Get
            ' CInt of a Nothing result gives 0 when the server does not answer.
            Return CInt(callAPIFunction("getMarketId", tabIndex))
        End Get
    End Property


    Public ReadOnly Property exchangeRate() As Double
        Get
            ' Nothing is the only argument sent; the rate does not depend on this instance's tab.
            Return callAPIFunction("getExchangeRate", Nothing)
        End Get
    End Property

    Public ReadOnly Property startTime() As Date
        Get
            Return callAPIFunction("getStartTime", tabIndex)
        End Get
    End Property

    Public ReadOnly Property commissionRate() As Decimal
        Get
            Return callAPIFunction("getCommissionRate", tabIndex)
        End Get
    End Property

    Public ReadOnly Property tabPageCount As Integer
        Get
            ' Counts the GUI tabs; the count does not depend on this instance's tabIndex.
            Return callAPIFunction("getTabCount", Nothing)
        End Get
    End Property

    Public Property keepBetType As Integer
        Get
            ' Reads the setting for this instance's tab, while the setter sends value, serverIP
            ' and tabIndex in that order.
            Return callAPIFunction("getKeepBetType", tabIndex)
        End Get
        Set(ByVal value As Integer)
            callAPIFunction("setKeepBetType", value, serverIP, tabIndex)
        End Set
    End Property

    Public Property includeNonRunners() As Boolean
        Get
            ' Held only in this object; see getPrices for its effect.
            Return inclNonRunners
        End Get
        Set(ByVal value As Boolean)
            inclNonRunners = value
        End Set
    End Property

    Public ReadOnly Property baVersion() As String
        Get
            Return callAPIFunction("baVersion", Nothing)
        End Get
    End Property

    Public ReadOnly Property userCurrency() As String
        Get
            Return callAPIFunction("userCurrency", Nothing)
        End Get
    End Property

    Public ReadOnly Property marketName() As String
        Get
            Return callAPIFunction("getMarketName", tabIndex)
        End Get
    End Property

    ''' <summary>
    ''' Adds a market tab page to the GUI and returns the tab collection index of the new page.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function addTabPage() As Integer
        ' Returns the new tab's index; assigning it to tabIndex makes later calls from this
        ' instance act on the new tab.
        Return callAPIFunction("addTabPage", Nothing)
    End Function


    ''' <summary>
    ''' Deletes a market tab page in the GUI and returns the new tab collection count
    ''' </summary>
    ''' <param name="tabIndex">The index of the tab to remove</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function deleteTabPage(ByVal tabIndex As Integer) As Integer
        ' The parameter hides the tabIndex field, so the tab named by the argument is deleted, not
        ' this instance's tab.
        Return callAPIFunction("deleteTabPage", tabIndex)
    End Function


    ''' <summary>
    ''' Cancels all outstanding bets on the current market.  Returns a string containing a response code.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function cancelAllBets() As String
        Return callAPIFunction("cancelAllBets", tabIndex)
    End Function

    ''' <summary>
    ''' Cancels the bet with reference REF.  Returns a double being the unmatched stake on the cancelled bet
    ''' </summary>
    ''' <param name="ref"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function cancelBet(ByVal ref As String, Optional ByVal eventId As Integer = 0) As Double
        ' eventId defaults to 0 and is sent along with the reference and this instance's tab.
        Return callAPIFunction("cancelBet", ref, tabIndex, serverIP, eventId)
    End Function

    ''' <summary>
    ''' Returns an object with balance values.
    ''' </summary>
    ''' <param name="exchangeId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getBalance(ByVal exchangeId As Integer)
        ' The response is "available|balance|exposure", and each part goes through getVal. The
        ' object is held as Object, so its properties are set late-bound. On failure a bare Object
        ' with none of those properties is returned instead of a Balance.
        Try
            Dim bal As Object = New Balance
            Dim res As String = callAPIFunction("getBalance", exchangeId, serverIP)
            Dim val() As String = Split(res, "|")
            bal.availBalance = getVal(val(0))
            bal.balance = getVal(val(1))
            bal.exposure = getVal(val(2))
            Return bal
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
            Return New Object
        End Try
    End Function

    ''' <summary>
    ''' Returns an object with the details of the bet with the given reference.
    ''' </summary>
    ''' <param name="ref"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getBet(ByVal ref As String, Optional ByVal exchangeId As Integer = compileExchange) As Object
        ' The response holds one bet as 15 "|" fields. They are reference, average price, status,
        ' type, category, matched date, matched size, price, remaining size, requested size,
        ' selection id, selection name, profit and loss, market id, and error code. A short
        ' response throws on indexing and an empty BetDetail is returned.
        Try
            Dim bet As Object = New BetDetail
            Dim res As String = callAPIFunction("getBet", serverIP, ref, exchangeId)
            Dim val() As String = Split(res, "|")
            bet.ref = val(0)
            bet.avgPrice = getVal(val(1))
            bet.betStatus = val(2)
            bet.betType = val(3)
            bet.betCategoryType = val(4)
            ' An empty matched date is not assigned, so the BetDetail keeps its default for
            ' unmatched bets.
            If val(5) <> "" Then bet.matchedDate = val(5)
            bet.MatchedSize = getVal(val(6))
            bet.price = getVal(val(7))
            bet.remainingSize = getVal(val(8))
            bet.requestedSize = getVal(val(9))
            bet.selectionId = getVal(val(10))
            bet.selectionName = val(11)
            bet.profitAndLoss = val(12)
            bet.marketId = val(13)
            bet.errorCode = val(14)
            Return bet
        Catch ex As Exception
            Dim bet As Object = New BetDetail
            Return bet
        End Try
    End Function
    ''' <summary>
    ''' Returns a array of <c>BetDetails</c> for the bets in the reference array.
    ''' </summary>
    ''' <param name="ref"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getBetStatus(ByVal ref() As String, Optional ByVal inBackground As Boolean = False) As Object()
        ' Looks up several bets in one request. The reply holds one record per bet separated by
        ' "~", and each record has the same 15 "|" fields as getBet. The array starts with one
        ' empty BetDetail, so the background path and an empty reply both return that placeholder.
        Dim bet As BetDetail
        Dim betList(0) As Object
        Dim index As Integer = -1
        betList(0) = New BetDetail
        If inBackground Then
            'The result is delivered by the getBetStatusComplete event, so the result array is not filled here
            callAPIFunction("getBetStatus", serverIP, ref, inBackground)
            Return betList
        End If
        Try
            ' In the foreground the first parsed bet overwrites the placeholder. If a record fails
            ' to parse, the bets already read are kept and the error is logged.
            Dim res As String = callAPIFunction("getBetStatus", serverIP, ref, inBackground)
            Dim resx() As String = Split(res, "~")
            For Each betRes As String In resx
                bet = New BetDetail
                Dim val() As String = Split(betRes, "|")
                bet.ref = val(0)
                bet.avgPrice = getVal(val(1))
                bet.betStatus = val(2)
                bet.betType = val(3)
                bet.betCategoryType = val(4)
                If val(5) <> "" Then bet.matchedDate = val(5)
                bet.matchedSize = getVal(val(6))
                bet.price = getVal(val(7))
                bet.remainingSize = getVal(val(8))
                bet.requestedSize = getVal(val(9))
                bet.selectionId = getVal(val(10))
                bet.selectionName = val(11)
                bet.profitAndLoss = val(12)
                bet.marketId = val(13)
                bet.errorCode = val(14)
                index += 1
                ReDim Preserve betList(index)
                betList(index) = bet
            Next
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        Return betList
    End Function


    ''' <summary>
    ''' Updates or replaces an existing bet with a new bet.  The return object holds the new reference, the
    ''' stake cancelled and the result code.  If only a result code is returned, only resultCode is set.
    ''' </summary>
    ''' <param name="ref"></param>
    ''' <param name="oldOdds"></param>
    ''' <param name="oldStake"></param>
    ''' <param name="newOdds"></param>
    ''' <param name="newStake"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function updateBet(ByVal ref As String, ByVal oldOdds As Double, ByVal oldStake As Double, ByVal newOdds As Double, ByVal newStake As Double, Optional ByVal exchangeId As Integer = compileExchange)
        ' The server replies either "newRef|stakeCancelled|resultCode" or a bare result code. For
        ' "12345|2.5|CODE" the new reference is read as 12345, 2.5 as the cancelled stake, and
        ' CODE as the result. A reply with exactly two fields throws on the third index and ends
        ' in the catch.
        Try
            Dim res As Object = New UpdateBetResult
            Dim resx As String = callAPIFunction("updateBet", serverIP, ref, oldOdds, oldStake, newOdds, newStake, exchangeId)
            Dim val() As String = Split(resx, "|")
            If val.Length > 1 Then
                res.newRef = getVal(val(0))
                res.stakeCancelled = getVal(val(1))
                res.resultCode = val(2)
            Else
                res.resultCode = val(0)
            End If
            Return res
        Catch ex As Exception
            ' On failure a fresh UpdateBetResult is returned carrying the text UNKNOWN ERROR.
            Dim res As Object = New UpdateBetResult
            res.returnCode = "UNKNOWN ERROR"
            Return res
        End Try
    End Function
    ''' <summary>
    ''' Returns a list of traded volumes for the selected runner
    ''' </summary>
    ''' <param name="selection"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getTradedVolume(selection As String) As Object
        ' Always fetches the traded volume of every selection synchronously and returns the volume
        ' array of the first one whose decoded name equals selection. Nothing comes back when no
        ' selection matches or any step fails.
        Dim res As Object = Nothing
        Try
            Dim r As String = callAPIFunction("getAllTradedVolume", serverIP, tabIndex, True)
            Dim volumes As Object = decompressTradedVolume(r)
            For Each item As Object In volumes
                If item.selection = selection Then
                    res = item.tradedVolumes
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return res
    End Function
    ''' <summary>
    ''' Returns an array of Traded Volume selections.  In asynchronous call mode, the function calls the API
    ''' function and returns Nothing immediately.
    ''' </summary>
    ''' <param name="waitForResult"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getAllTradedVolume(Optional waitForResult As Boolean = True) As Object
        ' With waitForResult False the request only starts the work and this returns Nothing. The
        ' data later arrives through getAllTradedVolumeComplete, if the pushed tab matches this
        ' instance's tab.
        Try
            If waitForResult Then
                Dim r As String = callAPIFunction("getAllTradedVolume", serverIP, tabIndex, waitForResult)
                Return decompressTradedVolume(r)
            Else
                callAPIFunction("getAllTradedVolume", serverIP, tabIndex, waitForResult)
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Kept for compatiblity - do not use
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMarketDepthString() As String
        Try
            ' Returns the raw encoded depth string without decoding, which decompressMarketDepth
            ' would otherwise do.
            Return callAPIFunction("getMarketDepth", serverIP, tabIndex, True)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns an array of market depth selections.  In asynchronous call mode, the result is delivered by the
    ''' getMarketDepthComplete event.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMarketDepth(Optional waitForResult As Boolean = True) As Object
        Try
            ' In synchronous mode the encoded reply is decoded here; otherwise decoding happens
            ' when the complete event is handled.
            If waitForResult Then
                Dim r As String = callAPIFunction("getMarketDepth", serverIP, tabIndex, waitForResult)
                Return decompressMarketDepth(r)
            Else
                callAPIFunction("getMarketDepth", serverIP, tabIndex, waitForResult)
                Return Nothing
            End If


        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Splits the depth reply on ":" and drops piece 0. Each remaining piece is "summary|ladder".
    ''' The summary's "~" fields give the selection id in field 0, total matched in 2, last price in
    ''' 3, reduction factor in 5, and the three starting prices in 8, 9 and 10. The ladder is read
    ''' in groups of five: odds, back available, lay available, then the two starting-price amounts.
    ''' Empty input gives Nothing.
    ''' </summary>
    Private Function decompressMarketDepth(ByVal resStr As String)
        Dim mds() As Object = Nothing
        Dim index As Integer = -1
        If resStr <> "" Then
            ' Escaped delimiters such as "\:" or "\|" become "^" before splitting, so they cannot
            ' break records apart; the original character is lost from names and values.
            If InStr(resStr, "\") <> 0 Then
                resStr = Replace(resStr, "\:", "^")
                resStr = Replace(resStr, "\,", "^")
                resStr = Replace(resStr, "\;", "^")
                resStr = Replace(resStr, "\~", "^")
                resStr = Replace(resStr, "\|", "^")
            End If
            Dim res() As String = Split(resStr, ":")
            For i = 1 To res.Length - 1
                index += 1
                ReDim Preserve mds(index)
                mds(index) = New MarketDepthSelection
                Dim unit() As String = res(i).Split("|")
                Dim item() As String = unit(0).Split("~")
                ' Each selection id is turned into a name with a separate server call, so one
                ' decode makes as many extra round trips as there are selections, each able to
                ' wait up to 25 seconds.
                mds(index).selection = callAPIFunction("getSelectionName", item(0), tabIndex)
                mds(index).totalAmountMatched = getVal(item(2))
                mds(index).lastPriceMatched = getVal(item(3))
                mds(index).reductionFactor = getVal(item(5))
                mds(index).farSPPrice = getVal(item(8))
                mds(index).nearSPPrice = getVal(item(9))
                mds(index).actualSPPrice = getVal(item(10))
                item = unit(1).Split("~")
                Dim k As Integer = -1
                ' For ladder "2.5~10~0~0~0~3~5~8~0~0" this produces two levels: odds 2.5 with 10
                ' to back, and odds 3 with 5 to back and 8 to lay.
                For j = 0 To item.Length - 1 Step 5
                    If item.Length > j Then
                        ' Groups whose odds read as 0 are skipped and do not take a slot in
                        ' prices.
                        If getVal(item(j)) <> 0 Then
                            k += 1
                            ReDim Preserve mds(index).prices(k)
                            mds(index).prices(k) = New MarketDepth
                            mds(index).prices(k).odds = getVal(item(j))
                            ' A final group cut short fills only the fields present and leaves the
                            ' rest at their defaults.
                            If item.Length > j + 1 Then mds(index).prices(k).backAmountAvailable = getVal(item(j + 1))
                            If item.Length > j + 2 Then mds(index).prices(k).layAmountAvailable = getVal(item(j + 2))
                            If item.Length > j + 3 Then mds(index).prices(k).totalBSPBackAmountAvailable = getVal(item(j + 3))
                            If item.Length > j + 4 Then mds(index).prices(k).totalBSPLayAmountAvailable = getVal(item(j + 4))
                        End If
                    End If
                Next
            Next
            Return mds
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Splits the traded-volume reply on ":" and skips empty records. In each record the "|" units
    ''' start with a summary: selection id in field 0, actual starting price in 2, and
    ''' starting-price back and liability totals in 3 and 4. Each further unit is "odds~matched".
    ''' For "id~x~4.2~100~50|2~30|2.5~12" the selection gets two volumes, (2, 30) and (2.5, 12).
    ''' Both copy the totals 100 and 50.
    ''' </summary>
    Private Function decompressTradedVolume(ByVal resStr As String)
        Dim mds() As Object = Nothing
        Dim index As Integer = -1
        Dim tvs() As Object
        If resStr <> "" Then
            Dim res() As String = Split(resStr, ":")
            For i = 0 To res.Length - 1
                If res(i) <> "" Then
                    index += 1
                    ReDim Preserve mds(index)
                    mds(index) = New TradedVolumeSelection
                    Dim unit() As String = Split(res(i), "|")
                    Dim item() As String
                    For j As Integer = 0 To unit.Length - 1
                        item = Split(unit(j), "~")
                        If j = 0 Then
                            ' Names are resolved through the server the same way as in
                            ' decompressMarketDepth, one call per selection.
                            mds(index).selection = callAPIFunction("getSelectionName", item(0), tabIndex)
                            mds(index).actualBsp = getVal(item(2))
                            mds(index).totalBspBackMatchedAmount = getVal(item(3))
                            mds(index).totalBspLiabilityMatchedAmount = getVal(item(4))
                            'Declare the volume array for the selection
                            tvs = New Object(unit.Length - 2) {}
                            mds(index).tradedVolumes = tvs
                        Else
                            mds(index).tradedVolumes(j - 1) = New TradedVolume
                            mds(index).tradedVolumes(j - 1).odds = getVal(item(0))
                            mds(index).tradedVolumes(j - 1).totalMatchedAmount = getVal(item(1))
                            mds(index).tradedVolumes(j - 1).totalBspBackMatchedAmount = mds(index).totalBspBackMatchedAmount
                            mds(index).tradedVolumes(j - 1).totalBspLiabilityMatchedAmount = mds(index).totalBspLiabilityMatchedAmount
                        End If
                    Next
                End If
            Next
            Return mds
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Causes all events in the BA GUI to be requeued.  The function returns "True" once all the events have
    ''' been requeued.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function refreshMarkets() As Boolean
        Try
            ' A Nothing result after a timeout converts to False.
            refreshMarkets = callAPIFunction("refreshMarkets", serverIP)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads events from the given marketType into the Quick Pick list.  If the function is called
    ''' with "clearExisting" set to True, all existing items are first deleted from the Quick Pick list. If
    ''' called with "clearExisting" set to False, the new items are added to the end of the list.
    ''' </summary>
    ''' <param name="marketType"></param>
    ''' <param name="clearExisting"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function loadQuickPickList(ByVal marketType As Byte, Optional ByVal clearExisting As Boolean = True) As String
        ' On failure the exception text is returned in place of the server's result string.
        Try
            loadQuickPickList = callAPIFunction("loadQuickPickList", marketType, serverIP, tabIndex, clearExisting)
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Adds the given market to the quick pick list on the Betdaq tab indicated
    ''' </summary>
    ''' <param name="marketId">Id of the market to add</param>
    ''' <param name="tabIndex">Tab index to add to</param>
    ''' <returns></returns>
    ''' <remarks>Returns true if successful, false if already in the list or invalid tab index</remarks>
    Public Function addMarketToQuickPick(ByVal marketId As String, ByVal tabIndex As Integer) As Boolean
        ' The tabIndex parameter hides the field, so the market goes to the named tab rather than
        ' this instance's tab. A Nothing result converts to False.
        Try
            Return callAPIFunction("addMarketToQuickPick", serverIP, marketId, tabIndex)
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Clear the quick pick list on the given Betdaq tab
    ''' </summary>
    ''' <param name="tabIndex">Tab index to clear</param>
    ''' <returns></returns>
    ''' <remarks>Returns true if successful, false if invalid tab index</remarks>
    Public Function clearQuickPick(ByVal tabIndex As Integer) As Boolean
        Try
            ' Clears the named tab's list rather than this instance's tab, as the parameter hides
            ' the field.
            Return callAPIFunction("clearQuickPick", serverIP, tabIndex)
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sets the quickPick auto select feature on the current tab.
    ''' </summary>
    ''' <param name="waitUntilAfterOff"></param>
    ''' <param name="timeBeforeOff"></param>
    ''' <returns>Success message or error message if unsuccessful
    ''' </returns>
    ''' <remarks></remarks>
    Public Function setQuickPickAutoSelect(ByVal waitUntilAfterOff As Boolean, ByVal timeBeforeOff As Integer) As String
        Try
            ' Applies to this instance's tab; on failure the exception text is returned instead of
            ' the server's message.
            setQuickPickAutoSelect = callAPIFunction("setQuickPickAutoSelect", waitUntilAfterOff, timeBeforeOff, serverIP, tabIndex)
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Move to the next market on the quick pick list on the current tab
    ''' </summary>
    ''' <returns>Success message or error message if unsuccessful
    ''' </returns>
    ''' <remarks></remarks>
    Public Function openNextQuickPickMarket() As String
        Try
            ' The quick pick navigation calls here and below all act on this instance's tab and
            ' return the exception text on failure.
            openNextQuickPickMarket = callAPIFunction("openNextQuickPickMarket", serverIP, tabIndex)
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Move to the previous market on the quick pick list on the current tab
    ''' </summary>
    ''' <returns>Success message or error message if unsuccessful
    ''' </returns>
    ''' <remarks></remarks>
    Public Function openPreviousQuickPickMarket() As String
        Try
            openPreviousQuickPickMarket = callAPIFunction("openPreviousQuickPickMarket", serverIP, tabIndex)
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Moves to the first market in the quick pick list on the current tab
    ''' </summary>
    ''' <returns>Success message or error message if unsuccessful
    ''' </returns>
    ''' <remarks></remarks>
    Public Function openFirstQuickPickMarket() As String
        Try
            openFirstQuickPickMarket = callAPIFunction("openFirstQuickPickMarket", serverIP, tabIndex)
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Moves to the last market in the quick pick list on the current tab
    ''' </summary>
    ''' <returns>Success message or error message if unsuccessful
    ''' </returns>
    ''' <remarks></remarks>
    Public Function openLastQuickPickMarket() As String
        Try
            openLastQuickPickMarket = callAPIFunction("openLastQuickPickMarket", serverIP, tabIndex)
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Handles every message pushed by any pipe client. The message must decode to a JSON object
    ''' whose "eventName" picks the handler, and the other keys are converted to the handler's
    ''' argument types. Unknown names are ignored. A message that is not a JSON object, or that
    ''' lacks a needed key, throws and is logged, and no event is raised.
    ''' </summary>
    Private Sub eventReceived(ByVal msg As String)
        Try
            Dim res As Hashtable
            res = JSON.JSON.JsonDecode(msg)
            Select Case CStr(res("eventName"))
                Case "betPlaced"
                    ' The bet id is parsed as a Long here and turned back into text when betPlaced
                    ' is raised.
                    Call serverBetPlaced(CLng(res("betId")), CInt(res("selecId")), CDbl(res("avgPriceMatched")), CDbl(res("sizeMatched")), CStr(res("resultCode")), CStr(res("token")), CInt(res("tabIndex")))
                Case "pricesUpdated"
                    Call serverPricesUpdated(res("tabIndex"))
                Case "betsUpdated"
                    Dim bets As ArrayList
                    bets = CType(res("bets"), ArrayList)
                    ' The JSON array of bet records is copied into a String array; any element
                    ' that is not a string makes the copy throw.
                    Dim betsArray() As String = bets.ToArray(GetType(String))
                    Call serverBetsUpdated(betsArray, CInt(res("tabIndex")), CInt(res("marketId")), CStr(res("marketName")), CStr(res("port")))
                Case "getMarketDepthComplete"
                    Call serverGetMarketDepthComplete(CStr(res("marketDepthStr")), CStr(res("resultCode")), CInt(res("tabIndex")))
                Case "getAllTradedVolumeComplete"
                    Call serverGetAllTradedVolumeComplete(CStr(res("tradedVolume")), CStr(res("resultCode")), CInt(res("tabIndex")))
                Case "getBetStatusComplete"
                    Call serverGetBetStatusComplete(CStr(res("res")))
            End Select
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try

    End Sub

    ''' <summary>
    ''' Raises pricesUpdated only for this instance's tab; nothing about the prices is passed, so
    ''' listeners call getPrices themselves.
    ''' </summary>
    Private Sub serverPricesUpdated(ByVal idx As Integer)
        Try
            If idx = tabIndex Then
                RaiseEvent pricesUpdated()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub serverBetPlaced(ByVal ref As Long, ByVal selecId As Integer, ByVal avgPriceMatched As Double, ByVal sizeMatched As Double, ByVal resultCode As String, ByVal token As String, ByVal idx As Integer)
        Try
            ' Or evaluates both sides, and either a matching tab or raiseBetPlacedAllTabs is
            ' enough to raise the event.
            If idx = tabIndex Or raiseBetPlacedAllTabs Then
                RaiseEvent betPlaced(ref.ToString, selecId, avgPriceMatched, sizeMatched, resultCode, token)
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the background getBetStatus reply with the same 15-field layout and raises the event
    ''' for every instance, since no tab is involved. The event is raised even when parsing fails,
    ''' carrying the placeholder BetDetail or the bets read before the error.
    ''' </summary>
    Public Sub serverGetBetStatusComplete(ByVal betStr As String)
        Dim bet As BetDetail
        Dim betList(0) As Object
        Dim index As Integer = -1
        betList(0) = New BetDetail
        Try
            Dim betArr() As String = Split(betStr, "~")
            For Each betRes As String In betArr
                bet = New BetDetail
                Dim val() As String = Split(betRes, "|")
                bet.ref = val(0)
                bet.avgPrice = getVal(val(1))
                bet.betStatus = val(2)
                bet.betType = val(3)
                bet.betCategoryType = val(4)
                If val(5) <> "" Then bet.matchedDate = val(5)
                bet.matchedSize = getVal(val(6))
                bet.price = getVal(val(7))
                bet.remainingSize = getVal(val(8))
                bet.requestedSize = getVal(val(9))
                bet.selectionId = getVal(val(10))
                bet.selectionName = val(11)
                bet.profitAndLoss = val(12)
                bet.marketId = val(13)
                bet.errorCode = val(14)
                index += 1
                ReDim Preserve betList(index)
                betList(index) = bet
            Next
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
        RaiseEvent getBetStatusComplete(betList)
    End Sub

    ''' <summary>
    ''' Builds BetDetail objects from "~" records laid out like getBets, skipping empty strings. The
    ''' count passed is index + 1, so it equals the number of bets read. Any exception, such as a
    ''' short record, is swallowed and no event is raised.
    ''' </summary>
    Public Sub serverBetsUpdated(ByVal bets() As String, ByVal idx As Integer, marketId As Integer, marketName As String, port As String)
        Try
            Dim bet() As String
            Dim betList() As Object = Nothing
            Dim index As Integer = -1
            For Each betStr As String In bets
                If betStr <> "" Then
                    index += 1
                    ReDim Preserve betList(index)
                    bet = Split(betStr, "~")
                    betList(index) = New BetDetail With {
                        .betDate = bet(2),
                        .betType = bet(3),
                        .marketId = CInt(bet(9)),
                        .matched = CBool(bet(6) = "M"),
                        .odds = Convert.ToDouble(getVal(bet(5))),
                        .ref = bet(1),
                        .selection = bet(0),
                        .selectionId = CInt(bet(7)),
                        .stake = Convert.ToDouble(getVal(bet(4))),
                        .subMarket = CInt(bet(8))
                    }
                End If
            Next
            ' With no bets the array still gets one element, a new Bet, while the count passed is
            ' 0, so clients must rely on the count rather than the array length.
            If index = -1 Then
                ReDim betList(0)
                betList(0) = New Bet
            End If
            RaiseEvent betsUpdated(betList, index + 1, idx, marketId, marketName, port)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Filters by tab before decoding, so instances on other tabs do not pay for the decoding or
    ''' its name lookups.
    ''' </summary>
    Public Sub serverGetMarketDepthComplete(ByVal marketDepth As String, ByVal resultCode As String, ByVal idx As Integer)
        Try
            If idx = tabIndex Then
                RaiseEvent getMarketDepthComplete(decompressMarketDepth(marketDepth), resultCode)
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
    End Sub

    ''' <summary>
    ''' Same tab filter and decoding-on-delivery as for market depth, using the traded-volume
    ''' decoder.
    ''' </summary>
    Public Sub serverGetAllTradedVolumeComplete(ByVal tradedVolume As String, ByVal resultCode As String, ByVal idx As Integer)
        Try
            If idx = tabIndex Then
                RaiseEvent getAllTradedVolumeComplete(decompressTradedVolume(tradedVolume), resultCode)
            End If
        Catch ex As Exception
            logDiagnostic(ex.ToString, thisInstance)
        End Try
    End Sub

    Public Sub serverSoccerScoresUpdated(ByVal marketId As Integer, ByVal score As String, ByVal scorer As String, ByVal scorePeriod As Integer, ByVal scoreTime As Integer)
        Try
            RaiseEvent soccerScoresUpdated(marketId, score, scorer, scorePeriod, scoreTime)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unsubscribes first so no more pushed messages reach this instance, then removes it from the
    ''' shared list. When it was the last instance, every pipe client is disposed and the table
    ''' cleared. The log listener is then flushed and closed and set to Nothing, so a later new
    ''' instance builds fresh ones. The opening log line is written while the listener is still
    ''' open.
    ''' </summary>
    Private Sub cleanup()
        logDiagnostic("COM instance cleaning up.", thisInstance)
        RemoveHandler PipeRequestClient.eventReceived, AddressOf eventReceived
        RemoveHandler AppDomain.CurrentDomain.DomainUnload, AddressOf OnDomainUnload
        instances.Remove(Me)
        If instances.Count = 0 Then
            Dim entry As DictionaryEntry
            Dim enumerator As IDictionaryEnumerator
            enumerator = pipeClients.GetEnumerator
            While enumerator.MoveNext
                entry = enumerator.Current
                Dim pClient As PipeRequestClient = entry.Value
                pClient.Dispose()
            End While
            pipeClients.Clear()
            If Not IsNothing(objTraceListener) Then
                objTraceListener.Flush()
                Trace.Listeners.Remove(objTraceListener)
                objTraceListener.Close()
                objTraceListener.Dispose()
                objTraceListener = Nothing
            End If
        End If
    End Sub


    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the disposing path runs cleanup, and the flag makes repeated calls from free,
        ' Dispose or DomainUnload do nothing.
        If Me.disposed = False And disposing Then
            cleanup()
            Me.disposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' SuppressFinalize tells the runtime no finalization is needed once cleanup has run.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
