''' <summary>
''' Read-only contract pairing a sport name with its integer id.
''' </summary>
Public Interface IBfSport
    ReadOnly Property sport As String
    ReadOnly Property sportId As Integer
End Interface
