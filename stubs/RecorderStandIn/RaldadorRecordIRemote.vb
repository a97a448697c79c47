' The remoting interface of the screen recorder as the program calls it (the recorder's own
' interface library stands outside this project): the program finds the running recorder on the
' IPC channel raldador_record_server, object RaldadorRecord, and hands it its record and stop
' commands.
Namespace Global.RaldadorRecordIRemote

    Public Interface IRaldadorRecord
        ''' <summary>
        ''' The id of the recorder's process.
        ''' </summary>
        ReadOnly Property processId As Integer
        ''' <summary>
        ''' True from a start until a stop, or until the recording reaches its length limit.
        ''' </summary>
        ReadOnly Property recording As Boolean
        ''' <summary>
        ''' Records the window at x1, y1 (width1 by height1) of the screen named screen1 into file1,
        ''' and the second window into file2 when file2 is not empty, for at most limit minutes.
        ''' </summary>
        Function startRecording(ByVal file1 As String, ByVal screen1 As String, ByVal x1 As Integer, ByVal y1 As Integer, ByVal width1 As Integer, ByVal height1 As Integer,
                                ByVal file2 As String, ByVal screen2 As String, ByVal x2 As Integer, ByVal y2 As Integer, ByVal width2 As Integer, ByVal height2 As Integer, ByVal limit As Integer) As Boolean
        ''' <summary>
        ''' Ends the recording; True once no recording runs.
        ''' </summary>
        Function stopRecording() As Boolean
    End Interface

End Namespace
