Option Strict On
Option Explicit On

Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' The largest liability a bet may take, 0 for no limit; the start copies it into maximumLiability.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property maxLiability() As Decimal
            Get
                ' The base settings indexer returns an Object, so under Option Strict On the CType
                ' is needed to unbox it as Decimal. While no stored value exists, the "0" declared
                ' in DefaultSettingValueAttribute is converted from its string form, so an unset
                ' limit reads back as 0.
                Return CType(Me("maxLiability"), Decimal)
            End Get
            Set
                ' Writing through the indexer changes only the in-memory value and raises the base
                ' class's SettingChanging and PropertyChanged events. PortableSettingsProvider
                ' receives the value only when the settings are saved. The key string must match
                ' the property name exactly, or the indexer throws
                ' SettingsPropertyNotFoundException.
                Me("maxLiability") = Value
            End Set
        End Property

        ''' <summary>
        ''' The maximum liability applies to each click rather than to the position.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property maxLiabilityPerClick() As Boolean
            Get
                ' The "False" default is converted to Boolean False, so until the user changes it
                ' the limit is read as applying to the whole position.
                Return CType(Me("maxLiabilityPerClick"), Boolean)
            End Get
            Set
                ' Values are matched by the setting name, so renaming this property or its key
                ' string would leave any value saved under the old name unread.
                Me("maxLiabilityPerClick") = Value
            End Set
        End Property

        ''' <summary>
        ''' The stake of a lay at 1000; the start copies it into layAt1000Stake.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property layAt1000Stake() As Decimal
            Get
                ' The "0" default means a fresh profile reads a stake of 0 here until the user
                ' sets one.
                Return CType(Me("layAt1000Stake"), Decimal)
            End Get
            Set
                ' No range check happens on the way in, so a negative or zero stake is stored as
                ' given.
                Me("layAt1000Stake") = Value
            End Set
        End Property

        ''' <summary>
        ''' Lay stakes entered as stake (0), liability (1) or payout (2); the start copies it into stakingMode.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property stakingMode() As Integer
            Get
                ' The value is a plain Integer, and nothing in this property limits it to the
                ' three modes. A stored 3 or -1 comes back unchanged, so code reading it decides
                ' what such a value means.
                Return CType(Me("stakingMode"), Integer)
            End Get
            Set
                ' The mode number is stored exactly as assigned. Writing 1, for example, is read
                ' back as 1 on the next start if the settings were saved.
                Me("stakingMode") = Value
            End Set
        End Property

        ''' <summary>
        ''' Profit and loss shown net of commission; the start copies it into nettProfitAndLoss.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property nettProfitAndLoss() As Boolean
            Get
                ' With the "False" default, profit and loss is read as gross until the option is
                ' switched on.
                Return CType(Me("nettProfitAndLoss"), Boolean)
            End Get
            Set
                Me("nettProfitAndLoss") = Value
            End Set
        End Property

        ''' <summary>
        ''' The sound played when a market is suspended.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property suspendWAV() As String
            Get
                ' The declared default is the empty string, so a profile with no sound chosen
                ' reads back an empty path from this getter.
                Return CType(Me("suspendWAV"), String)
            End Get
            Set
                ' Only the path text is stored. Whether the file exists is not checked here.
                Me("suspendWAV") = Value
            End Set
        End Property

        ''' <summary>
        ''' The market suspended sound is played.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property suspendSoundEnabled() As Boolean
            Get
                ' This flag is a separate setting from suspendWAV. Switching it on leaves the path
                ' as it is, and clearing the path leaves the flag as it is.
                Return CType(Me("suspendSoundEnabled"), Boolean)
            End Get
            Set
                Me("suspendSoundEnabled") = Value
            End Set
        End Property

        ''' <summary>
        ''' The sound played secondsFromEventStartAlert seconds from the event start.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property eventStartWAV() As String
            Get
                ' The seconds before the start that trigger this sound come from another setting,
                ' secondsFromEventStartAlert. Only the file path is held here.
                Return CType(Me("eventStartWAV"), String)
            End Get
            Set
                Me("eventStartWAV") = Value
            End Set
        End Property

        ''' <summary>
        ''' The event start sound is played.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property eventStartSoundEnabled() As Boolean
            Get
                ' The "False" default keeps the event start sound off in a new profile.
                Return CType(Me("eventStartSoundEnabled"), Boolean)
            End Get
            Set
                Me("eventStartSoundEnabled") = Value
            End Set
        End Property

        ''' <summary>
        ''' The sound played when a bet is matched.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property matchedBetAlertWAV() As String
            Get
                ' Like the other sound paths, this one defaults to the empty string and is
                ' returned exactly as it was stored.
                Return CType(Me("matchedBetAlertWAV"), String)
            End Get
            Set
                Me("matchedBetAlertWAV") = Value
            End Set
        End Property

        ''' <summary>
        ''' The matched bet sound is played.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property matchedBetAlertEnabled() As Boolean
            Get
                ' The flag and matchedBetAlertWAV are read independently, so code playing the
                ' sound consults both.
                Return CType(Me("matchedBetAlertEnabled"), Boolean)
            End Get
            Set
                Me("matchedBetAlertEnabled") = Value
            End Set
        End Property

        ''' <summary>
        ''' The sound played when a market turns in play.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property marketInPlayWAV() As String
            Get
                ' The in-play sound path is held as plain text, with the same empty default as the
                ' other sound paths.
                Return CType(Me("marketInPlayWAV"), String)
            End Get
            Set
                Me("marketInPlayWAV") = Value
            End Set
        End Property

        ''' <summary>
        ''' The market in play sound is played.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property marketInPlayWAVEnabled() As Boolean
            Get
                ' This key ends in WAVEnabled, unlike the SoundEnabled or Enabled keys of the
                ' other sounds. The getter and setter must both keep this exact spelling to reach
                ' the stored value.
                Return CType(Me("marketInPlayWAVEnabled"), Boolean)
            End Get
            Set
                Me("marketInPlayWAVEnabled") = Value
            End Set
        End Property

        ''' <summary>
        ''' The folder of the selection notes database.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property horseNotesFolder() As String
            Get
                ' The folder is stored as a plain string, with an empty default and no check that
                ' the folder exists.
                Return CType(Me("horseNotesFolder"), String)
            End Get
            Set
                Me("horseNotesFolder") = Value
            End Set
        End Property

        ''' <summary>
        ''' The user accepts that the tracking data of a third party is used at his own risk.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property tpdTermsAccepted() As Boolean
            Get
                ' The "False" default means a new profile starts with the terms not accepted, and
                ' it stays so until something assigns True.
                Return CType(Me("tpdTermsAccepted"), Boolean)
            End Get
            Set
                Me("tpdTermsAccepted") = Value
            End Set
        End Property

        ''' <summary>
        ''' The tracking data colour of a good value.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("Chartreuse")>
        Public Property tpdGoodColor() As Global.System.Drawing.Color
            Get
                ' Color is a structure, so CType unboxes it. The "Chartreuse" default is a known
                ' colour name turned into a Color by its type converter.
                Return CType(Me("tpdGoodColor"), Global.System.Drawing.Color)
            End Get
            Set
                ' The Color is boxed into the settings store. How it is written out is left to the
                ' settings serialization and PortableSettingsProvider.
                Me("tpdGoodColor") = Value
            End Set
        End Property

        ''' <summary>
        ''' The tracking data colour of a neutral value.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("Orange")>
        Public Property tpdNeutralColor() As Global.System.Drawing.Color
            Get
                ' The "Orange" default is converted from its name in the same way as the other
                ' tracking data colours.
                Return CType(Me("tpdNeutralColor"), Global.System.Drawing.Color)
            End Get
            Set
                Me("tpdNeutralColor") = Value
            End Set
        End Property

        ''' <summary>
        ''' The tracking data colour of a bad value.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("Red")>
        Public Property tpdBadColor() As Global.System.Drawing.Color
            Get
                ' The "Red" default is converted from its name, and any Color assigned later
                ' replaces it.
                Return CType(Me("tpdBadColor"), Global.System.Drawing.Color)
            End Get
            Set
                Me("tpdBadColor") = Value
            End Set
        End Property

        ''' <summary>
        ''' The default back stake of the Preferences dialog.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property defaultBackStake() As Decimal
            Get
                ' The default back stake reads 0 in a new profile. The unboxing CType expects a
                ' Decimal.
                Return CType(Me("defaultBackStake"), Decimal)
            End Get
            Set
                Me("defaultBackStake") = Value
            End Set
        End Property

        ''' <summary>
        ''' The default lay stake of the Preferences dialog.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property defaultLayStake() As Decimal
            Get
                ' The default lay stake is held as a Decimal with a "0" default, like the back
                ' stake.
                Return CType(Me("defaultLayStake"), Decimal)
            End Get
            Set
                Me("defaultLayStake") = Value
            End Set
        End Property

        ''' <summary>
        ''' The default dutch profit of the Preferences dialog.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property defaultDutchProfit() As Decimal
            Get
                ' The default dutch profit follows the same pattern: a Decimal with "0" as its
                ' default.
                Return CType(Me("defaultDutchProfit"), Decimal)
            End Get
            Set
                ' No validation is done, so any Decimal, including a negative one, is stored as
                ' given.
                Me("defaultDutchProfit") = Value
            End Set
        End Property

        ''' <summary>
        ''' The columns ticked in the Preferences' Display columns list (Custom Columns), which the
        ''' grid shows after its own; Nothing for none.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>
        Public Property gridCustomColumns() As Global.System.Collections.Specialized.StringCollection
            Get
                ' This setting has no DefaultSettingValueAttribute, so it has no default
                ' collection. While no value has been stored, CType passes Nothing through, and
                ' callers test for Nothing before reading the list.
                Return CType(Me("gridCustomColumns"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                ' Assigning Nothing puts the setting back to its empty state. Assigning a
                ' collection replaces the stored one as a whole, and the change events are raised
                ' on assignment.
                Me("gridCustomColumns") = Value
            End Set
        End Property

    End Class
End Namespace
