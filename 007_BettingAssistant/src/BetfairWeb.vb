''' <summary>
''' Reads pages of the exchange's web site (coupons, runner information) for the main form.
''' </summary>
Public Class BetfairWeb

    ''' <summary>
    ''' A market of a coupon page. It is the market tree's BetfairEvent.
    ''' </summary>
    Public Class BetfairEvent
        Inherits Global.Betting_Assistant.BetfairEvent
    End Class

End Class
