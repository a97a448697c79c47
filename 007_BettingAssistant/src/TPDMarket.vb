Imports Newtonsoft.Json

''' <summary>
''' Tracking data of one race as the course map page receives it: the runners keyed by saddle
''' cloth, and the display options copied from the settings before each update is sent.
''' </summary>
Public Class TPDMarket
    Public runners As New Dictionary(Of String, TPDRunner)
    Public displayFurlongs As Boolean
    Public displayFinishLine As Boolean
    Public displayFurlongMarkers As Boolean
    Public rotateMap As Boolean
    Public displayOddsButtons As Boolean
End Class

''' <summary>
''' Writes a SolidBrush as its HTML colour ("#RRGGBB" or a colour name), so a web page can use it
''' as is, and reads such a colour back into a new brush. A missing brush is written as null.
''' </summary>
Public Class SolidBrushConverter
    Inherits JsonConverter

    Public Overrides Function CanConvert(objectType As Type) As Boolean
        Return GetType(SolidBrush).IsAssignableFrom(objectType)
    End Function

    Public Overrides Sub WriteJson(writer As JsonWriter, value As Object, serializer As JsonSerializer)
        If IsNothing(value) Then
            writer.WriteNull()
        Else
            writer.WriteValue(ColorTranslator.ToHtml(CType(value, SolidBrush).Color))
        End If
    End Sub

    Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As Object, serializer As JsonSerializer) As Object
        If reader.TokenType = JsonToken.Null Then Return Nothing
        Return New SolidBrush(ColorTranslator.FromHtml(CStr(reader.Value)))
    End Function
End Class
