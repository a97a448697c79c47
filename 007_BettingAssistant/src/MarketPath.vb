''' <summary>
''' Holds one market's identity and flags, and its constructor builds a slash-separated id path from
''' a prefixed one. Every segment but the last loses its first character and keeps a trailing slash,
''' while the last is copied whole. A segment starting with T sets eventTypeId and one starting with
''' E sets eventId; otherwise they stay Nothing. For example, "T7/E42/M9" gives idPath "7/42/M9",
''' eventTypeId "7" and eventId "42". startTime and totalMatched start at zero.
''' </summary>
Public Class MarketPath
    Public id As String
    Public eventId As String
    Public eventTypeId As String
    Public name As String
    Public path As String
    Public idPath As String
    Public totalMatched As String
    Public startTime As Long
    Public ausMarket As Boolean 'is this an aus market
    Public goingInPlay As Boolean 'will go in play if ausMarket is true
    Public currentlyInPlay As Boolean
    Public inPlayDelay As Integer
    Public isManaged As Boolean
    Public bspMarket As Boolean
    Public Sub New(ByVal id_ As String, ByVal name_ As String,
                   ByVal path_ As String, ByVal idPath_ As String, ByVal ausMarket_ As Boolean, ByVal goingInPlay_ As Boolean,
                   ByVal currentlyInPlay_ As Boolean, ByVal inPlayDelay_ As Integer, ByVal isManaged_ As Boolean)
        Dim tmpArr() As String
        tmpArr = Split(idPath_, "/")
        idPath = ""
        For i = 0 To tmpArr.Length - 1
            If i < tmpArr.Length - 1 Then
                idPath = idPath & Mid(tmpArr(i), 2) & "/"
                If Mid(tmpArr(i), 1, 1) = "T" Then
                    eventTypeId = Mid(tmpArr(i), 2)
                End If
                If Mid(tmpArr(i), 1, 1) = "E" Then
                    eventId = Mid(tmpArr(i), 2)
                End If
            Else
                idPath = idPath & tmpArr(i)
            End If
        Next
        id = id_
        name = name_
        path = path_
        ausMarket = ausMarket_
        goingInPlay = goingInPlay_
        currentlyInPlay = currentlyInPlay_
        inPlayDelay = inPlayDelay_
        isManaged = isManaged_
        startTime = 0
        totalMatched = 0
    End Sub
End Class
