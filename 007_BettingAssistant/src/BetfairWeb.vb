''' <summary>
''' Reads pages of the exchange's web site (coupons, runner information) for the main form.
''' </summary>
Public Class BetfairWeb

    ''' <summary>
    ''' Reads a page of the exchange's web site and returns its text. post sends an empty POST
    ''' instead of a GET; the session token goes as the ssoid cookie of the site domain host
    ''' (e.g. "sports.betfair.com"). A failed or timed-out request throws to the caller.
    ''' </summary>
    Public Function getPage(ByVal url As String, ByVal post As Boolean, ByVal timeout As Integer, ByVal host As String) As String
        Dim req As Net.HttpWebRequest = CType(Net.WebRequest.Create(url), Net.HttpWebRequest)
        req.Method = If(post, "POST", "GET")
        req.Timeout = timeout
        req.ReadWriteTimeout = timeout
        req.AutomaticDecompression = Net.DecompressionMethods.GZip Or Net.DecompressionMethods.Deflate
        req.CookieContainer = New Net.CookieContainer
        If Not String.IsNullOrEmpty(exchAPI.exchSessionToken) Then
            req.CookieContainer.Add(New Net.Cookie("ssoid", exchAPI.exchSessionToken, "/", "." & host))
        End If
        If post Then req.ContentLength = 0
        Using resp As Net.WebResponse = req.GetResponse()
            Using reader As New IO.StreamReader(resp.GetResponseStream())
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A market of a coupon page. It is the market tree's BetfairEvent.
    ''' </summary>
    Public Class BetfairEvent
        Inherits Global.Betting_Assistant.BetfairEvent
    End Class

End Class
