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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TitleBarPanel = New System.Windows.Forms.Panel()
        Me.eventNameLabel = New System.Windows.Forms.Label()
        Me.PinnedPB = New System.Windows.Forms.PictureBox()
        Me.UnpinnedPB = New System.Windows.Forms.PictureBox()
        Me.MinusZoomLabel = New System.Windows.Forms.Label()
        Me.PlusZoomLabel = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TitleBarPanel.SuspendLayout()
        CType(Me.PinnedPB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UnpinnedPB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TitleBarPanel, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(480, 300)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'TitleBarPanel
        '
        Me.TitleBarPanel.Controls.Add(Me.eventNameLabel)
        Me.TitleBarPanel.Controls.Add(Me.PinnedPB)
        Me.TitleBarPanel.Controls.Add(Me.UnpinnedPB)
        Me.TitleBarPanel.Controls.Add(Me.MinusZoomLabel)
        Me.TitleBarPanel.Controls.Add(Me.PlusZoomLabel)
        Me.TitleBarPanel.Controls.Add(Me.Button1)
        Me.TitleBarPanel.Controls.Add(Me.Button2)
        Me.TitleBarPanel.Controls.Add(Me.Button3)
        Me.TitleBarPanel.Controls.Add(Me.CloseButton)
        Me.TitleBarPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleBarPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.TitleBarPanel.Name = "TitleBarPanel"
        Me.TitleBarPanel.TabIndex = 0
        '
        'eventNameLabel
        '
        Me.eventNameLabel.AutoSize = True
        Me.eventNameLabel.Location = New System.Drawing.Point(4, 5)
        Me.eventNameLabel.Name = "eventNameLabel"
        Me.eventNameLabel.TabIndex = 0
        '
        'PinnedPB
        '
        Me.PinnedPB.Location = New System.Drawing.Point(300, 4)
        Me.PinnedPB.Name = "PinnedPB"
        Me.PinnedPB.Size = New System.Drawing.Size(16, 16)
        Me.PinnedPB.TabStop = False
        Me.PinnedPB.Visible = False
        '
        'UnpinnedPB
        '
        Me.UnpinnedPB.Location = New System.Drawing.Point(300, 4)
        Me.UnpinnedPB.Name = "UnpinnedPB"
        Me.UnpinnedPB.Size = New System.Drawing.Size(16, 16)
        Me.UnpinnedPB.TabStop = False
        '
        'MinusZoomLabel
        '
        Me.MinusZoomLabel.AutoSize = True
        Me.MinusZoomLabel.Location = New System.Drawing.Point(322, 5)
        Me.MinusZoomLabel.Name = "MinusZoomLabel"
        Me.MinusZoomLabel.Text = "-"
        '
        'PlusZoomLabel
        '
        Me.PlusZoomLabel.AutoSize = True
        Me.PlusZoomLabel.Location = New System.Drawing.Point(338, 5)
        Me.PlusZoomLabel.Name = "PlusZoomLabel"
        Me.PlusZoomLabel.Text = "+"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(356, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(28, 22)
        Me.Button1.TabIndex = 1
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(386, 1)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(28, 22)
        Me.Button2.TabIndex = 2
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(416, 1)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(28, 22)
        Me.Button3.TabIndex = 3
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(448, 1)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(28, 22)
        Me.CloseButton.TabIndex = 4
        Me.CloseButton.Text = "X"
        '
        'LiveStreamForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 300)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "LiveStreamForm"
        Me.Text = "Live Stream"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TitleBarPanel.ResumeLayout(False)
        Me.TitleBarPanel.PerformLayout()
        CType(Me.PinnedPB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UnpinnedPB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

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
