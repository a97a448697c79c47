''' <summary>
''' Class declaration with an empty body: it adds no members, fields or behaviour.
''' </summary>
Public Class CheckedListBoxPopup

End Class
