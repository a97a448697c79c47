Imports System.Runtime.InteropServices

''' <summary>
''' The older COM shape of a bet, as the automation pipe's text replies give it: Bet's members, with
''' the status, type and category kept as the text the server sends, and the fields of the older
''' betsUpdated and getBetStatus records.
''' </summary>
<ComVisible(True)>
Public Class BetDetail
    Inherits Bet

    Public Shadows betStatus As String
    Public Shadows betType As String
    Public betCategoryType As String
    Public requestedSize As Double
    Public profitAndLoss As Double
    Public betDate As String
    Public matched As Boolean
    Public odds As Double
    Public selection As String
    Public stake As Double
    Public subMarket As Integer
End Class
