''' <summary>
''' The "Lay in running bot 1" of the main window (Main.layBot1).
''' </summary>
Public Class LayInRunningBot1
End Class
