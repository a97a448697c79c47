Imports Microsoft.Web.WebView2.Core

''' <summary>
''' A window of its own for a link followed on the historical charts page: it shows popUpUrl.
''' </summary>
Public Class HistoricalChartPopUp
    Inherits Form

    Public popUpUrl As String
    Private WithEvents web As New Microsoft.Web.WebView2.WinForms.WebView2

    Public Sub New()
        Me.Text = "Historical chart"
        Me.Size = New Size(1000, 700)
        Me.StartPosition = FormStartPosition.CenterParent
        web.Dock = DockStyle.Fill
        Me.Controls.Add(web)
    End Sub

    Private Async Sub HistoricalChartPopUp_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Await web.EnsureCoreWebView2Async(webView2Environment)
            If popUpUrl <> "" Then web.CoreWebView2.Navigate(popUpUrl)
        Catch ex As Exception
            logDiagnostic(Nothing, "Historical chart pop-up:" & ex.ToString, Nothing)
        End Try
    End Sub
End Class

''' <summary>
''' The live video of a tab's market on the exchange's site, opened outside the program.
''' </summary>
Public Class BetfairLiveVideoChromePopUp
    ''' <summary>
    ''' The exchange site's market page, which carries the live video; the market id follows.
    ''' </summary>
    Public Const marketPageUrl As String = "https://www.betfair.com/exchange/plus/market/"

    Public Shared Function videoPageUrl(ByVal tb As betfairTabPage) As String
        Return marketPageUrl & If(tb.ausMarket, "2.", "1.") & tb.currentMarketId
    End Function

    ''' <summary>
    ''' Opens the video page as a pop-up window of Chrome, or in the default browser when Chrome
    ''' cannot be started.
    ''' </summary>
    Public Sub showBetfairVideoPopUpDefaultBrowser(ByVal tb As betfairTabPage)
        Dim url As String = videoPageUrl(tb)
        Try
            Process.Start("chrome", "--app=" & url)
        Catch ex As Exception
            Process.Start(url)
        End Try
    End Sub
End Class

''' <summary>
''' Opens a tab's live video in the default browser, outside the program's windows.
''' </summary>
Public Class LaunchExternalLiveStream
    Public Sub New(ByVal tb As betfairTabPage)
        Try
            Process.Start(BetfairLiveVideoChromePopUp.videoPageUrl(tb))
        Catch ex As Exception
            logDiagnostic(tb, "Could not open the live video:" & ex.ToString, Nothing)
        End Try
    End Sub
End Class

''' <summary>
''' Notes on a runner, one text file a runner in a folder a sport under the notes folder of the
''' preferences (horseNotesFolder), or under the settings folder while that is not set.
''' </summary>
Public Class Notes
    Inherits Form

    Public Enum sportEnum
        HorseRacing
        Greyhounds
        Golf
    End Enum

    Private ReadOnly sport As sportEnum
    Private selectionName As String = ""
    Private ReadOnly notesText As New TextBox
    Private ReadOnly okButton As New Button
    Private ReadOnly cancelButton1 As New Button

    Public Sub New(ByVal sport_ As sportEnum)
        sport = sport_
        Me.Size = New Size(420, 320)
        Me.StartPosition = FormStartPosition.CenterParent
        notesText.Multiline = True
        notesText.ScrollBars = ScrollBars.Vertical
        notesText.SetBounds(8, 8, 388, 230)
        notesText.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        okButton.Text = "OK"
        okButton.DialogResult = DialogResult.OK
        okButton.SetBounds(240, 246, 75, 25)
        okButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cancelButton1.Text = "Cancel"
        cancelButton1.DialogResult = DialogResult.Cancel
        cancelButton1.SetBounds(321, 246, 75, 25)
        cancelButton1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Controls.AddRange({notesText, okButton, cancelButton1})
        Me.AcceptButton = Nothing
        Me.CancelButton = cancelButton1
    End Sub

    ''' <summary>
    ''' The file of one runner's notes; characters a file name cannot hold become "_".
    ''' </summary>
    Public Shared Function notesFile(ByVal sport As sportEnum, ByVal selectionName As String) As String
        Dim name As String = selectionName
        For Each c As Char In IO.Path.GetInvalidFileNameChars
            name = name.Replace(c, "_"c)
        Next
        Return IO.Path.Combine(If(My.Settings.horseNotesFolder <> "", My.Settings.horseNotesFolder, Module1.logPath), sport.ToString & "Notes", name & ".txt")
    End Function

    Public Sub loadHorse(ByVal selectionName_ As String)
        selectionName = selectionName_
        Me.Text = "Notes: " & selectionName
        Dim path As String = notesFile(sport, selectionName)
        notesText.Text = If(IO.File.Exists(path), IO.File.ReadAllText(path), "")
    End Sub

    ''' <summary>
    ''' Saves the notes; empty notes delete the runner's file.
    ''' </summary>
    Public Sub saveHorse()
        Dim path As String = notesFile(sport, selectionName)
        If notesText.Text.Trim = "" Then
            If IO.File.Exists(path) Then IO.File.Delete(path)
        Else
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
            IO.File.WriteAllText(path, notesText.Text)
        End If
    End Sub
