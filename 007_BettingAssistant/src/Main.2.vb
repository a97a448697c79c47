' Declares three public status bar panel fields for the main window form; WithEvents lets Handles
' clauses bind to their events.
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Public WithEvents StatusBarPanel6 As System.Windows.Forms.StatusBarPanel
    Public WithEvents StatusBarPanel4 As System.Windows.Forms.StatusBarPanel
    Public WithEvents StatusBarPanel5 As System.Windows.Forms.StatusBarPanel

End Class
