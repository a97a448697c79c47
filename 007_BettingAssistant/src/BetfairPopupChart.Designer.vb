<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BetfairPopupChart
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        WebControl1 = New Microsoft.Web.WebView2.WinForms.WebView2()
        SuspendLayout()
        ' 
        ' WebControl1
        ' 
        WebControl1.BackColor = Color.White
        WebControl1.Dock = DockStyle.Fill
        WebControl1.Location = New Point(0, 0)
        WebControl1.Name = "WebControl1"
        WebControl1.Size = New Size(928, 629)
        WebControl1.TabIndex = 0
        ' 
        ' BetfairPopupChart
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(928, 629)
        Controls.Add(WebControl1)
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        MaximizeBox = False
        MinimizeBox = False
        Name = "BetfairPopupChart"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Chart from Betfair website"
        ResumeLayout(False)
    End Sub

    Friend WithEvents WebControl1 As Microsoft.Web.WebView2.WinForms.WebView2
End Class
