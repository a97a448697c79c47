Partial Public Class Preferences

    ''' <summary>
    ''' Type of the shared preferencesChanged event.
    ''' </summary>
    Public Delegate Sub preferencesChangedEventHandler()

End Class
