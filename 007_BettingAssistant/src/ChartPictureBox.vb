' Provides a PictureBox whose only change is turning on double buffering when it is constructed.
Imports System.Windows.Forms

Public Class ChartPictureBox
    Inherits PictureBox

    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
    End Sub

End Class
