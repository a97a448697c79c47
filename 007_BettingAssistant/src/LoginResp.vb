''' <summary>
''' Plain fields holding a login outcome: currency, error codes, expiry, message.
''' </summary>
Public Class LoginResp
    Public currency As String
    Public errorCode As LoginErrorEnum
    Public minorErrorCode As String
    Public validUntil As Date
    Public errorString As String
End Class
