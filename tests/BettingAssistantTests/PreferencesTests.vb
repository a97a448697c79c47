Imports System.IO
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The Preferences dialog shows a setting, and its OK button saves the changed control back, with
''' the settings in a folder of the test's own.
''' </summary>
Public Class PreferencesTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own GUID-named temporary folder, so its saved settings go nowhere
    ''' shared and Dispose can delete the folder whole.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly savedFolder As String = PortableSettingsProvider.settingsFolder
    Private ReadOnly settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
    ''' <summary>
    ''' Captured before the test sets 100, so Dispose can restore the value held in memory.
    ''' </summary>
    Private ReadOnly savedExcludeBelow As Decimal = settings.excludeBelowTotalMatched
    Private changedEvents As Integer

    Public Sub New()
        WindowErrors.writeOut()
        ' The provider is pointed at the test's folder before anything is saved, so OK's save
        ' writes there.
        PortableSettingsProvider.settingsFolder = folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        settings.excludeBelowTotalMatched = savedExcludeBelow
        PortableSettingsProvider.settingsFolder = savedFolder
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub OkSavesTheChangedControlToTheSettings()
        settings.excludeBelowTotalMatched = 100
        AddHandler Preferences.preferencesChanged, AddressOf countChange
        Try
            Using prefs As New Preferences()
                prefs.Show()
                Assert.Equal(100D, getVal(prefs.ExcludeBelowTotal.Text))
                prefs.ExcludeBelowTotal.Text = "250"
                prefs.Button2.PerformClick()
                ' OK may already have closed and disposed the form.
                If Not prefs.IsDisposed Then prefs.Close()
            End Using
        Finally
            ' Detached even if an assertion fails, so the counter never sees events from other
            ' tests.
            RemoveHandler Preferences.preferencesChanged, AddressOf countChange
        End Try

        Assert.Equal(250D, settings.excludeBelowTotalMatched)
        ' A fresh settings object reads the stored values anew, so 250 here shows OK saved it and
        ' did not only change memory.
        Assert.Equal(250D, New Betting_Assistant.My.MySettings().excludeBelowTotalMatched)
        ' One OK raises the change event exactly once.
        Assert.Equal(1, changedEvents)
    End Sub

    Private Sub countChange()
        changedEvents += 1
    End Sub
End Class
