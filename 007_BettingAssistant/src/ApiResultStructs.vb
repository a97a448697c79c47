''' <summary>
''' The reply of getAllTradedVolume on the automation pipe (and its getAllTradedVolumeComplete
''' event): the traded volume string in result, with the tab's selection ids and names at the same
''' index. ComClientComClass writes it as it stands.
''' </summary>
Public Class tradedVolumeStruc
    Public eventName As String = "getAllTradedVolumeComplete"
    Public result As String
    Public resultCode As String
    Public tabIndex As Integer
    Public thisInstance As Integer
    Public selecIds() As String
    Public selecNames() As String
End Class

''' <summary>
''' The reply of getMarketDepth on the automation pipe (and its getMarketDepthComplete event): the
''' market depth string in result, with the tab's selection ids and names at the same index.
''' </summary>
Public Class marketDepthStruc
    Public eventName As String = "getMarketDepthComplete"
    Public result As String
    Public resultCode As String
    Public tabIndex As Integer
    Public thisInstance As Integer
    Public selecIds() As String
    Public selecNames() As String
End Class
