''' <summary>
''' A DataGridView whose window message handling swallows any exception, so a failure while
''' processing a message is silently dropped.
''' </summary>
Public Class popupPricesGrid
    Inherits System.Windows.Forms.DataGridView
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            MyBase.WndProc(m)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
End Class
