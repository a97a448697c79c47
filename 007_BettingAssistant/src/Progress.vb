''' <summary>
''' The progress window shown while a coupon's markets open.
''' </summary>
Public Class Progress

End Class
