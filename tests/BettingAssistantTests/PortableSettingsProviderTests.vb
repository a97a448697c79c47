Imports System.IO
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The program's settings saved and read back through PortableSettingsProvider, in a folder of the
''' test's own.
''' </summary>
Public Class PortableSettingsProviderTests
    Implements IDisposable

    ''' <summary>
    ''' A new GUID gives each test its own temporary folder, so saved files never meet those of
    ''' another test or run.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This is kept so that Dispose can restore the folder the rest of the program uses.
    ''' </summary>
    Private ReadOnly savedFolder As String = PortableSettingsProvider.settingsFolder

    Public Sub New()
        ' The folder is set before any MySettings is created, so every save and read below uses
        ' this folder.
        PortableSettingsProvider.settingsFolder = folder
        PortableSettingsProvider.profileName = "Default"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        PortableSettingsProvider.settingsFolder = savedFolder
        ' The second test switches to "Second", so this resets the profile and the next test
        ' starts in Default.
        PortableSettingsProvider.profileName = "Default"
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub ChangedSettingIsReadBackByAFreshInstanceAndUnreadOnesKeepTheirDefaults()
        Dim settings As New Betting_Assistant.My.MySettings()
        Dim defaultColour = settings.backOddsColor
        ' Changes go through a second instance, so settings still holds the values read before the
        ' save.
        Dim other As New Betting_Assistant.My.MySettings()
        other.keepInPlayByDefault = Not settings.keepInPlayByDefault
        other.gridFontName = "Courier New"
        other.Save()

        ' This new instance must read the saved file, not the memory of the instance that wrote
        ' it.
        Dim fresh As New Betting_Assistant.My.MySettings()

        Assert.Equal(Not settings.keepInPlayByDefault, fresh.keepInPlayByDefault)
        Assert.Equal("Courier New", fresh.gridFontName)
        Assert.Equal(defaultColour, fresh.backOddsColor)
    End Sub

    <Fact>
    Public Sub SecondProfileKeepsItsOwnValue()
        Dim first As New Betting_Assistant.My.MySettings()
        first.gridFontName = "Arial Narrow"
        first.Save()
        ' The assertion after the switch checks that the new profile starts with the value Default
        ' had saved.
        PortableSettingsProvider.createProfile("Second")
        PortableSettingsProvider.profileName = "Second"
        Dim second As New Betting_Assistant.My.MySettings()
        Assert.Equal("Arial Narrow", second.gridFontName)
        second.gridFontName = "Courier New"
        second.Save()

        PortableSettingsProvider.profileName = "Default"
        Assert.Equal("Arial Narrow", New Betting_Assistant.My.MySettings().gridFontName)
        PortableSettingsProvider.profileName = "Second"
        Assert.Equal("Courier New", New Betting_Assistant.My.MySettings().gridFontName)
    End Sub
End Class
