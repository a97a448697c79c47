Option Strict On
Option Explicit On


Namespace My
    
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property allBetfairChartsH() As Integer
            Get
                Return CType(Me("allBetfairChartsH"),Integer)
            End Get
            Set
                Me("allBetfairChartsH") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property allBetfairChartsW() As Integer
            Get
                Return CType(Me("allBetfairChartsW"),Integer)
            End Get
            Set
                Me("allBetfairChartsW") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property allBetfairChartsX() As Integer
            Get
                Return CType(Me("allBetfairChartsX"),Integer)
            End Get
            Set
                Me("allBetfairChartsX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property allBetfairChartsY() As Integer
            Get
                Return CType(Me("allBetfairChartsY"),Integer)
            End Get
            Set
                Me("allBetfairChartsY") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property allowKeepBetsPlacedInPlay() As Boolean
            Get
                Return CType(Me("allowKeepBetsPlacedInPlay"),Boolean)
            End Get
            Set
                Me("allowKeepBetsPlacedInPlay") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property altBackStake() As Decimal
            Get
                Return CType(Me("altBackStake"),Decimal)
            End Get
            Set
                Me("altBackStake") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property altLayStake() As Decimal
            Get
                Return CType(Me("altLayStake"),Decimal)
            End Get
            Set
                Me("altLayStake") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property altLevelProfitEnabled() As Boolean
            Get
                Return CType(Me("altLevelProfitEnabled"),Boolean)
            End Get
            Set
                Me("altLevelProfitEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property altLevelProfitOffsetOpposing() As Boolean
            Get
                Return CType(Me("altLevelProfitOffsetOpposing"),Boolean)
            End Get
            Set
                Me("altLevelProfitOffsetOpposing") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property altLevelProfitTickOffset() As Integer
            Get
                Return CType(Me("altLevelProfitTickOffset"),Integer)
            End Get
            Set
                Me("altLevelProfitTickOffset") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property autoAdjustPerformance() As Boolean
            Get
                Return CType(Me("autoAdjustPerformance"),Boolean)
            End Get
            Set
                Me("autoAdjustPerformance") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoBackStake1() As Decimal
            Get
                Return CType(Me("AutoBackStake1"),Decimal)
            End Get
            Set
                Me("AutoBackStake1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoBackStake2() As Decimal
            Get
                Return CType(Me("AutoBackStake2"),Decimal)
            End Get
            Set
                Me("AutoBackStake2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoBackStake3() As Decimal
            Get
                Return CType(Me("AutoBackStake3"),Decimal)
            End Get
            Set
                Me("AutoBackStake3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoBackStake4() As Decimal
            Get
                Return CType(Me("AutoBackStake4"),Decimal)
            End Get
            Set
                Me("AutoBackStake4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoBackStake5() As Decimal
            Get
                Return CType(Me("AutoBackStake5"),Decimal)
            End Get
            Set
                Me("AutoBackStake5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoBackStake6() As Decimal
            Get
                Return CType(Me("AutoBackStake6"),Decimal)
            End Get
            Set
                Me("AutoBackStake6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoLayStake1() As Decimal
            Get
                Return CType(Me("AutoLayStake1"),Decimal)
            End Get
            Set
                Me("AutoLayStake1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoLayStake2() As Decimal
            Get
                Return CType(Me("AutoLayStake2"),Decimal)
            End Get
            Set
                Me("AutoLayStake2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoLayStake3() As Decimal
            Get
                Return CType(Me("AutoLayStake3"),Decimal)
            End Get
            Set
                Me("AutoLayStake3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoLayStake4() As Decimal
            Get
                Return CType(Me("AutoLayStake4"),Decimal)
            End Get
            Set
                Me("AutoLayStake4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoLayStake5() As Decimal
            Get
                Return CType(Me("AutoLayStake5"),Decimal)
            End Get
            Set
                Me("AutoLayStake5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoLayStake6() As Decimal
            Get
                Return CType(Me("AutoLayStake6"),Decimal)
            End Get
            Set
                Me("AutoLayStake6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property autoLoadMarketsList() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("autoLoadMarketsList"),Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("autoLoadMarketsList") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property autoLoadMarketsVenuesSeparate() As Boolean
            Get
                Return CType(Me("autoLoadMarketsVenuesSeparate"),Boolean)
            End Get
            Set
                Me("autoLoadMarketsVenuesSeparate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property autoLogon() As Boolean
            Get
                Return CType(Me("autoLogon"),Boolean)
            End Get
            Set
                Me("autoLogon") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property autoRefreshBFChart() As Boolean
            Get
                Return CType(Me("autoRefreshBFChart"),Boolean)
            End Get
            Set
                Me("autoRefreshBFChart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoStake1() As Integer
            Get
                Return CType(Me("AutoStake1"),Integer)
            End Get
            Set
                Me("AutoStake1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoStake2() As Integer
            Get
                Return CType(Me("AutoStake2"),Integer)
            End Get
            Set
                Me("AutoStake2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoStake3() As Integer
            Get
                Return CType(Me("AutoStake3"),Integer)
            End Get
            Set
                Me("AutoStake3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoStake4() As Integer
            Get
                Return CType(Me("AutoStake4"),Integer)
            End Get
            Set
                Me("AutoStake4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoStake5() As Integer
            Get
                Return CType(Me("AutoStake5"),Integer)
            End Get
            Set
                Me("AutoStake5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoStake6() As Integer
            Get
                Return CType(Me("AutoStake6"),Integer)
            End Get
            Set
                Me("AutoStake6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoStake7() As Integer
            Get
                Return CType(Me("AutoStake7"),Integer)
            End Get
            Set
                Me("AutoStake7") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AutoStake8() As Integer
            Get
                Return CType(Me("AutoStake8"),Integer)
            End Get
            Set
                Me("AutoStake8") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property autoUserNameStr() As String
            Get
                Return CType(Me("autoUserNameStr"),String)
            End Get
            Set
                Me("autoUserNameStr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("200, 208, 228")>  _
        Public Property backOddsColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("backOddsColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("backOddsColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute(".com")>  _
        Public Property betdaqServer() As String
            Get
                Return CType(Me("betdaqServer"),String)
            End Get
            Set
                Me("betdaqServer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("200, 200, 200")>  _
        Public Property betsManagerBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("betsManagerBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("betsManagerBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property betsManagerForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("betsManagerForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("betsManagerForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30000")>  _
        Public Property betsTimeout() As Integer
            Get
                Return CType(Me("betsTimeout"),Integer)
            End Get
            Set
                Me("betsTimeout") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("200, 208, 228")>  _
        Public Property bettingOptionsBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("bettingOptionsBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("bettingOptionsBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property bettingOptionsForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("bettingOptionsForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("bettingOptionsForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property bollingerFillColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("bollingerFillColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("bollingerFillColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property bollingerNoFill() As Boolean
            Get
                Return CType(Me("bollingerNoFill"),Boolean)
            End Get
            Set
                Me("bollingerNoFill") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property bollingerOuterColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("bollingerOuterColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("bollingerOuterColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property calcTickPercAsDecimal() As Boolean
            Get
                Return CType(Me("calcTickPercAsDecimal"),Boolean)
            End Get
            Set
                Me("calcTickPercAsDecimal") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property candleMACD() As Boolean
            Get
                Return CType(Me("candleMACD"),Boolean)
            End Get
            Set
                Me("candleMACD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Silver")>  _
        Public Property chartAxisColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("chartAxisColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("chartAxisColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property chartBollingerBandsColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("chartBollingerBandsColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("chartBollingerBandsColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property chartPosition() As String
            Get
                Return CType(Me("chartPosition"),String)
            End Get
            Set
                Me("chartPosition") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property chartShowSelectionDropDown() As Boolean
            Get
                Return CType(Me("chartShowSelectionDropDown"),Boolean)
            End Get
            Set
                Me("chartShowSelectionDropDown") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("8000")>  _
        Public Property comPort() As String
            Get
                Return CType(Me("comPort"),String)
            End Get
            Set
                Me("comPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property crossMatching() As Boolean
            Get
                Return CType(Me("crossMatching"),Boolean)
            End Get
            Set
                Me("crossMatching") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ctrlKeyOverridesVerifyBet() As Boolean
            Get
                Return CType(Me("ctrlKeyOverridesVerifyBet"),Boolean)
            End Get
            Set
                Me("ctrlKeyOverridesVerifyBet") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property defaultChart() As Integer
            Get
                Return CType(Me("defaultChart"),Integer)
            End Get
            Set
                Me("defaultChart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property deleteKeyCloseCouponMarket() As Boolean
            Get
                Return CType(Me("deleteKeyCloseCouponMarket"),Boolean)
            End Get
            Set
                Me("deleteKeyCloseCouponMarket") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property displayKeepBetOptions() As Boolean
            Get
                Return CType(Me("displayKeepBetOptions"),Boolean)
            End Get
            Set
                Me("displayKeepBetOptions") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property displayLiveVideoPopUpFromChromeBrowser() As Boolean
            Get
                Return CType(Me("displayLiveVideoPopUpFromChromeBrowser"),Boolean)
            End Get
            Set
                Me("displayLiveVideoPopUpFromChromeBrowser") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property enableTriggeredBetting() As Boolean
            Get
                Return CType(Me("enableTriggeredBetting"),Boolean)
            End Get
            Set
                Me("enableTriggeredBetting") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property excelAutoSelectFirstMarket() As Boolean
            Get
                Return CType(Me("excelAutoSelectFirstMarket"),Boolean)
            End Get
            Set
                Me("excelAutoSelectFirstMarket") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property excelBelowMinBetBatchSize() As Integer
            Get
                Return CType(Me("excelBelowMinBetBatchSize"),Integer)
            End Get
            Set
                Me("excelBelowMinBetBatchSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property excelExportQuickPick() As Boolean
            Get
                Return CType(Me("excelExportQuickPick"),Boolean)
            End Get
            Set
                Me("excelExportQuickPick") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property excelLogCurrentBets() As Boolean
            Get
                Return CType(Me("excelLogCurrentBets"),Boolean)
            End Get
            Set
                Me("excelLogCurrentBets") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property excludeBelowTotalMatched() As Decimal
            Get
                Return CType(Me("excludeBelowTotalMatched"),Decimal)
            End Get
            Set
                Me("excludeBelowTotalMatched") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property externalBetfairLiveStreamForm() As Boolean
            Get
                Return CType(Me("externalBetfairLiveStreamForm"),Boolean)
            End Get
            Set
                Me("externalBetfairLiveStreamForm") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property F11TogglesTickOffset() As Boolean
            Get
                Return CType(Me("F11TogglesTickOffset"),Boolean)
            End Get
            Set
                Me("F11TogglesTickOffset") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property F12TogglesStopLoss() As Boolean
            Get
                Return CType(Me("F12TogglesStopLoss"),Boolean)
            End Get
            Set
                Me("F12TogglesStopLoss") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property F3CancelsUnmatched() As Boolean
            Get
                Return CType(Me("F3CancelsUnmatched"),Boolean)
            End Get
            Set
                Me("F3CancelsUnmatched") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property F4TogglesCrossMatching() As Boolean
            Get
                Return CType(Me("F4TogglesCrossMatching"),Boolean)
            End Get
            Set
                Me("F4TogglesCrossMatching") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property gridAltReverseOdds() As Boolean
            Get
                Return CType(Me("gridAltReverseOdds"),Boolean)
            End Get
            Set
                Me("gridAltReverseOdds") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property gridCancelBackBetsHotKeyEnabled() As Boolean
            Get
                Return CType(Me("gridCancelBackBetsHotKeyEnabled"),Boolean)
            End Get
            Set
                Me("gridCancelBackBetsHotKeyEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property gridCancelLayBetsHotKeyEnabled() As Boolean
            Get
                Return CType(Me("gridCancelLayBetsHotKeyEnabled"),Boolean)
            End Get
            Set
                Me("gridCancelLayBetsHotKeyEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property gridFlashLastPriceMatched() As Boolean
            Get
                Return CType(Me("gridFlashLastPriceMatched"),Boolean)
            End Get
            Set
                Me("gridFlashLastPriceMatched") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("240, 240, 240")>  _
        Public Property gridInterfaceBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("gridInterfaceBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("gridInterfaceBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property gridInterfaceForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("gridInterfaceForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("gridInterfaceForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property gridStakeHotKeysEnabled() As Boolean
            Get
                Return CType(Me("gridStakeHotKeysEnabled"),Boolean)
            End Get
            Set
                Me("gridStakeHotKeysEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property hideSelectionHotKeyEnabled() As Boolean
            Get
                Return CType(Me("hideSelectionHotKeyEnabled"),Boolean)
            End Get
            Set
                Me("hideSelectionHotKeyEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property highlightLast60SecsTradedVolLadder() As Boolean
            Get
                Return CType(Me("highlightLast60SecsTradedVolLadder"),Boolean)
            End Get
            Set
                Me("highlightLast60SecsTradedVolLadder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property hiliteCrossMatching() As Boolean
            Get
                Return CType(Me("hiliteCrossMatching"),Boolean)
            End Get
            Set
                Me("hiliteCrossMatching") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property hiliteFavs() As Boolean
            Get
                Return CType(Me("hiliteFavs"),Boolean)
            End Get
            Set
                Me("hiliteFavs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeAgeWeightInExcel() As Boolean
            Get
                Return CType(Me("includeAgeWeightInExcel"),Boolean)
            End Get
            Set
                Me("includeAgeWeightInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeAvgLastMatchedInExcel() As Boolean
            Get
                Return CType(Me("includeAvgLastMatchedInExcel"),Boolean)
            End Get
            Set
                Me("includeAvgLastMatchedInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeDaysSinceLastRunInExcel() As Boolean
            Get
                Return CType(Me("includeDaysSinceLastRunInExcel"),Boolean)
            End Get
            Set
                Me("includeDaysSinceLastRunInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeDogMFInExcel() As Boolean
            Get
                Return CType(Me("includeDogMFInExcel"),Boolean)
            End Get
            Set
                Me("includeDogMFInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeFormInExcel() As Boolean
            Get
                Return CType(Me("includeFormInExcel"),Boolean)
            End Get
            Set
                Me("includeFormInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeGoingInExcel() As Boolean
            Get
                Return CType(Me("includeGoingInExcel"),Boolean)
            End Get
            Set
                Me("includeGoingInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeHistoricTradedVolume() As Boolean
            Get
                Return CType(Me("includeHistoricTradedVolume"),Boolean)
            End Get
            Set
                Me("includeHistoricTradedVolume") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeJockeyClaimInExcel() As Boolean
            Get
                Return CType(Me("includeJockeyClaimInExcel"),Boolean)
            End Get
            Set
                Me("includeJockeyClaimInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeJockeyInExcel() As Boolean
            Get
                Return CType(Me("includeJockeyInExcel"),Boolean)
            End Get
            Set
                Me("includeJockeyInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includePreSettledInfoInExcelBetResults() As Boolean
            Get
                Return CType(Me("includePreSettledInfoInExcelBetResults"),Boolean)
            End Get
            Set
                Me("includePreSettledInfoInExcelBetResults") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeRaceCardNrInExcel() As Boolean
            Get
                Return CType(Me("includeRaceCardNrInExcel"),Boolean)
            End Get
            Set
                Me("includeRaceCardNrInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeSelecIDInExcel() As Boolean
            Get
                Return CType(Me("includeSelecIDInExcel"),Boolean)
            End Get
            Set
                Me("includeSelecIDInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeSilksDescInExcel() As Boolean
            Get
                Return CType(Me("includeSilksDescInExcel"),Boolean)
            End Get
            Set
                Me("includeSilksDescInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeSilksURLInExcel() As Boolean
            Get
                Return CType(Me("includeSilksURLInExcel"),Boolean)
            End Get
            Set
                Me("includeSilksURLInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeSPInExcel() As Boolean
            Get
                Return CType(Me("includeSPInExcel"),Boolean)
            End Get
            Set
                Me("includeSPInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeStallDrawInExcel() As Boolean
            Get
                Return CType(Me("includeStallDrawInExcel"),Boolean)
            End Get
            Set
                Me("includeStallDrawInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeTennisScoresInExcel() As Boolean
            Get
                Return CType(Me("includeTennisScoresInExcel"),Boolean)
            End Get
            Set
                Me("includeTennisScoresInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeTPDInExcel() As Boolean
            Get
                Return CType(Me("includeTPDInExcel"),Boolean)
            End Get
            Set
                Me("includeTPDInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeTrainerInExcel() As Boolean
            Get
                Return CType(Me("includeTrainerInExcel"),Boolean)
            End Get
            Set
                Me("includeTrainerInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeWearingInExcel() As Boolean
            Get
                Return CType(Me("includeWearingInExcel"),Boolean)
            End Get
            Set
                Me("includeWearingInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Green")>  _
        Public Property inRunningTabBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("inRunningTabBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("inRunningTabBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("White")>  _
        Public Property inRunningTabForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("inRunningTabForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("inRunningTabForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ladderCancelBackBetsHotKeyEnabled() As Boolean
            Get
                Return CType(Me("ladderCancelBackBetsHotKeyEnabled"),Boolean)
            End Get
            Set
                Me("ladderCancelBackBetsHotKeyEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ladderCancelLayBetsHotKeyEnabled() As Boolean
            Get
                Return CType(Me("ladderCancelLayBetsHotKeyEnabled"),Boolean)
            End Get
            Set
                Me("ladderCancelLayBetsHotKeyEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial")>  _
        Public Property ladderFont() As String
            Get
                Return CType(Me("ladderFont"),String)
            End Get
            Set
                Me("ladderFont") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("240, 240, 240")>  _
        Public Property LadderGridColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("LadderGridColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("LadderGridColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ladderHiliteCrossover() As Boolean
            Get
                Return CType(Me("ladderHiliteCrossover"),Boolean)
            End Get
            Set
                Me("ladderHiliteCrossover") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("White")>  _
        Public Property ladderInterfaceBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("ladderInterfaceBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ladderInterfaceBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property ladderInterfaceForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("ladderInterfaceForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ladderInterfaceForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property ladderLastPriceChartLineWidth() As Integer
            Get
                Return CType(Me("ladderLastPriceChartLineWidth"),Integer)
            End Get
            Set
                Me("ladderLastPriceChartLineWidth") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ladderLevelProfitEnabled() As Boolean
            Get
                Return CType(Me("ladderLevelProfitEnabled"),Boolean)
            End Get
            Set
                Me("ladderLevelProfitEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property ladderPopColumns() As Decimal
            Get
                Return CType(Me("ladderPopColumns"),Decimal)
            End Get
            Set
                Me("ladderPopColumns") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ladderPopUp_X() As Integer
            Get
                Return CType(Me("ladderPopUp_X"),Integer)
            End Get
            Set
                Me("ladderPopUp_X") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ladderPopUp_Y() As Integer
            Get
                Return CType(Me("ladderPopUp_Y"),Integer)
            End Get
            Set
                Me("ladderPopUp_Y") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ladderPopUpHeight() As Integer
            Get
                Return CType(Me("ladderPopUpHeight"),Integer)
            End Get
            Set
                Me("ladderPopUpHeight") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?><ArrayOfString><string>0.2</string><string>0.5</string><string>1</string><string>2</string><string>5</string><string>10</string><string>20</string><string>30</string><string>50</string><string>100</string></ArrayOfString>")>  _
        Public Property ladderPopUpRefreshRates() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("ladderPopUpRefreshRates"),Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("ladderPopUpRefreshRates") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property ladderPopUpRows() As Decimal
            Get
                Return CType(Me("ladderPopUpRows"),Decimal)
            End Get
            Set
                Me("ladderPopUpRows") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ladderPopupShowTransCounter() As Boolean
            Get
                Return CType(Me("ladderPopupShowTransCounter"),Boolean)
            End Get
            Set
                Me("ladderPopupShowTransCounter") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ladderPopUpWidth() As Integer
            Get
                Return CType(Me("ladderPopUpWidth"),Integer)
            End Get
            Set
                Me("ladderPopUpWidth") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Blue")>  _
        Public Property ladderPricesBackColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("ladderPricesBackColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ladderPricesBackColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("White")>  _
        Public Property ladderPricesForeColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("ladderPricesForeColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ladderPricesForeColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ladderStakeHotKeysEnabled() As Boolean
            Get
                Return CType(Me("ladderStakeHotKeysEnabled"),Boolean)
            End Get
            Set
                Me("ladderStakeHotKeysEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ladderTakeLevelProfitHotKeyEnabled() As Boolean
            Get
                Return CType(Me("ladderTakeLevelProfitHotKeyEnabled"),Boolean)
            End Get
            Set
                Me("ladderTakeLevelProfitHotKeyEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("RoyalBlue")>  _
        Public Property lastPriceMatchedColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("lastPriceMatchedColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("lastPriceMatchedColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property lastRaldadorMessageId() As Long
            Get
                Return CType(Me("lastRaldadorMessageId"),Long)
            End Get
            Set
                Me("lastRaldadorMessageId") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("228, 184, 214")>  _
        Public Property layOddsColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("layOddsColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("layOddsColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property levelProfitChartInLevelProfit() As Boolean
            Get
                Return CType(Me("levelProfitChartInLevelProfit"),Boolean)
            End Get
            Set
                Me("levelProfitChartInLevelProfit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property loadWinAndPlaceInPairs() As Boolean
            Get
                Return CType(Me("loadWinAndPlaceInPairs"),Boolean)
            End Get
            Set
                Me("loadWinAndPlaceInPairs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property macdAverageColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("macdAverageColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("macdAverageColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property macdColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("macdColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("macdColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property macdDiffColour() As Global.System.Drawing.Color
            Get
                Return CType(Me("macdDiffColour"),Global.System.Drawing.Color)
            End Get
            Set
                Me("macdDiffColour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property macdFast() As Integer
            Get
                Return CType(Me("macdFast"),Integer)
            End Get
            Set
                Me("macdFast") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property macdSlow() As Integer
            Get
                Return CType(Me("macdSlow"),Integer)
            End Get
            Set
                Me("macdSlow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property macdSmooth() As Integer
            Get
                Return CType(Me("macdSmooth"),Integer)
            End Get
            Set
                Me("macdSmooth") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("200, 200, 200")>  _
        Public Property mainMenuBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("mainMenuBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("mainMenuBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property mainMenuForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("mainMenuForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("mainMenuForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("240, 240, 240")>  _
        Public Property marketTreeBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("marketTreeBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("marketTreeBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property marketTreeForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("marketTreeForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("marketTreeForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property maxDiagFileSize() As Integer
            Get
                Return CType(Me("maxDiagFileSize"),Integer)
            End Get
            Set
                Me("maxDiagFileSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property maxLiabPopupEnabled() As Boolean
            Get
                Return CType(Me("maxLiabPopupEnabled"),Boolean)
            End Get
            Set
                Me("maxLiabPopupEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property minBetsTimeout() As Integer
            Get
                Return CType(Me("minBetsTimeout"),Integer)
            End Get
            Set
                Me("minBetsTimeout") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property mouseWheelScrollsGrid() As Boolean
            Get
                Return CType(Me("mouseWheelScrollsGrid"),Boolean)
            End Get
            Set
                Me("mouseWheelScrollsGrid") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property myBetsAverageOdds() As Boolean
            Get
                Return CType(Me("myBetsAverageOdds"),Boolean)
            End Get
            Set
                Me("myBetsAverageOdds") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property myBetsDisplayed() As Boolean
            Get
                Return CType(Me("myBetsDisplayed"),Boolean)
            End Get
            Set
                Me("myBetsDisplayed") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property myBetsSelectionNameClickPlacesBet() As Boolean
            Get
                Return CType(Me("myBetsSelectionNameClickPlacesBet"),Boolean)
            End Get
            Set
                Me("myBetsSelectionNameClickPlacesBet") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property NZCustomer() As Boolean
            Get
                Return CType(Me("NZCustomer"),Boolean)
            End Get
            Set
                Me("NZCustomer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ohlcMACD() As Boolean
            Get
                Return CType(Me("ohlcMACD"),Boolean)
            End Get
            Set
                Me("ohlcMACD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property pageUpDownCouponKey() As Boolean
            Get
                Return CType(Me("pageUpDownCouponKey"),Boolean)
            End Get
            Set
                Me("pageUpDownCouponKey") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30000")>  _
        Public Property pricesTimeout() As Integer
            Get
                Return CType(Me("pricesTimeout"),Integer)
            End Get
            Set
                Me("pricesTimeout") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("240, 240, 240")>  _
        Public Property quickPickBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("quickPickBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("quickPickBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property quickPickForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("quickPickForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("quickPickForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property quickPickOnlyToday() As Boolean
            Get
                Return CType(Me("quickPickOnlyToday"),Boolean)
            End Get
            Set
                Me("quickPickOnlyToday") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property rememberChartPosition() As Boolean
            Get
                Return CType(Me("rememberChartPosition"),Boolean)
            End Get
            Set
                Me("rememberChartPosition") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property rememberPlaceBetPosition() As Boolean
            Get
                Return CType(Me("rememberPlaceBetPosition"),Boolean)
            End Get
            Set
                Me("rememberPlaceBetPosition") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property retainQuickPickList() As Boolean
            Get
                Return CType(Me("retainQuickPickList"),Boolean)
            End Get
            Set
                Me("retainQuickPickList") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DarkBlue")>  _
        Public Property selecBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("selecBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("selecBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Yellow")>  _
        Public Property selecForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("selecForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("selecForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property showGreyhoundInfo() As Boolean
            Get
                Return CType(Me("showGreyhoundInfo"),Boolean)
            End Get
            Set
                Me("showGreyhoundInfo") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property showJockeyOnGrid() As Boolean
            Get
                Return CType(Me("showJockeyOnGrid"),Boolean)
            End Get
            Set
                Me("showJockeyOnGrid") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property showLadderPopupOverround() As Boolean
            Get
                Return CType(Me("showLadderPopupOverround"),Boolean)
            End Get
            Set
                Me("showLadderPopupOverround") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property showSilksOnLadder() As Boolean
            Get
                Return CType(Me("showSilksOnLadder"),Boolean)
            End Get
            Set
                Me("showSilksOnLadder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property singleInstanceApplication() As Boolean
            Get
                Return CType(Me("singleInstanceApplication"),Boolean)
            End Get
            Set
                Me("singleInstanceApplication") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property solidSelectionHilite() As Boolean
            Get
                Return CType(Me("solidSelectionHilite"),Boolean)
            End Get
            Set
                Me("solidSelectionHilite") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("220, 220, 220")>  _
        Public Property statusBarBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("statusBarBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("statusBarBackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property statusBarForeColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("statusBarForeColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("statusBarForeColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property stretchSilksImage() As Boolean
            Get
                Return CType(Me("stretchSilksImage"),Boolean)
            End Get
            Set
                Me("stretchSilksImage") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("tls://stream-api.betfair.com:443")>  _
        Public ReadOnly Property streamServiceAddress() As String
            Get
                Return CType(Me("streamServiceAddress"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("20")>  _
        Public Property throttleLimit() As Integer
            Get
                Return CType(Me("throttleLimit"),Integer)
            End Get
            Set
                Me("throttleLimit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property tickOffsetWaitFullMatch() As Boolean
            Get
                Return CType(Me("tickOffsetWaitFullMatch"),Boolean)
            End Get
            Set
                Me("tickOffsetWaitFullMatch") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property tpdBackButtonCC() As Integer
            Get
                Return CType(Me("tpdBackButtonCC"),Integer)
            End Get
            Set
                Me("tpdBackButtonCC") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property tpdDisplayFurlongGridOnMap() As Boolean
            Get
                Return CType(Me("tpdDisplayFurlongGridOnMap"),Boolean)
            End Get
            Set
                Me("tpdDisplayFurlongGridOnMap") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property tpdDisplayParsChart() As Boolean
            Get
                Return CType(Me("tpdDisplayParsChart"),Boolean)
            End Get
            Set
                Me("tpdDisplayParsChart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property tpdExcelColumns() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("tpdExcelColumns"),Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("tpdExcelColumns") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TPDKey() As String
            Get
                Return CType(Me("TPDKey"),String)
            End Get
            Set
                Me("TPDKey") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property tpdLayButtonCC() As Integer
            Get
                Return CType(Me("tpdLayButtonCC"),Integer)
            End Get
            Set
                Me("tpdLayButtonCC") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property tpdMapTopMost() As Boolean
            Get
                Return CType(Me("tpdMapTopMost"),Boolean)
            End Get
            Set
                Me("tpdMapTopMost") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property tpdParsChartLocation() As Integer
            Get
                Return CType(Me("tpdParsChartLocation"),Integer)
            End Get
            Set
                Me("tpdParsChartLocation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property tpdRotateHorses() As Boolean
            Get
                Return CType(Me("tpdRotateHorses"),Boolean)
            End Get
            Set
                Me("tpdRotateHorses") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property tpdShowFinishLine() As Boolean
            Get
                Return CType(Me("tpdShowFinishLine"),Boolean)
            End Get
            Set
                Me("tpdShowFinishLine") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property tpdShowFurlongMarkersOnMap() As Boolean
            Get
                Return CType(Me("tpdShowFurlongMarkersOnMap"),Boolean)
            End Get
            Set
                Me("tpdShowFurlongMarkersOnMap") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property updateBetFormX() As Integer
            Get
                Return CType(Me("updateBetFormX"),Integer)
            End Get
            Set
                Me("updateBetFormX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property updateBetFormY() As Integer
            Get
                Return CType(Me("updateBetFormY"),Integer)
            End Get
            Set
                Me("updateBetFormY") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property updateExcelBetsBatchSize() As Integer
            Get
                Return CType(Me("updateExcelBetsBatchSize"),Integer)
            End Get
            Set
                Me("updateExcelBetsBatchSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property updateTriggerAppendsN() As Boolean
            Get
                Return CType(Me("updateTriggerAppendsN"),Boolean)
            End Get
            Set
                Me("updateTriggerAppendsN") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property useNewBetsManager() As Boolean
            Get
                Return CType(Me("useNewBetsManager"),Boolean)
            End Get
            Set
                Me("useNewBetsManager") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property userNameAESEncrypted() As Boolean
            Get
                Return CType(Me("userNameAESEncrypted"),Boolean)
            End Get
            Set
                Me("userNameAESEncrypted") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property withdrawRepriceOption() As Byte
            Get
                Return CType(Me("withdrawRepriceOption"),Byte)
            End Get
            Set
                Me("withdrawRepriceOption") = value
            End Set
        End Property
    End Class
End Namespace