End Class

''' <summary>
''' Adds or edits a custom coupon of the market tree: a name and the events of the clicked tree
''' node it opens, kept in My.Settings.customTreeCoupons as "tab|name|event~event" entries
''' separated by "#".
''' </summary>
Public Class EditCustomCouponMenu
    Inherits Form

    Private couponTab As String = ""
    Private oldName As String = ""
    Private ReadOnly nameBox As New TextBox
    Private ReadOnly eventsList As New CheckedListBox
    Private WithEvents saveButton As New Button

    Public Sub New()
        Me.Text = "Custom coupon"
        Me.Size = New Size(400, 460)
        Me.StartPosition = FormStartPosition.CenterParent
        nameBox.SetBounds(8, 8, 368, 22)
        eventsList.SetBounds(8, 38, 368, 340)
        eventsList.CheckOnClick = True
        saveButton.Text = "Save"
        saveButton.SetBounds(301, 386, 75, 25)
        Me.Controls.AddRange({nameBox, eventsList, saveButton})
    End Sub

    ''' <summary>
    ''' Lists the events of the clicked tree node, ticking those of the coupon (couponEvents,
    ''' "~"-separated); an empty couponName adds a new coupon.
    ''' </summary>
    Public Sub editMenuItems(ByVal couponTab_ As String, ByVal couponName As String, ByVal couponEvents As String)
        couponTab = couponTab_
        oldName = Replace(couponName, "&&", "&")
        nameBox.Text = oldName
        Dim chosen As New List(Of String)(Split(UCase(couponEvents), "~"))
        eventsList.Items.Clear()
        If Not IsNothing(MainForm.newTabNode) Then
            For Each nde As eventTreeNode In MainForm.newTabNode.Nodes
                Dim ev As String = withoutTime(nde.Text)
                eventsList.Items.Add(ev, chosen.Contains(UCase(ev)))
            Next
        End If
    End Sub

    ''' <summary>
    ''' An event's text without a leading "HH:mm " time, as coupons match it.
    ''' </summary>
    Private Function withoutTime(ByVal s As String) As String
        If Mid(s, 3, 1) = ":" Then Return Trim(Mid(s, 7))
        Return s
    End Function

    Private Sub saveButton_Click(sender As Object, e As EventArgs) Handles saveButton.Click
        Dim name As String = Trim(Replace(Replace(nameBox.Text, "|", ""), "#", ""))
        If name = "" Or eventsList.CheckedItems.Count = 0 Then
            MsgBox("Enter a name and choose at least one event.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        Dim events As New List(Of String)
        For Each ev As Object In eventsList.CheckedItems
            events.Add(ev.ToString)
        Next
        Dim kept As New List(Of String)
        For Each entry As String In Split(My.Settings.customTreeCoupons, "#")
            If entry = "" Then Continue For
            Dim parts() As String = Split(entry, "|")
            If oldName <> "" AndAlso UCase(If(Mid(parts(0), 1, 1) = "*", Mid(parts(0), 2), parts(0))) = UCase(couponTab) AndAlso UCase(parts(1)) = UCase(oldName) Then Continue For
            kept.Add(entry)
        Next
        kept.Add(couponTab & "|" & name & "|" & String.Join("~", events))
        My.Settings.customTreeCoupons = String.Join("#", kept)
        Me.Close()
    End Sub
End Class
