Partial Public Class Chart
    ''' <summary>
    ''' Raised when the chart type changes; initialChartTypeSet is True for the type set when the
    ''' chart is first shown.
    ''' </summary>
    Public Event chartTypeChanged(ByVal chartType As Integer, ByVal initialChartTypeSet As Boolean)
End Class
