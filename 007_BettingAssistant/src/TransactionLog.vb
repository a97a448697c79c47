''' <summary>
''' The window of the transaction log (Main.transLogForm).
''' </summary>
Public Class TransactionLog
    Inherits Form
End Class
