''' <summary>
''' Stands in for Visual Basic's GetObject where no COM reaches a running spreadsheet application
''' (the run-time's own GetObject throws "Cannot create ActiveX component." there), so that the
''' Excel link's calls bind here unchanged. The running "Excel.Application" is made once by
''' CreateObject's rule, the class whose ProgId fits (the spreadsheet stand-in that the program
''' ships); a file name opens that file's workbook in it, whose Application is that instance.
''' </summary>
Public Module ExcelGetObject
    Private runningApplication As Object
    Private ReadOnly runningSync As New Object

    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If String.IsNullOrEmpty(PathName) And [Class] <> "Excel.Application" Then Return Interaction.GetObject(PathName, [Class])
        SyncLock runningSync
            If IsNothing(runningApplication) Then runningApplication = CreateObject("Excel.Application")
            If String.IsNullOrEmpty(PathName) Then Return runningApplication
            Return runningApplication.Workbooks.Open(PathName)
        End SyncLock
    End Function
End Module
