Option Strict On
Option Explicit On


Namespace My
    
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColFillKillActiveArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColFillKillActiveArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColFillKillActiveArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColFillKillArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColFillKillArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColFillKillArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColTickOffsetArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColTickOffsetArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColTickOffsetArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColStopLossArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColStopLossArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColStopLossArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColStopLossSlidingArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColStopLossSlidingArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColStopLossSlidingArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColAutoLevelArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColAutoLevelArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColAutoLevelArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property SLcustomColAutoLevelArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("SLcustomColAutoLevelArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("SLcustomColAutoLevelArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColTOPercArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColTOPercArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColTOPercArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColSLPercArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColSLPercArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColSLPercArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColVerifyArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColVerifyArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColVerifyArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColHeaderArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColHeaderArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColHeaderArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColStopLossOddsArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColStopLossOddsArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColStopLossOddsArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColLayLiabArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColLayLiabArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColLayLiabArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColFillLiabArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColFillLiabArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColFillLiabArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColumnOffsetOpposingArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColumnOffsetOpposingArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColumnOffsetOpposingArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider))>  _
        Public Property customColumnOddsOffsetArray() As Global.System.Collections.Specialized.StringCollection
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customColumnOddsOffsetArray"),Global.System.Collections.Specialized.StringCollection)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customColumnOddsOffsetArray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property allowUnmatchedSPInPlay() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("allowUnmatchedSPInPlay"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("allowUnmatchedSPInPlay") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property placeOrderWaitForMatch() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("placeOrderWaitForMatch"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("placeOrderWaitForMatch") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeLevelProfitInExcel() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("includeLevelProfitInExcel"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("includeLevelProfitInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("International")>  _
        Public Property loginExchange() As String
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("loginExchange"),String)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("loginExchange") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property streamPrices() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("streamPrices"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("streamPrices") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property streamOrders() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("streamOrders"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("streamOrders") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property fullStreamByDefault() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("fullStreamByDefault"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("fullStreamByDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property conflateStreamMs() As Integer
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("conflateStreamMs"),Integer)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("conflateStreamMs") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.software.example/SilksService.asmx")>  _
        Public ReadOnly Property Betting_Assistant_raldador1_Service1() As String
            Get
                Return CType(Me("Betting_Assistant_raldador1_Service1"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.betfair.com/exchange/betting/rest/v1.0/")>  _
        Public ReadOnly Property apiURLInternational() As String
            Get
                Return CType(Me("apiURLInternational"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.betfair.com/exchange/betting/json-rpc/v1")>  _
        Public ReadOnly Property apiRPCURLInternational() As String
            Get
                Return CType(Me("apiRPCURLInternational"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.betfair.com/exchange/account/rest/v1.0/")>  _
        Public ReadOnly Property accountURLInternational() As String
            Get
                Return CType(Me("accountURLInternational"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.betfair.com.au/exchange/betting/rest/v1.0/")>  _
        Public ReadOnly Property apiURLNewZealand() As String
            Get
                Return CType(Me("apiURLNewZealand"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.betfair.com.au/exchange/betting/json-rpc/v1")>  _
        Public ReadOnly Property apiRPCURLNewZealand() As String
            Get
                Return CType(Me("apiRPCURLNewZealand"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.betfair.com.au/exchange/account/rest/v1.0/")>  _
        Public ReadOnly Property accountURLNewZealand() As String
            Get
                Return CType(Me("accountURLNewZealand"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://identitysso.betfair.com/api/login")>  _
        Public ReadOnly Property loginURLInternational() As String
            Get
                Return CType(Me("loginURLInternational"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://identitysso.betfair.ro/api/login")>  _
        Public ReadOnly Property loginURLRomanian() As String
            Get
                Return CType(Me("loginURLRomanian"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://identitysso.betfair.com.au/api/login")>  _
        Public ReadOnly Property loginURLNewZealand() As String
            Get
                Return CType(Me("loginURLNewZealand"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cashout-exchange.betfair.com/cashout-exchange/v1.0/")>  _
        Public ReadOnly Property cashoutURL() As String
            Get
                Return CType(Me("cashoutURL"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property liveVideoScreenPosX() As Integer
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("liveVideoScreenPosX"),Integer)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("liveVideoScreenPosX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property liveVideoScreenPosY() As Integer
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("liveVideoScreenPosY"),Integer)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("liveVideoScreenPosY") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property liveVideoZoomFactor() As Decimal
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("liveVideoZoomFactor"),Decimal)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("liveVideoZoomFactor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property displaySaddleClothLadder() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("displaySaddleClothLadder"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("displaySaddleClothLadder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("300")>  _
        Public Property maxNotesPopUpWidth() As Integer
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("maxNotesPopUpWidth"),Integer)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("maxNotesPopUpWidth") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property mCentresAllLadders() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("mCentresAllLadders"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("mCentresAllLadders") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property excelTriggerRoundNearestOdds() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("excelTriggerRoundNearestOdds"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("excelTriggerRoundNearestOdds") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial, 8.25pt")>  _
        Public Property selectionToolTipFont() As Global.System.Drawing.Font
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("selectionToolTipFont"),Global.System.Drawing.Font)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("selectionToolTipFont") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ignoreMinPayout() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("ignoreMinPayout"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("ignoreMinPayout") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property betfairDirectLogin() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("betfairDirectLogin"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("betfairDirectLogin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property disableRollUpStakes() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("disableRollUpStakes"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("disableRollUpStakes") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property excelBetsAsync() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("excelBetsAsync"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("excelBetsAsync") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeRaceStatusInExcel() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("includeRaceStatusInExcel"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("includeRaceStatusInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property displayRaceStatus() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("displayRaceStatus"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("displayRaceStatus") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property recordAPICurrentOrders() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("recordAPICurrentOrders"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("recordAPICurrentOrders") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("soccer|Match & Half Time|match~half time")>  _
        Public Property customTreeCoupons() As String
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("customTreeCoupons"),String)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("customTreeCoupons") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property includeResultInExcel() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("includeResultInExcel"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("includeResultInExcel") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property autoCheckStartTimes() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("autoCheckStartTimes"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("autoCheckStartTimes") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property SSortsLadders() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("SSortsLadders"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("SSortsLadders") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property liveVideoPinned() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("liveVideoPinned"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("liveVideoPinned") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property liveVideoScrollBars() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("liveVideoScrollBars"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("liveVideoScrollBars") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ladderHighlightAllOffers() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("ladderHighlightAllOffers"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("ladderHighlightAllOffers") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ladderNoOffersWhiteBackground() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("ladderNoOffersWhiteBackground"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("ladderNoOffersWhiteBackground") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property excelWinMarketPandL() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("excelWinMarketPandL"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("excelWinMarketPandL") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property soundAlertEnabledOnEachTabByDefault() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("soundAlertEnabledOnEachTabByDefault"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("soundAlertEnabledOnEachTabByDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property secondsFromEventStartAlert() As Integer
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("secondsFromEventStartAlert"),Integer)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("secondsFromEventStartAlert") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property gridProfitColumnClickUpdatesUnmatched() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("gridProfitColumnClickUpdatesUnmatched"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("gridProfitColumnClickUpdatesUnmatched") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property autoSelectLadderOnTabSelect() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("autoSelectLadderOnTabSelect"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("autoSelectLadderOnTabSelect") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property autoOpenPandLFile() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("autoOpenPandLFile"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("autoOpenPandLFile") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property defaultPandLPeriod() As Integer
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("defaultPandLPeriod"),Integer)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("defaultPandLPeriod") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property recordHotKeyEnabled() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("recordHotKeyEnabled"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("recordHotKeyEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property defaultPandLSport() As Integer
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("defaultPandLSport"),Integer)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("defaultPandLSport") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property defaultPandLSortCol() As String
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("defaultPandLSortCol"),String)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("defaultPandLSortCol") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>  _
        Public Property defaultPandLSortOrder() As Integer
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("defaultPandLSortOrder"),Integer)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("defaultPandLSortOrder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ladderSelecToolTipEnabled() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("ladderSelecToolTipEnabled"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("ladderSelecToolTipEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property screenRecordingLimit() As Integer
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("screenRecordingLimit"),Integer)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("screenRecordingLimit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property autoLevelTickOffsetDefault() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("autoLevelTickOffsetDefault"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("autoLevelTickOffsetDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property autoLevelStopLossDefault() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("autoLevelStopLossDefault"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("autoLevelStopLossDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SettingsProviderAttribute(GetType(Global.Betting_Assistant.PortableSettingsProvider)),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property screenRecordMainAndLadder() As Boolean
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Get
                Return CType(Me("screenRecordMainAndLadder"),Boolean)
            End Get
            <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
            Set
                Me("screenRecordMainAndLadder") = value
            End Set
        End Property
    End Class
End Namespace
