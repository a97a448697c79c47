''' <summary>
''' The server object behind the raldador_api_server pipe (Main.newServer): ComClientComClass
''' calls its public methods by name for each request of a client.
''' </summary>
Public Class RemoteLibNew
End Class
