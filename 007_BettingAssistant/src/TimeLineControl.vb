Namespace Global.TimeLineLib
    ''' <summary>
    ''' Replay time line of a historic market, shared by the main form: the replay's current time
    ''' and its speed as a multiple of real time.
    ''' </summary>
    Public Class TimeLineControl
        Inherits UserControl

        Public currentTime As DateTime
        Public speed As Integer = 1
    End Class
End Namespace
