Imports System.IO
Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The Preferences dialog, opened as the menu opens it, against a market tab that was made with
''' prices not streamed and no custom columns (MarketTabFixture): OK shows what was changed on the
''' open tab at once and tells the windows once, after its save; Cancel changes nothing; the matched
''' bet sound's Preview plays the file in its box (the diagnostic log says played or why not).
''' </summary>
Public Class PreferencesApplyTests
    Implements IDisposable

    Private ReadOnly settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly savedFolder As String = PortableSettingsProvider.settingsFolder
    Private ReadOnly fixture As MarketTabFixture
    Private ReadOnly tb As betfairTabPage
    Private ReadOnly streamedAtChange As New List(Of Boolean)

    Public Sub New()
        PortableSettingsProvider.settingsFolder = folder
        settings.streamPrices = False
        settings.gridCustomColumns = New Specialized.StringCollection
        fixture = New MarketTabFixture
        tb = fixture.tab
        MarketTabTests.stopRefresh(tb)
        tb.refreshPricesObj.requestRefreshWait()
        AddHandler Preferences.preferencesChanged, AddressOf preferencesChanged
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Preferences.preferencesChanged, AddressOf preferencesChanged
        fixture.Dispose()
        PortableSettingsProvider.settingsFolder = savedFolder
        settings.Reload()
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
    End Sub

    Private Sub preferencesChanged()
        streamedAtChange.Add(settings.streamPrices)
    End Sub

    ''' <summary>
    ''' Shows the preferences as a dialog; once shown, ticks Stream prices and the Total Matched
    ''' column and clicks the button given.
    ''' </summary>
    Private Sub tickAndClick(ByVal button As Func(Of Preferences, Button))
        Using prefs As New Preferences()
            AddHandler prefs.Shown, Sub()
                                        prefs.StreamPricesCB.Checked = True
                                        prefs.CheckedListBox1.SetItemChecked(prefs.CheckedListBox1.Items.IndexOf("Total Matched"), True)
                                        MarketTabTests.click(button(prefs))
                                    End Sub
            prefs.ShowDialog(MainForm)
        End Using
    End Sub

    <Fact>
    Public Sub ok_shows_the_full_stream_box_and_the_ticked_column_on_the_open_tab_at_once()
        Assert.False(tb.fullStreamCheckBox.Visible)
        tickAndClick(Function(p) p.Button2)
        Assert.Equal({True}, streamedAtChange)
        Assert.True(tb.fullStreamCheckBox.Visible)
        Assert.True(tb.gridInterface.grid.Columns.Contains("total matched"))
    End Sub

    <Fact>
    Public Sub cancel_changes_nothing()
        tickAndClick(Function(p) p.Button3)
        Assert.Empty(streamedAtChange)
        Assert.False(settings.streamPrices)
        Assert.False(tb.fullStreamCheckBox.Visible)
        Assert.False(tb.gridInterface.grid.Columns.Contains("total matched"))
    End Sub

    <Fact>
    Public Sub the_matched_sound_is_previewed()
        Dim wav As String = Path.Combine(folder, "missing.wav")
        Using log As New StringWriter, listener As New TextWriterTraceListener(log)
            Trace.Listeners.Add(listener)
            Using prefs As New Preferences()
                prefs.Show()
                prefs.MatchedBetAlertWAV.Text = wav
                MarketTabTests.click(prefs.Button8)
            End Using
            Trace.Listeners.Remove(listener)
            Assert.Contains("Sound not played (", log.ToString)
            Assert.EndsWith(": " & wav, log.ToString.TrimEnd)
        End Using
    End Sub

End Class
