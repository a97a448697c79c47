Imports Newtonsoft.Json

Namespace Global.JSON
    ''' <summary>
    ''' Decodes JSON text into the shapes its callers read: a Hashtable for an object, an ArrayList
    ''' for an array, a Double for a number, a String, a Boolean, or Nothing for null. Text that
    ''' does not parse gives Nothing.
    ''' </summary>
    Public Class JSON
        Public Shared Function JsonDecode(ByVal json As String) As Object
            ' Nothing in gives Nothing out, the same answer as for text that does not parse.
            If json Is Nothing Then Return Nothing
            Try
                Using reader As New JsonTextReader(New IO.StringReader(json))
                    ' Without this, a date-like string would arrive as a Date token, fall into
                    ' Case Else in readValue and make the whole decode return Nothing.
                    reader.DateParseHandling = DateParseHandling.None
                    ' Non-integer numbers are read as Double rather than Decimal before the Double
                    ' conversion in readValue.
                    reader.FloatParseHandling = FloatParseHandling.Double
                    ' Empty or whitespace-only text yields no token and so Nothing.
                    If Not reader.Read() Then Return Nothing
                    Dim result As Object = readValue(reader)
                    ' Content after the first complete value, as in "1 2", makes the result
                    ' Nothing whether the reader returns it as a token or throws.
                    If reader.Read() Then Return Nothing
                    Return result
                End Using
            Catch ex As JsonException
                Return Nothing
            End Try
        End Function

        Private Shared Function readValue(ByVal reader As JsonTextReader) As Object
            Select Case reader.TokenType
                Case JsonToken.StartObject
                    Dim table As New Hashtable
                    ' Each pass reads a property name, then its value; a repeated key overwrites
                    ' the earlier one, so {"a":1,"a":2} gives a = 2.0.
                    Do While reader.Read() AndAlso reader.TokenType <> JsonToken.EndObject
                        Dim key As String = CStr(reader.Value)
                        reader.Read()
                        table(key) = readValue(reader)
                    Loop
                    ' The loop also stops when input runs out; this check turns that case into a
                    ' parse failure.
                    If reader.TokenType <> JsonToken.EndObject Then Throw New JsonReaderException("Unterminated object")
                    Return table
                Case JsonToken.StartArray
                    Dim list As New ArrayList
                    Do While reader.Read() AndAlso reader.TokenType <> JsonToken.EndArray
                        list.Add(readValue(reader))
                    Loop
                    If reader.TokenType <> JsonToken.EndArray Then Throw New JsonReaderException("Unterminated array")
                    Return list
                Case JsonToken.Integer, JsonToken.Float
                    ' Integers become Double too: 5 gives 5.0.
                    Return Convert.ToDouble(reader.Value, Globalization.CultureInfo.InvariantCulture)
                Case JsonToken.String, JsonToken.Boolean
                    Return reader.Value
                Case JsonToken.Null, JsonToken.Undefined
                    ' A null member still creates its key, so ContainsKey is True while the value
                    ' is Nothing.
                    Return Nothing
                Case Else
                    ' Any other token, such as a comment, fails the whole decode.
                    Throw New JsonReaderException("Unexpected token " & reader.TokenType.ToString())
            End Select
        End Function
    End Class
End Namespace
