' Partial form code that fetches remote text files, turns their contents into race lists or alert
' boxes, loads markets into betfairTabPage tabs and prepares log files at start-up. getPage is the
' shared downloader for getOddsCheckerUrls and checkMessages and returns an empty string on a web
' error. autoLoadMarkets uses the marketsAutoLoaded flag so it loads markets only once. Every
' routine swallows its own exceptions, so a failure quietly ends that routine.
Imports System
Imports System.Threading
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports System.Net
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Diagnostics
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Web
Imports System.Web.Services
Imports System.Runtime.Remoting
Imports Betting_Assistant.raldador
Imports System.Net.Http
Imports System.Drawing.Drawing2D


Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the parallel arrays OCurls and OCraces, where the same index holds a horse-racing URL
    ''' and its label after name replacement. The arrays are resized from index 0, so a run that
    ''' finds entries replaces the old contents and ends sized to the count found. A run that finds
    ''' none leaves them unchanged. pointer is a Byte, so a 256th entry overflows it and the Catch
    ''' ends the scan.
    ''' </summary>
    Private Sub getOddsCheckerUrls()

        Try
            Dim sLine As String
            Dim OCurl, OCrace As String
            Dim startIndex, endIndex As Integer, i As Integer, pointer As Byte = 0
            Dim newTeams() As String

            ' The list is "from|to" pairs separated by ';', and line breaks are stripped first so
            ' entries can span lines.
            sLine = getPage("http://www.raldador-software.example/Course_Names.txt")
            sLine = Replace(sLine, vbLf, "")
            sLine = Replace(sLine, vbCr, "")
            newTeams = Split(sLine, ";")

            sLine = getPage("http://www.oddschecker.com")

            ' InStr is 1-based and returns 0 when nothing is found, and that 0 ends the loop.
            startIndex = InStr(sLine, "<option class=""dro""")
            Do Until startIndex = 0
                ' The marker is 19 characters, and 8 more skip an assumed ' value="', so 27 moves
                ' startIndex onto the first character of the URL.
                startIndex = startIndex + 27
                endIndex = InStr(startIndex, sLine, """")
                ' The length endIndex - startIndex takes the URL without its closing quote.
                OCurl = Mid(sLine, startIndex, endIndex - startIndex)
                If InStr(OCurl, "horse-racing") <> 0 Then
                    ' Skipping 2 characters passes the closing quote and the '>', so the label
                    ' runs up to the next '<'.
                    startIndex = endIndex + 2
                    endIndex = InStr(startIndex, sLine, "<")
                    OCrace = Mid(sLine, startIndex, endIndex - startIndex)
                    ' Entries whose label contains " AUS " or " RSA " are never stored.
                    If InStr(OCrace, " AUS ") = 0 And InStr(OCrace, " RSA ") = 0 Then
                        ReDim Preserve OCurls(pointer)
                        ReDim Preserve OCraces(pointer)
                        OCurls(pointer) = OCurl
                        Dim newTeam() As String
                        For i = 0 To newTeams.Length - 1
                            newTeam = Split(newTeams(i), "|")
                            ' Each ';'-separated entry must be "from|to"; an entry without '|'
                            ' is skipped. Replacements run in list order, so
                            ' a later entry can match an earlier one's output.
                            If UBound(newTeam) >= 1 Then OCrace = Replace(OCrace, newTeam(0), newTeam(1))
                        Next
                        OCraces(pointer) = OCrace
                        pointer = pointer + 1
                    End If
                End If
                ' The search resumes after the last position read, whether or not the entry was
                ' kept.
                startIndex = InStr(endIndex, sLine, "<option class=""dro""")
            Loop

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' With retainQuickPickList off, only the selected tab gets the quick-pick list. With it on, a
    ''' saved per-profile tab count decides how many tabs to fill: the selected tab first, then new
    ''' ones. A missing file or non-numeric text gives a count of 0, so nothing loads, but the flag
    ''' is still set.
    ''' </summary>
    Public Sub autoLoadMarkets()
        Try
            If Not marketsAutoLoaded Then
                If Not My.Settings.retainQuickPickList Then
                    CType(TabControl1.SelectedTab, Betting_Assistant.betfairTabPage).autoLoadMarkets(My.Settings.autoLoadMarketsVenuesSeparate, My.Settings.autoLoadMarketsList, "", False)
                Else
                    Dim filename As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Raldador Software\BA_QuickPickListTabCount_" & currentProfile & ".txt"
                    Dim tabsToLoad As Integer = 0, i As Integer
                    Dim tp As betfairTabPage
                    If File.Exists(filename) Then
                        ' File number 1 is also used by createLogFiles, and the Finally frees it
                        ' even when reading fails.
                        FileOpen(1, filename, OpenMode.Input, OpenAccess.Read)
                        Try
                            tabsToLoad = CInt(Val(LineInput(1)))
                        Finally
                            FileClose(1)
                        End Try
                    End If

                    If tabsToLoad > 0 Then
                        For i = 0 To tabsToLoad - 1
                            If i = 0 Then
                                tp = CType(TabControl1.SelectedTab, Betting_Assistant.betfairTabPage)
                            Else
                                tp = New betfairTabPage(False, Nothing, 0, 0)
                                MainForm.TabControl1.TabPages.Add(tp)
                            End If
                            tp.autoLoadMarkets(My.Settings.autoLoadMarketsVenuesSeparate, My.Settings.autoLoadMarketsList, "", False)
                        Next
                    End If
                End If
                marketsAutoLoaded = True
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' In each remote file the first line is a version and the remaining lines form the message,
    ''' each followed by a line feed. A new-version alert appears when the remote version is higher
    ''' than programVersion. A bugs alert appears only when the versions are equal and there is at
    ''' least one message line.
    ''' </summary>
    Private Sub checkMessages()

        Try
            ' Carriage returns are removed before splitting on line feeds, so CRLF and LF files
            ' split the same way.
            Dim lines() As String = Split(Replace(getPage("http://www.raldador-software.example/Version_message.txt"), vbCr, ""), vbLf)
            Dim message As String
            Dim i As Integer
            If getVal(lines(0)) > getVal(programVersion) Then
                message = ""
                For i = 1 To lines.Length - 1
                    message = message & lines(i) & vbLf
                Next
                MsgBox(message, MsgBoxStyle.SystemModal, "New version alert")
            End If

            lines = Split(Replace(getPage("http://www.raldador-software.example/Bugs_Message.txt"), vbCr, ""), vbLf)
            If lines.Length > 1 Then
                If getVal(lines(0)) = getVal(programVersion) Then
                    message = ""
                    For i = 1 To lines.Length - 1
                        message = message & lines(i) & vbLf
                    Next
                    MsgBox(message, MsgBoxStyle.SystemModal, "Bugs alert")
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim f As New About
        f.Owner = MainForm
        ' Show is modeless, and the About form stays above MainForm as its owned form.
        f.Show()
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' A new tab is opened only while the market tree can be used.
        If selectMarketTreeFrm.selectMarketTree.Enabled Then newTabPage(True)
    End Sub

    ''' <summary>
    ''' Returns Nothing on any exception, so callers must check the result. The tab is added and
    ''' selected before balance, colours and markets are applied, so those steps act on the new tab.
    ''' Quick-pick loading here always passes False for loading venues separately.
    ''' </summary>
    Function newTabPage(loadMarkets As Boolean) As betfairTabPage
        Try
            Dim tp As betfairTabPage

            tp = New betfairTabPage(False, Nothing, 0, 0)
            TabControl1.TabPages.Add(tp)
            TabControl1.SelectedTab = tp
            BetfairBalance.updateBalance(False)

            setBettingOptionsBackColor()
            If My.Settings.autoLoadQuickPickOnNewTab And loadMarkets Then tp.autoLoadMarkets(False, My.Settings.autoLoadMarketsList, "", False)

            If My.Settings.defaultInterface = 1 Then tp.switchInterfaceClicked(False)

            Return tp
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Private Sub Main_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If TabControl1.TabCount = 0 Then Exit Sub
            ' A selected tab that is not a betfairTabPage makes the cast throw, and the Catch
            ' ignores it.
            CType(TabControl1.SelectedTab, betfairTabPage).positionMarketTree()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only WebException becomes an empty string, and any other exception reaches the caller.
    ''' Connect and read timeouts are 5 seconds each, and caching is disabled so every call hits the
    ''' server.
    ''' </summary>
    Public Function getPage(ByVal url As String) As String

        Try
            Dim HttpWReq As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            HttpWReq.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1)"
            HttpWReq.Timeout = 5000
            HttpWReq.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
            HttpWReq.ReadWriteTimeout = 5000

            Using HttpWResp As HttpWebResponse = CType(HttpWReq.GetResponse(), HttpWebResponse)
                Using Reader As New StreamReader(HttpWResp.GetResponseStream)
                    getPage = Reader.ReadToEnd
                    Reader.Close()
                End Using
                HttpWResp.Close()
            End Using

        Catch ex As WebException
            getPage = ""
        End Try
    End Function

    ''' <summary>
    ''' Opening each file in Output mode creates it or empties it, so each start begins with blank
    ''' logs.
    ''' </summary>
    Private Sub createLogFiles()
        Try
            If Not Directory.Exists(logPath) Then Directory.CreateDirectory(logPath)
            FileOpen(1, logPath & "\Excel_error_log.txt", OpenMode.Output, OpenAccess.Write)
            FileClose(1)

            Dim listener As New Logging.FileLogTraceListener
            listener.Location = Logging.LogFileLocation.Custom
            listener.CustomLocation = logPath
            listener.BaseFileName = "BA_Diagnostic"
            ' The setting is in megabytes, so a value of 5 gives 5 × 1048576 = 5242880 bytes.
            listener.MaxFileSize = My.Settings.maxDiagFileSize * 1048576
            listener.LogFileCreationSchedule = Logging.LogFileCreationScheduleOption.Daily
            ' A new diagnostic file starts each day, and messages are dropped rather than raising
            ' errors when the disk is full.
            listener.DiskSpaceExhaustedBehavior = Logging.DiskSpaceExhaustedOption.DiscardMessages
            Trace.Listeners.Add(listener)

            FileOpen(1, logPath & "\BA_Error_log.txt", OpenMode.Output, OpenAccess.Write)
            FileClose(1)
            FileOpen(1, logPath & "\BA_Excel_Diagnostic.txt", OpenMode.Output, OpenAccess.Write)
            FileClose(1)
            FileOpen(1, logPath & "\Response_Times.txt", OpenMode.Output, OpenAccess.Write)
            FileClose(1)
            FileOpen(1, logPath & "\request_times.txt", OpenMode.Output, OpenAccess.Write)
            FileClose(1)
            FileOpen(1, logPath & "\request_errors.txt", OpenMode.Output, OpenAccess.Write)
            FileClose(1)
        Catch ex As Exception
        End Try
    End Sub
End Class
