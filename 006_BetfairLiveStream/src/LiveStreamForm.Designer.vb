<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LiveStreamForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TitleBarPanel As Panel
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents MinusZoomLabel As Label
    Friend WithEvents PlusZoomLabel As Label
    Friend WithEvents CloseButton As Button
    Friend WithEvents eventNameLabel As Label
    Friend WithEvents PinnedPB As PictureBox
    Friend WithEvents UnpinnedPB As PictureBox
End Class
