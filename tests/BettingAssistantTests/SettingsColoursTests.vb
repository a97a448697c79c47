Imports System.IO
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' Colours of a fresh profile through a save, with the settings in a folder of the test's own.
''' </summary>
Public Class SettingsColoursTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly savedFolder As String = PortableSettingsProvider.settingsFolder

    Public Sub New()
        PortableSettingsProvider.settingsFolder = folder
        PortableSettingsProvider.profileName = "Default"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        PortableSettingsProvider.settingsFolder = savedFolder
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub FreshProfileSavedAndReadBackKeepsItsDefaultColours()
        Dim settings As New Betting_Assistant.My.MySettings()
        Dim statusColour As Color = settings.statusBarForeColor
        Dim optionsColour As Color = settings.bettingOptionsForeColor
        settings.Save()

        Dim fresh As New Betting_Assistant.My.MySettings()

        Assert.NotEqual(Color.Empty, statusColour)
        Assert.Equal(statusColour, fresh.statusBarForeColor)
        Assert.Equal(optionsColour, fresh.bettingOptionsForeColor)
    End Sub
End Class
