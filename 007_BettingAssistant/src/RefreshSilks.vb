Imports System.IO
Imports System.Net

''' <summary>
''' Loads the silks of the runners of one betfairTabPage's market (the tab's refreshSilksObj).
''' The arrays run in parallel, one entry a runner of the market that has silk colours in its
''' metadata (COLOURS_FILENAME): selecId, the silk's image address silksURL and the image
''' silkImage (Nothing when it could not be loaded). silkIndex is the tab's: it holds the grid row
''' or ladder index the tab matched each silk to.
''' </summary>
Public Class RefreshSilks
    ''' <summary>
    ''' Where the exchange keeps the silk images named by COLOURS_FILENAME.
    ''' </summary>
    Private Const silksBaseURL As String = "https://content-cache.betfair.com/feeds_images/Horses/SilkColours/"

    Public selecId() As Integer = {}
    Public silkIndex() As Integer = {}
    Public silksURL() As String = {}
    Public silkImage() As Image = {}
    ''' <summary>
    ''' Set when any silk image failed to load.
    ''' </summary>
    Public refreshError As Boolean

    ''' <summary>
    ''' Reads the silks of the runners of market and loads their images.
    ''' </summary>
    Public Sub New(ByVal market As Market)
        Dim ids As New List(Of Integer)
        Dim urls As New List(Of String)
        If Not IsNothing(market) AndAlso Not IsNothing(market.runners) Then
            For Each r As Runner In market.runners
                If Not IsNothing(r.metaData) AndAlso Not IsNothing(r.metaData("COLOURS_FILENAME")) Then
                    ids.Add(r.selectionId)
                    urls.Add(silksBaseURL & r.metaData("COLOURS_FILENAME").ToString)
                End If
            Next
        End If
        selecId = ids.ToArray
        silksURL = urls.ToArray
        ReDim silkIndex(selecId.Length - 1)
        ReDim silkImage(selecId.Length - 1)
        Using client As New WebClient
            For i As Integer = 0 To silksURL.Length - 1
                silkIndex(i) = -1
                Try
                    Using ms As New MemoryStream(client.DownloadData(silksURL(i)))
                        silkImage(i) = New Bitmap(Image.FromStream(ms))
                    End Using
                Catch ex As Exception
                    refreshError = True
                    logDiagnostic(Nothing, "Silk image " & silksURL(i) & " not loaded: " & ex.Message)
                End Try
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The silk image of a selection, or Nothing when it has none.
    ''' </summary>
    Public Function getSilkImage(ByVal selectionId As Integer) As Image
        For i As Integer = 0 To selecId.Length - 1
            If selecId(i) = selectionId Then Return silkImage(i)
        Next
        Return Nothing
    End Function
End Class
