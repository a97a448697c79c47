''' <summary>
''' Form and ratings information of a greyhound race, loaded for the tab page that shows it.
''' </summary>
Public Class GreyhoundInfo

    ''' <summary>
    ''' Card details of one greyhound.
    ''' </summary>
    Public Structure greyhoundStruc
        Public name As String
        Public trap As String
        Public form As String
        Public trainer As String
    End Structure

    Public marketName As String
    Public eventStart As Date
    Private tb As betfairTabPage
    ''' <summary>
    ''' Card details by selection id; filled by loadRacingPostInfo.
    ''' </summary>
    Private greyhounds As New Hashtable

    Public Sub New(ByVal marketName_ As String, ByVal eventStart_ As Date, ByVal tb_ As betfairTabPage)
        marketName = marketName_
        eventStart = eventStart_
        tb = tb_
    End Sub

    ''' <summary>
    ''' Reads the race card of the market's runners (trap, form line and trainer, as the exchange
    ''' gives them with each runner).
    ''' </summary>
    Public Sub loadRacingPostInfo()
        SyncLock greyhounds
            greyhounds.Clear()
            If IsNothing(tb.marketDetails) OrElse IsNothing(tb.marketDetails.runners) Then Exit Sub
            For Each r As Runner In tb.marketDetails.runners
                Dim g As New greyhoundStruc With {.name = r.name}
                If Not IsNothing(r.metaData) Then
                    g.trap = CStr(r.metaData("CLOTH_NUMBER_ALPHA"))
                    g.form = CStr(r.metaData("FORM"))
                    g.trainer = CStr(r.metaData("TRAINER_NAME"))
                End If
                greyhounds(CLng(r.selectionId)) = g
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' The card details of a runner; False when it has none.
    ''' </summary>
    Public Function getGreyhound(ByVal selecId As Long, ByRef info As greyhoundStruc) As Boolean
        SyncLock greyhounds
            If Not greyhounds.ContainsKey(selecId) Then Return False
            info = greyhounds(selecId)
            Return True
        End SyncLock
    End Function
End Class
