<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StopLossOptionsPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Ticks = New Betting_Assistant.CustomNumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Odds = New Betting_Assistant.MyTextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New Betting_Assistant.MyRadioButton()
        Me.RadioButton1 = New Betting_Assistant.MyRadioButton()
        Me.ChaseDelay = New Betting_Assistant.CustomNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ChaseIfUnmatched = New Betting_Assistant.MyCheckBox()
        Me.CancelAtInPlay = New Betting_Assistant.MyCheckBox()
        Me.LevelLoss = New Betting_Assistant.MyCheckBox()
        Me.TicksAsPerc = New Betting_Assistant.MyCheckBox()
        Me.Cancel = New Betting_Assistant.MyButton()
        Me.Sliding = New Betting_Assistant.MyCheckBox()
        Me.StopLossEnabled = New Betting_Assistant.MyCheckBox()
        CType(Me.Ticks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ChaseDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(180, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ticks"
        '
        'Ticks
        '
        Me.Ticks.Location = New System.Drawing.Point(225, 10)
        Me.Ticks.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Ticks.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Ticks.Name = "Ticks"
        Me.Ticks.Size = New System.Drawing.Size(52, 20)
        Me.Ticks.TabIndex = 1
        Me.Ticks.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(180, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Odds"
        '
        'Odds
        '
        Me.Odds.Location = New System.Drawing.Point(225, 11)
        Me.Odds.Name = "Odds"
        Me.Odds.Size = New System.Drawing.Size(52, 20)
        Me.Odds.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(87, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(90, 52)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(6, 32)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(50, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Odds"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(6, 9)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(78, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Offset ticks"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'ChaseDelay
        '
        Me.ChaseDelay.DecimalPlaces = 1
        Me.ChaseDelay.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.ChaseDelay.Location = New System.Drawing.Point(448, 19)
        Me.ChaseDelay.Name = "ChaseDelay"
        Me.ChaseDelay.Size = New System.Drawing.Size(55, 20)
        Me.ChaseDelay.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(382, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Chase delay"
        '
        'ChaseIfUnmatched
        '
        Me.ChaseIfUnmatched.AutoSize = True
        Me.ChaseIfUnmatched.Location = New System.Drawing.Point(385, 3)
        Me.ChaseIfUnmatched.Name = "ChaseIfUnmatched"
        Me.ChaseIfUnmatched.Size = New System.Drawing.Size(120, 17)
        Me.ChaseIfUnmatched.TabIndex = 11
        Me.ChaseIfUnmatched.Text = "Chase if unmatched"
        Me.ChaseIfUnmatched.UseVisualStyleBackColor = True
        '
        'CancelAtInPlay
        '
        Me.CancelAtInPlay.AutoSize = True
        Me.CancelAtInPlay.Location = New System.Drawing.Point(283, 37)
        Me.CancelAtInPlay.Name = "CancelAtInPlay"
        Me.CancelAtInPlay.Size = New System.Drawing.Size(104, 17)
        Me.CancelAtInPlay.TabIndex = 10
        Me.CancelAtInPlay.Text = "Cancel at in play"
        Me.CancelAtInPlay.UseVisualStyleBackColor = True
        '
        'LevelLoss
        '
        Me.LevelLoss.AutoSize = True
        Me.LevelLoss.Location = New System.Drawing.Point(283, 20)
        Me.LevelLoss.Name = "LevelLoss"
        Me.LevelLoss.Size = New System.Drawing.Size(73, 17)
        Me.LevelLoss.TabIndex = 9
        Me.LevelLoss.Text = "Level loss"
        Me.LevelLoss.UseVisualStyleBackColor = True
        '
        'TicksAsPerc
        '
        Me.TicksAsPerc.AutoSize = True
        Me.TicksAsPerc.Location = New System.Drawing.Point(12, 33)
        Me.TicksAsPerc.Name = "TicksAsPerc"
        Me.TicksAsPerc.Size = New System.Drawing.Size(72, 17)
        Me.TicksAsPerc.TabIndex = 8
        Me.TicksAsPerc.Text = "Ticks = %"
        Me.TicksAsPerc.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.fixedForeColor = System.Drawing.Color.Empty
        Me.Cancel.highlighted = False
        Me.Cancel.Location = New System.Drawing.Point(505, 9)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(98, 37)
        Me.Cancel.TabIndex = 7
        Me.Cancel.Text = "Cancel stop loss"
        Me.Cancel.useParentBackground = False
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Sliding
        '
        Me.Sliding.AutoSize = True
        Me.Sliding.Location = New System.Drawing.Point(283, 3)
        Me.Sliding.Name = "Sliding"
        Me.Sliding.Size = New System.Drawing.Size(57, 17)
        Me.Sliding.TabIndex = 6
        Me.Sliding.Text = "Sliding"
        Me.Sliding.UseVisualStyleBackColor = True
        '
        'StopLossEnabled
        '
        Me.StopLossEnabled.AutoSize = True
        Me.StopLossEnabled.Location = New System.Drawing.Point(12, 13)
        Me.StopLossEnabled.Name = "StopLossEnabled"
        Me.StopLossEnabled.Size = New System.Drawing.Size(65, 17)
        Me.StopLossEnabled.TabIndex = 5
        Me.StopLossEnabled.Text = "Enabled"
        Me.StopLossEnabled.UseVisualStyleBackColor = True
        '
        'StopLossOptionsPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ChaseDelay)
        Me.Controls.Add(Me.ChaseIfUnmatched)
        Me.Controls.Add(Me.CancelAtInPlay)
        Me.Controls.Add(Me.LevelLoss)
        Me.Controls.Add(Me.TicksAsPerc)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Sliding)
        Me.Controls.Add(Me.StopLossEnabled)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Odds)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Ticks)
        Me.Controls.Add(Me.Label1)
        Me.Name = "StopLossOptionsPanel"
        Me.Size = New System.Drawing.Size(602, 56)
        CType(Me.Ticks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ChaseDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Ticks As CustomNumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Odds As MyTextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents StopLossEnabled As MyCheckBox
    Friend WithEvents Sliding As MyCheckBox
    Friend WithEvents Cancel As MyButton
    Friend WithEvents TicksAsPerc As MyCheckBox
    Friend WithEvents LevelLoss As MyCheckBox
    Friend WithEvents CancelAtInPlay As MyCheckBox
    Friend WithEvents ChaseIfUnmatched As MyCheckBox
    Friend WithEvents ChaseDelay As CustomNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
