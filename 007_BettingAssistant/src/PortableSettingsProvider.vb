Imports System.Collections.Specialized
Imports System.Configuration
Imports System.IO

''' <summary>
''' Keeps the user's settings in a file of their own in the settings folder, one file a profile, so
''' that they move with that folder. Setting profileName and reloading the settings reads that
''' profile's file; saving writes it.
''' </summary>
Public Class PortableSettingsProvider
    Inherits SettingsProvider

    Private Shared ReadOnly fileLock As New Object

    Public Shared Property settingsFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Raldador Software")

    Public Shared Property profileName As String = "Default"

    Public Overrides Property ApplicationName As String
        Get
            Return My.Application.Info.AssemblyName
        End Get
        Set(value As String)
        End Set
    End Property

    Public Overrides Sub Initialize(ByVal name As String, ByVal config As NameValueCollection)
        MyBase.Initialize(If(String.IsNullOrEmpty(name), "PortableSettingsProvider", name), config)
    End Sub

    Public Shared Function settingsFile(ByVal profile As String) As String
        Return Path.Combine(settingsFolder, "BettingAssistant_" & profile & ".settings")
    End Function

    ''' <summary>
    ''' The profiles that have a settings file, other than "Default", in name order.
    ''' </summary>
    Public Shared Function getProfileNames() As String()
        Dim names As New List(Of String)
        If Directory.Exists(settingsFolder) Then
            For Each f In Directory.GetFiles(settingsFolder, "BettingAssistant_*.settings")
                Dim name As String = Path.GetFileNameWithoutExtension(f).Substring("BettingAssistant_".Length)
                If name <> "" AndAlso Not String.Equals(name, "Default", StringComparison.OrdinalIgnoreCase) Then names.Add(name)
            Next
        End If
        names.Sort(StringComparer.OrdinalIgnoreCase)
        Return names.ToArray
    End Function

    ''' <summary>
    ''' Adds a profile: its file starts as a copy of the current profile's saved settings.
    ''' </summary>
    Public Shared Sub createProfile(ByVal profile As String)
        SyncLock fileLock
            If File.Exists(settingsFile(profile)) Then Return
            writeValues(profile, readValues(profileName))
        End SyncLock
    End Sub

    Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
        Dim saved As Dictionary(Of String, String)
        SyncLock fileLock
            saved = readValues(profileName)
        End SyncLock
        Dim values As New SettingsPropertyValueCollection
        For Each prop As SettingsProperty In collection
            Dim value As New SettingsPropertyValue(prop)
            ' A setting that was never saved keeps the default of its attribute.
            If saved.ContainsKey(prop.Name) Then value.SerializedValue = saved(prop.Name)
            value.IsDirty = False
            values.Add(value)
        Next
        Return values
    End Function

    Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyValueCollection)
        SyncLock fileLock
            Dim saved = readValues(profileName)
            ' A setting that was neither read nor set keeps what its file holds: its value was never built.
            For Each value As SettingsPropertyValue In collection
                If (value.IsDirty OrElse value.Deserialized) AndAlso value.Property.Attributes(GetType(UserScopedSettingAttribute)) IsNot Nothing Then
                    ' A setting still at its default is kept as its default: Mono gives no serialized value for it.
                    If value.UsingDefaultValue AndAlso value.SerializedValue Is Nothing Then
                        saved.Remove(value.Name)
                    Else
                        saved(value.Name) = CStr(value.SerializedValue)
                    End If
                End If
            Next
            writeValues(profileName, saved)
        End SyncLock
    End Sub

    Private Shared Function readValues(ByVal profile As String) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        If File.Exists(settingsFile(profile)) Then
            For Each setting In XDocument.Load(settingsFile(profile)).Root.Elements("setting")
                values(setting.@name) = setting.Value
            Next
        End If
        Return values
    End Function

    Private Shared Sub writeValues(ByVal profile As String, ByVal values As Dictionary(Of String, String))
        Directory.CreateDirectory(settingsFolder)
        Dim root As New XElement("settings")
        For Each pair In values
            root.Add(New XElement("setting", New XAttribute("name", pair.Key), pair.Value))
        Next
        root.Save(settingsFile(profile))
    End Sub
End Class
