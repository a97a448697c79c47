Option Strict On
Option Explicit On

Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Quick pick lists leave out markets whose name includes any of these strings, one a line.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property quickPickExcludeText() As String
            Get
                Return CType(Me("quickPickExcludeText"), String)
            End Get
            Set
                Me("quickPickExcludeText") = Value
            End Set
        End Property
    End Class
End Namespace
