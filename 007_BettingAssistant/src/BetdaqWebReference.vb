Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace betdaq

    ''' <summary>
    ''' SOAP 1.1 client of the second exchange's read-only API: prices, trades and selection
    ''' changes. Only the operations this program calls are here. The caller sets Url, Timeout and
    ''' ExternalApiHeaderValue before the first call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ReadOnlyServiceSoap", [Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class ReadOnlyService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Sent as the SOAP header of every call: user name, API version, language and the
        ''' application's identifier.
        ''' </summary>
        Public Property ExternalApiHeaderValue As ExternalApiHeader

        ''' <summary>
        ''' Created on the first Async call and reused afterwards.
        ''' </summary>
        Private ListSelectionsChangedSinceOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Raised when a ListSelectionsChangedSinceAsync call ends. When the call was started on
        ''' the Windows Forms UI thread, the handler runs on that thread.
        ''' </summary>
        Public Event ListSelectionsChangedSinceCompleted As ListSelectionsChangedSinceCompletedEventHandler

        ''' <summary>
        ''' Synchronous call: the SoapHeader attribute sends ExternalApiHeaderValue with the
        ''' request, and the document/literal/wrapped settings put the request object inside an
        ''' element named after the operation. Invoke blocks until the reply or Timeout
        ''' (milliseconds) and throws SoapException on a SOAP fault or WebException on a transport
        ''' failure.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ExternalApiHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.GlobalBettingExchange.com/ExternalAPI/GetPrices", RequestNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", ResponseNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPrices(ByVal getPricesRequest As GetPricesRequest) As <System.Xml.Serialization.XmlElementAttribute("GetPricesResult")> GetPricesResponse
            ' Invoke finds the operation's metadata by this name, so it must equal the method's
            ' own name.
            Dim results() As Object = Me.Invoke("GetPrices", New Object() {getPricesRequest})
            ' Invoke returns the return value first, then any ByRef parameters; with none here,
            ' index 0 is the whole GetPricesResponse. A failure reported by the service still
            ' arrives here, in ReturnStatus, not as an exception.
            Return CType(results(0),GetPricesResponse)
        End Function

        ''' <summary>
        ''' Blocking like GetPrices; each returned SelectionTradesResponseItem says through its
        ''' trade ids whether another call is needed for the rest.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ExternalApiHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.GlobalBettingExchange.com/ExternalAPI/ListSelectionTrades", RequestNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", ResponseNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListSelectionTrades(ByVal listSelectionTradesRequest As ListSelectionTradesRequest) As <System.Xml.Serialization.XmlElementAttribute("ListSelectionTradesResult")> ListSelectionTradesResponse
            ' The operation name must equal the method's own name, as in GetPrices.
            Dim results() As Object = Me.Invoke("ListSelectionTrades", New Object() {listSelectionTradesRequest})
            Return CType(results(0),ListSelectionTradesResponse)
        End Function

        ''' <summary>
        ''' Blocking version; ListSelectionsChangedSinceAsync below sends the same request without
        ''' waiting.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ExternalApiHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.GlobalBettingExchange.com/ExternalAPI/ListSelectionsChangedSince", RequestNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", ResponseNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListSelectionsChangedSince(ByVal listSelectionsChangedSinceRequest As ListSelectionsChangedSinceRequest) As <System.Xml.Serialization.XmlElementAttribute("ListSelectionsChangedSinceResult")> ListSelectionsChangedSinceResponse
            Dim results() As Object = Me.Invoke("ListSelectionsChangedSince", New Object() {listSelectionsChangedSinceRequest})
            Return CType(results(0),ListSelectionsChangedSinceResponse)
        End Function

        ''' <summary>
        ''' Blocking call; the response carries one MarketType per id found, each with its
        ''' selections and their Status.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ExternalApiHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.GlobalBettingExchange.com/ExternalAPI/GetMarketInformation", RequestNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", ResponseNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMarketInformation(ByVal getMarketInformationRequest As GetMarketInformationRequest) As <System.Xml.Serialization.XmlElementAttribute("GetMarketInformationResult")> GetMarketInformationResponse
            Dim results() As Object = Me.Invoke("GetMarketInformation", New Object() {getMarketInformationRequest})
            Return CType(results(0),GetMarketInformationResponse)
        End Function

        ''' <summary>
        ''' Passes Nothing as userState, so the completed event's UserState is Nothing and cannot
        ''' tell concurrent calls apart.
        ''' </summary>
        Public Overloads Sub ListSelectionsChangedSinceAsync(ByVal listSelectionsChangedSinceRequest As ListSelectionsChangedSinceRequest)
            Me.ListSelectionsChangedSinceAsync(listSelectionsChangedSinceRequest, Nothing)
        End Sub

        Public Overloads Sub ListSelectionsChangedSinceAsync(ByVal listSelectionsChangedSinceRequest As ListSelectionsChangedSinceRequest, ByVal userState As Object)
            ' The callback delegate is created on the first call and kept, so repeated calls do
            ' not build a new delegate each time.
            If (Me.ListSelectionsChangedSinceOperationCompleted Is Nothing) Then
                Me.ListSelectionsChangedSinceOperationCompleted = AddressOf Me.OnListSelectionsChangedSinceOperationCompleted
            End If
            ' Returns at once; the service call runs in the background and its outcome is passed
            ' to the stored callback together with userState.
            Me.InvokeAsync("ListSelectionsChangedSince", New Object() {listSelectionsChangedSinceRequest}, Me.ListSelectionsChangedSinceOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises the event only if a handler is attached; with none, the result, including any
        ''' error, is dropped.
        ''' </summary>
        Private Sub OnListSelectionsChangedSinceOperationCompleted(ByVal arg As Object)
            ' ListSelectionsChangedSinceCompletedEvent is the backing field Visual Basic creates
            ' for the event; Nothing means no handler.
            If (Not (Me.ListSelectionsChangedSinceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are copied into the event args, so a failed call still
                ' raises the event and only reading Result throws.
                RaiseEvent ListSelectionsChangedSinceCompleted(Me, New ListSelectionsChangedSinceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' SOAP 1.1 client of the second exchange's secure API: placing orders and reading them back.
    ''' Only the operations this program calls are here. The caller sets Url, Timeout and
    ''' ExternalApiHeaderValue before the first call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SecureServiceSoap", [Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class SecureService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Sent as the SOAP header of every call.
        ''' </summary>
        Public Property ExternalApiHeaderValue As ExternalApiHeader

        ''' <summary>
        ''' Blocking; the response lists one receipt per order with its handle and the matched stake
        ''' and price, and ReturnStatus tells whether the batch was accepted.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ExternalApiHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.GlobalBettingExchange.com/ExternalAPI/PlaceOrdersWithReceipt", RequestNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", ResponseNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PlaceOrdersWithReceipt(ByVal placeOrdersWithReceiptRequest As PlaceOrdersWithReceiptRequest) As <System.Xml.Serialization.XmlElementAttribute("PlaceOrdersWithReceiptResult")> PlaceOrdersWithReceiptResponse
            Dim results() As Object = Me.Invoke("PlaceOrdersWithReceipt", New Object() {placeOrdersWithReceiptRequest})
            Return CType(results(0),PlaceOrdersWithReceiptResponse)
        End Function

        ''' <summary>
        ''' Same placement without receipts: each response item holds only the new order's handle.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ExternalApiHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.GlobalBettingExchange.com/ExternalAPI/PlaceOrdersNoReceipt", RequestNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", ResponseNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PlaceOrdersNoReceipt(ByVal placeOrdersNoReceiptRequest As PlaceOrdersNoReceiptRequest) As <System.Xml.Serialization.XmlElementAttribute("PlaceOrdersNoReceiptResult")> PlaceOrdersNoReceiptResponse
            Dim results() As Object = Me.Invoke("PlaceOrdersNoReceipt", New Object() {placeOrdersNoReceiptRequest})
            Return CType(results(0),PlaceOrdersNoReceiptResponse)
        End Function

        ''' <summary>
        ''' Blocking; returns the orders changed after SequenceNumber, each carrying its own
        ''' SequenceNumber for the next request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ExternalApiHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.GlobalBettingExchange.com/ExternalAPI/ListOrdersChangedSince", RequestNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", ResponseNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListOrdersChangedSince(ByVal listOrdersChangedSinceRequest As ListOrdersChangedSinceRequest) As <System.Xml.Serialization.XmlElementAttribute("ListOrdersChangedSinceResult")> ListOrdersChangedSinceResponse
            Dim results() As Object = Me.Invoke("ListOrdersChangedSince", New Object() {listOrdersChangedSinceRequest})
            Return CType(results(0),ListOrdersChangedSinceResponse)
        End Function

        ''' <summary>
        ''' Blocking; each returned item names a cancelled order and the stake taken back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ExternalApiHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.GlobalBettingExchange.com/ExternalAPI/CancelOrders", RequestNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", ResponseNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelOrders(ByVal cancelOrdersRequest As CancelOrdersRequest) As <System.Xml.Serialization.XmlElementAttribute("CancelOrdersResult")> CancelOrdersResponse
            Dim results() As Object = Me.Invoke("CancelOrders", New Object() {cancelOrdersRequest})
            Return CType(results(0),CancelOrdersResponse)
        End Function

        ''' <summary>
        ''' Blocking; a single order's details, including its settlement information when the market
        ''' is settled.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("ExternalApiHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.GlobalBettingExchange.com/ExternalAPI/GetOrderDetails", RequestNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", ResponseNamespace:="http://www.GlobalBettingExchange.com/ExternalAPI/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOrderDetails(ByVal getOrderDetailsRequest As GetOrderDetailsRequest) As <System.Xml.Serialization.XmlElementAttribute("GetOrderDetailsResult")> GetOrderDetailsResponse
            Dim results() As Object = Me.Invoke("GetOrderDetails", New Object() {getOrderDetailsRequest})
            Return CType(results(0),GetOrderDetailsResponse)
        End Function
    End Class

    ''' <summary>
    ''' The header every call carries. Its values are sent as attributes of the header element.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/", IsNullable:=false)>  _
    Public Class ExternalApiHeader
        Inherits System.Web.Services.Protocols.SoapHeader

        ''' <summary>
        ''' XmlSerializer writes the Decimal with XmlConvert, so the separator is always a point
        ''' whatever the user's culture.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version As Decimal

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property languageCode As String

        ''' <summary>
        ''' Attribute values are written as strings; a Nothing string is simply left out of the
        ''' header.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property username As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property applicationIdentifier As String
    End Class

    ''' <summary>
    ''' Outcome of a call. Description is "Success" when the call worked; otherwise it names the
    ''' failure, e.g. "MarketNotActive" or "PunterIsBlacklisted". Code is 0 on success.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class ReturnStatus
        ''' <summary>
        ''' ReturnStatus is part of every response below, so callers check it after each call.
        ''' </summary>
        Public Property Code As Integer
        Public Property Description As String
    End Class

    ''' <summary>
    ''' Back (1) or lay (2). The message classes carry it as a number.
    ''' </summary>
    Public Enum Polarity As Byte
        ''' <summary>
        ''' The message classes hold a Byte, so callers convert, e.g. CByte(Polarity.Lay) sends 2.
        ''' </summary>
        Back = 1
        Lay = 2
    End Enum

    ''' <summary>
    ''' How an order's unmatched remainder is handled. The message classes carry it as a number;
    ''' Game (5) is the value starting-price orders send.
    ''' </summary>
    Public Enum KillType As Byte
        ''' <summary>
        ''' Without explicit values Unmatched is 0 and BetDaq 1; only Game is fixed, at 5.
        ''' </summary>
        Unmatched
        BetDaq
        Game = 5
    End Enum

    ''' <summary>
    ''' Status of an order as Order.Status and GetOrderDetailsResponse.OrderStatus carry it.
    ''' Unmatched also covers a partly matched order.
    ''' </summary>
    Public Enum OrderStatus As Byte
        ''' <summary>
        ''' Because two names share the value 1, Enum.ToString on 1 may return either name; compare
        ''' numbers, not names.
        ''' </summary>
        Unmatched = 1
        ''' <summary>The same value as Unmatched, the status of a partly matched order.</summary>
        PartlyMatched = 1
        FullyMatched = 2
        CancelledUser = 3
        LapsedSystem = 4
        Voided = 5
        CancellationPending = 6
    End Enum

    ''' <summary>
    ''' One order of a PlaceOrdersWithReceipt call. A value marked by a ...Specified
    ''' flag is sent only when that flag is True.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class PlaceOrdersWithReceiptRequestItem
        ''' <summary>
        ''' XmlSerializer uses the property names as element names as they are, so renaming a
        ''' property changes the XML sent.
        ''' </summary>
        Public Property SelectionId As Long
        Public Property Stake As Decimal
        Public Property Price As Decimal
        Public Property Polarity As Byte
        ''' <summary>
        ''' Carries the ResetCount last read from the selection, in the same way orders send the
        ''' withdrawal sequence number.
        ''' </summary>
        Public Property ExpectedSelectionResetCount As Byte
        Public Property ExpectedWithdrawalSequenceNumber As Byte
        ''' <summary>
        ''' A Byte, not a KillType, so any number can be sent; callers convert from the enum.
        ''' </summary>
        Public Property KillType As Byte
        Public Property FillOrKillThreshold As Decimal
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property FillOrKillThresholdSpecified As Boolean
        Public Property CancelOnInRunning As Boolean
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CancelOnInRunningSpecified As Boolean
        Public Property CancelIfSelectionReset As Boolean
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CancelIfSelectionResetSpecified As Boolean
        Public Property WithdrawalRepriceOption As Byte
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property WithdrawalRepriceOptionSpecified As Boolean
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class PlaceOrdersWithReceiptRequest
        ''' <summary>
        ''' Serialized as an Orders element holding one child element per item, in array order.
        ''' </summary>
        Public Property Orders As PlaceOrdersWithReceiptRequestItem()
    End Class

    ''' <summary>
    ''' Receipt of one placed order, at the same index as the order in the request.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class PlaceOrdersWithReceiptResponseItem
        ''' <summary>
        ''' The handle CancelOrdersRequest takes to cancel this order.
        ''' </summary>
        Public Property OrderHandle As Long
        Public Property MatchedStake As Decimal
        Public Property MatchedPrice As Decimal
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class PlaceOrdersWithReceiptResponse
        Public Property ReturnStatus As ReturnStatus
        ''' <summary>
        ''' One item per placed order, at the same index as in the request.
        ''' </summary>
        Public Property Orders As PlaceOrdersWithReceiptResponseItem()
    End Class

    ''' <summary>
    ''' One order of a PlaceOrdersNoReceipt call. Here KillType is sent only when
    ''' KillTypeSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class SimpleOrderRequest
        Public Property SelectionId As Long
        Public Property Stake As Decimal
        Public Property Price As Decimal
        Public Property Polarity As Byte
        Public Property ExpectedSelectionResetCount As Byte
        Public Property ExpectedWithdrawalSequenceNumber As Byte
        ''' <summary>
        ''' Unlike PlaceOrdersWithReceiptRequestItem, KillType here is optional and defaults to not
        ''' sent.
        ''' </summary>
        Public Property KillType As Byte
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property KillTypeSpecified As Boolean
        Public Property FillOrKillThreshold As Decimal
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property FillOrKillThresholdSpecified As Boolean
        ''' <summary>
        ''' No Specified flag: CancelOnInRunning and CancelIfSelectionReset are always sent, as
        ''' False unless set, unlike in PlaceOrdersWithReceiptRequestItem.
        ''' </summary>
        Public Property CancelOnInRunning As Boolean
        Public Property CancelIfSelectionReset As Boolean
        Public Property WithdrawalRepriceOption As Byte
        ''' <summary>
        ''' WithdrawalRepriceOption stays out of the XML until this is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property WithdrawalRepriceOptionSpecified As Boolean
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class PlaceOrdersNoReceiptRequest
        ''' <summary>
        ''' One request may carry several orders; the response's Orders follow the same order.
        ''' </summary>
        Public Property Orders As SimpleOrderRequest()
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class PlaceOrdersNoReceiptResponseItem
        Public Property OrderHandle As Long
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class PlaceOrdersNoReceiptResponse
        Public Property ReturnStatus As ReturnStatus
        Public Property Orders As PlaceOrdersNoReceiptResponseItem()
    End Class

    ''' <summary>
    ''' Asks for the prices of the given markets. -1 in NumberForPricesRequired or
    ''' NumberAgainstPricesRequired asks for every price level on that side.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class GetPricesRequest
        ''' <summary>
        ''' Several markets can be asked for in one call; each comes back as one
        ''' MarketTypeWithPrices.
        ''' </summary>
        Public Property MarketIds As Long()
        ''' <summary>
        ''' Sent on every call; 0 unless the caller sets it.
        ''' </summary>
        Public Property ThresholdAmount As Decimal
        Public Property NumberForPricesRequired As Integer
        ''' <summary>
        ''' -1 on both sides asks for the whole depth, as the request's summary says.
        ''' </summary>
        Public Property NumberAgainstPricesRequired As Integer
        Public Property WantMarketMatchedAmount As Boolean
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property WantMarketMatchedAmountSpecified As Boolean
        Public Property WantSelectionsMatchedAmounts As Boolean
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property WantSelectionsMatchedAmountsSpecified As Boolean
        Public Property WantSelectionMatchedDetails As Boolean
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property WantSelectionMatchedDetailsSpecified As Boolean
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class GetPricesResponse
        Public Property ReturnStatus As ReturnStatus
        ''' <summary>
        ''' Holds the markets' prices; a failed request reports through ReturnStatus.
        ''' </summary>
        Public Property MarketPrices As MarketTypeWithPrices()
    End Class

    ''' <summary>
    ''' A market as GetPrices returns it, with its selections.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class MarketTypeWithPrices
        Public Property Id As Long
        ''' <summary>
        ''' Each selection carries its own two price ladders and its reset count.
        ''' </summary>
        Public Property Selections As SelectionTypeWithPrices()
        Public Property Name As String
        ''' <summary>1 inactive, 2 open, 3 suspended, 4 closed, 6 settled.</summary>
        Public Property Status As Byte
        ''' <summary>
        ''' The market's number of winning selections as the exchange reports it.
        ''' </summary>
        Public Property NumberOfWinningSelections As Integer
        Public Property IsCurrentlyInRunning As Boolean
        Public Property InRunningDelaySeconds As Integer
        ''' <summary>Raised by the exchange at each withdrawal; orders send the value they last saw.</summary>
        Public Property WithdrawalSequenceNumber As Byte
    End Class

    ''' <summary>
    ''' One price level of one side: the price and the stake offered at it.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class PricesType
        ''' <summary>
        ''' A PricesType holds one level of a side, for example price 3.5 with a stake of 20
        ''' offered.
        ''' </summary>
        Public Property Price As Decimal
        Public Property Stake As Decimal
    End Class

    ''' <summary>
    ''' A selection as GetPrices returns it. The two matched stakes are the amounts matched on each
    ''' side.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class SelectionTypeWithPrices
        Public Property Id As Long
        ''' <summary>
        ''' The amounts matched on each side, the For and the Against stake.
        ''' </summary>
        Public Property MatchedSelectionForStake As Decimal
        Public Property MatchedSelectionAgainstStake As Decimal
        Public Property Name As String
        ''' <summary>4 marks a withdrawn selection, as in GetMarketInformation.</summary>
        Public Property Status As Byte
        ''' <summary>
        ''' DisplayOrder gives the position in which the exchange lists the selection.
        ''' </summary>
        Public Property DisplayOrder As Integer
        Public Property LastMatchedPrice As Decimal
        Public Property WithdrawalFactor As Decimal
        ''' <summary>Raised by the exchange each time the selection is reset.</summary>
        Public Property ResetCount As Byte
        ''' <summary>Offers a backer can take, best (highest) price first.</summary>
        Public Property ForSidePrices As PricesType()
        ''' <summary>Offers a layer can take, best (lowest) price first.</summary>
        Public Property AgainstSidePrices As PricesType()
    End Class

    ''' <summary>
    ''' Trades of one selection. With fromTradeIdSpecified True, only trades after fromTradeId are
    ''' returned.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class SelectionTradesRequestItem
        ''' <summary>
        ''' Lower-case names are kept because they become the XML element names; changing the case
        ''' changes what the service receives.
        ''' </summary>
        Public Property selectionId As Long
        Public Property fromTradeId As Long
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fromTradeIdSpecified As Boolean
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class ListSelectionTradesRequest
        Public Property selectionRequests As SelectionTradesRequestItem()
        ''' <summary>
        ''' Sent as is; amounts in the reply are in this currency.
        ''' </summary>
        Public Property currency As String
    End Class

    ''' <summary>
    ''' One trade: its price, the backers' stake and the layers' liability.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class TradeItem
        ''' <summary>
        ''' One matched trade: price, backers' stake and layers' liability.
        ''' </summary>
        Public Property price As Decimal
        Public Property backersStake As Decimal
        Public Property layersLiability As Decimal
    End Class

    ''' <summary>
    ''' Trades of one selection. When maxTradeIdReturned is below maxTradeId, more trades wait to
    ''' be fetched.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class SelectionTradesResponseItem
        ''' <summary>
        ''' Paging example: a reply with maxTradeIdReturned 500 and maxTradeId 800 calls for a next
        ''' request with fromTradeId 500 and fromTradeIdSpecified True.
        ''' </summary>
        Public Property TradeItems As TradeItem()
        Public Property selectionId As Long
        Public Property maxTradeId As Long
        Public Property maxTradeIdReturned As Long
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class ListSelectionTradesResponse
        Public Property ReturnStatus As ReturnStatus
        ''' <summary>
        ''' One item per selection asked for.
        ''' </summary>
        Public Property SelectionTrades As SelectionTradesResponseItem()
    End Class

    ''' <summary>
    ''' Asks for the selections changed after SelectionSequenceNumber.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class ListSelectionsChangedSinceRequest
        ''' <summary>
        ''' For polling, send the highest SelectionSequenceNumber of the previous reply's items so
        ''' only later changes come back.
        ''' </summary>
        Public Property SelectionSequenceNumber As Long
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class SelectionSettlementInformation
        Public Property SettledTime As Date
        Public Property SettlementResultString As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class ListSelectionsChangedSinceResponseItem
        ''' <summary>
        ''' A settled selection's results; empty for a selection that is not settled.
        ''' </summary>
        Public Property SettlementInformation As SelectionSettlementInformation()
        Public Property Id As Long
        Public Property Name As String
        Public Property DisplayOrder As Integer
        Public Property IsHidden As Boolean
        ''' <summary>
        ''' As in GetMarketInformation, 4 marks a withdrawn selection.
        ''' </summary>
        Public Property Status As Byte
        Public Property CancelOrdersTime As Date
        Public Property MarketId As Long
        ''' <summary>
        ''' Each item's own sequence number; the largest one is the starting point of the next
        ''' request.
        ''' </summary>
        Public Property SelectionSequenceNumber As Long
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class ListSelectionsChangedSinceResponse
        Public Property ReturnStatus As ReturnStatus
        ''' <summary>
        ''' Holds the changed selections since the number sent; ReturnStatus reports whether the
        ''' call succeeded.
        ''' </summary>
        Public Property Selections As ListSelectionsChangedSinceResponseItem()
    End Class

    ''' <summary>
    ''' The handler signature ListSelectionsChangedSinceCompleted uses: the client as sender and the
    ''' args holding Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0")>  _
    Public Delegate Sub ListSelectionsChangedSinceCompletedEventHandler(ByVal sender As Object, ByVal e As ListSelectionsChangedSinceCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ListSelectionsChangedSinceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Held as Invoke returned it; only index 0, the response, is read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only this assembly can build the args; handlers only read them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The exception thrown is a TargetInvocationException wrapping Error, or an
        ''' InvalidOperationException when the call was cancelled; check Error and Cancelled first
        ''' to avoid it.
        ''' </summary>
        Public ReadOnly Property Result() As ListSelectionsChangedSinceResponse
            Get
                ' Throws when the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ListSelectionsChangedSinceResponse)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Asks for the orders changed after SequenceNumber.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class ListOrdersChangedSinceRequest
        ''' <summary>
        ''' Send the largest Order.SequenceNumber received so far; each reply then holds only newer
        ''' changes.
        ''' </summary>
        Public Property SequenceNumber As Long
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class ListOrdersChangedSinceResponse
        Public Property ReturnStatus As ReturnStatus
        ''' <summary>
        ''' Each changed order is listed with its status and its matched and unmatched stakes.
        ''' </summary>
        Public Property Orders As Order()
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class OrderCommissionInformationType
        ''' <summary>
        ''' The gross amount the order settled for.
        ''' </summary>
        Public Property GrossSettlementAmount As Decimal
    End Class

    ''' <summary>
    ''' An order as ListOrdersChangedSince returns it. Status holds an OrderStatus value and
    ''' Polarity a Polarity value.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class Order
        Public Property OrderCommissionInformation As OrderCommissionInformationType
        Public Property Id As Long
        Public Property MarketId As Long
        Public Property SelectionId As Long
        ''' <summary>
        ''' Grows with each change; the largest value seen feeds the next
        ''' ListOrdersChangedSinceRequest.
        ''' </summary>
        Public Property SequenceNumber As Long
        Public Property IssuedAt As Date
        Public Property Polarity As Byte
        ''' <summary>
        ''' UnmatchedStake and MatchedStake split the order's stake into its open and matched parts.
        ''' </summary>
        Public Property UnmatchedStake As Decimal
        Public Property RequestedPrice As Decimal
        Public Property MatchedStake As Decimal
        Public Property MatchedPrice As Decimal
        Public Property Status As Byte
        ''' <summary>
        ''' Tells whether the order is cancelled when the market turns in-running.
        ''' </summary>
        Public Property CancelOnInRunning As Boolean
    End Class

    ''' <summary>
    ''' Cancels the unmatched stake of the given orders.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class CancelOrdersRequest
        ''' <summary>
        ''' Several handles may be sent at once; each one is written as its own element.
        ''' </summary>
        Public Property OrderHandle As Long()
    End Class

    ''' <summary>
    ''' One cancelled order and the stake taken back.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class CancelOrdersResponseItem
        Public Property OrderHandle As Long
        ''' <summary>
        ''' The lower-case name is the XML element name and must keep its case.
        ''' </summary>
        Public Property cancelledForSideStake As Decimal
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class CancelOrdersResponse
        Public Property ReturnStatus As ReturnStatus
        ''' <summary>
        ''' One item per cancelled order, listing its handle and the stake taken back.
        ''' </summary>
        Public Property Orders As CancelOrdersResponseItem()
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class GetOrderDetailsRequest
        Public Property OrderId As Long
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property OrderIdSpecified As Boolean
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class OrderSettlementInformationType
        Public Property GrossSettlementAmount As Decimal
        ''' <summary>
        ''' Set once the market has settled.
        ''' </summary>
        Public Property MarketSettledDate As Date
    End Class

    ''' <summary>
    ''' One order's details. OrderStatus holds an OrderStatus value and Polarity a Polarity value.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class GetOrderDetailsResponse
        Public Property ReturnStatus As ReturnStatus
        Public Property OrderSettlementInformation As OrderSettlementInformationType
        Public Property SelectionId As Long
        ''' <summary>
        ''' Holds an OrderStatus value; 1 covers both unmatched and partly matched orders.
        ''' </summary>
        Public Property OrderStatus As Byte
        Public Property IssuedAt As Date
        Public Property RequestedStake As Decimal
        Public Property RequestedPrice As Decimal
        Public Property UnmatchedStake As Decimal
        ''' <summary>
        ''' The average price at which the order was matched.
        ''' </summary>
        Public Property AveragePrice As Decimal
        Public Property Polarity As Byte
        Public Property CancelOnInRunning As Boolean
        Public Property MarketId As Long
    End Class

    ''' <summary>
    ''' A selection of a market as GetMarketInformation returns it. Status 4 marks a withdrawn
    ''' selection.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class SelectionType
        Public Property Id As Long
        Public Property Name As String
        ''' <summary>
        ''' Compare with 4 to skip withdrawn selections.
        ''' </summary>
        Public Property Status As Byte
    End Class

    ''' <summary>
    ''' A market as GetMarketInformation returns it. Status: 1 inactive, 2 open, 3 suspended,
    ''' 4 closed, 6 settled.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class MarketType
        Public Property Selections As SelectionType()
        Public Property Id As Long
        Public Property Name As String
        ''' <summary>
        ''' Status 2 is open; a closed or settled market is 4 or 6.
        ''' </summary>
        Public Property Status As Byte
        Public Property StartTime As Date
        Public Property IsInRunningAllowed As Boolean
        Public Property NumberOfWinningSelections As Integer
        ''' <summary>
        ''' The race grade as the exchange reports it.
        ''' </summary>
        Public Property RaceGrade As String
    End Class

    ''' <summary>
    ''' Asks for the information (selections, times, status) of the given markets.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class GetMarketInformationRequest
        ''' <summary>
        ''' Several markets can be asked for at once, one element per id.
        ''' </summary>
        Public Property MarketIds As Long()
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.GlobalBettingExchange.com/ExternalAPI/")>  _
    Public Class GetMarketInformationResponse
        Public Property ReturnStatus As ReturnStatus
        ''' <summary>
        ''' One MarketType per market returned, each with its selections.
        ''' </summary>
        Public Property Markets As MarketType()
    End Class

End Namespace
