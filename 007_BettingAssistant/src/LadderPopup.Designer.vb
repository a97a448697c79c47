<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LadderPopup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LadderPopup))
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.TotalMarketMatchedLabel = New System.Windows.Forms.Label()
        Me.RaceStatusLabel = New System.Windows.Forms.Label()
        Me.LayOverroundLabel = New System.Windows.Forms.Label()
        Me.BackOverroundLabel = New System.Windows.Forms.Label()
        Me.CountDownLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LiveStreamButton = New Betting_Assistant.MyButton()
        Me.MarketHedgeLabel = New System.Windows.Forms.Label()
        Me.TransCountLabel = New System.Windows.Forms.Label()
        Me.MaximizeButton = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CentreLaddersButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ColsUpDown = New Betting_Assistant.NumericUpDownNoMouseWheel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RowsUpDown = New Betting_Assistant.NumericUpDownNoMouseWheel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.LPopupMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.QuickPickMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowToolBarMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoCentreMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowTransCounterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowOverroundMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.RefreshRate = New System.Windows.Forms.ToolStripLabel()
        Me.refreshButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox2 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox3 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox4 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox5 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox6 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox7 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox8 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox9 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox10 = New System.Windows.Forms.ToolStripTextBox()
        Me.ChartsButton = New Betting_Assistant.MyButton()
        Me.TopPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ColsUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RowsUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LPopupMenu.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.BackColor = System.Drawing.Color.LightBlue
        Me.TopPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TopPanel.Controls.Add(Me.TotalMarketMatchedLabel)
        Me.TopPanel.Controls.Add(Me.RaceStatusLabel)
        Me.TopPanel.Controls.Add(Me.LayOverroundLabel)
        Me.TopPanel.Controls.Add(Me.BackOverroundLabel)
        Me.TopPanel.Controls.Add(Me.CountDownLabel)
        Me.TopPanel.Controls.Add(Me.Panel1)
        Me.TopPanel.Controls.Add(Me.TitleLabel)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(760, 76)
        Me.TopPanel.TabIndex = 0
        '
        'TotalMarketMatchedLabel
        '
        Me.TotalMarketMatchedLabel.AutoSize = True
        Me.TotalMarketMatchedLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalMarketMatchedLabel.ForeColor = System.Drawing.Color.Black
        Me.TotalMarketMatchedLabel.Location = New System.Drawing.Point(81, 14)
        Me.TotalMarketMatchedLabel.Name = "TotalMarketMatchedLabel"
        Me.TotalMarketMatchedLabel.Size = New System.Drawing.Size(26, 17)
        Me.TotalMarketMatchedLabel.TabIndex = 11
        Me.TotalMarketMatchedLabel.Text = "£0"
        '
        'RaceStatusLabel
        '
        Me.RaceStatusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RaceStatusLabel.ForeColor = System.Drawing.Color.Black
        Me.RaceStatusLabel.Location = New System.Drawing.Point(3, 30)
        Me.RaceStatusLabel.Name = "RaceStatusLabel"
        Me.RaceStatusLabel.Size = New System.Drawing.Size(1, 14)
        Me.RaceStatusLabel.TabIndex = 10
        '
        'LayOverroundLabel
        '
        Me.LayOverroundLabel.BackColor = System.Drawing.Color.Violet
        Me.LayOverroundLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayOverroundLabel.ForeColor = System.Drawing.Color.White
        Me.LayOverroundLabel.Location = New System.Drawing.Point(69, 50)
        Me.LayOverroundLabel.Name = "LayOverroundLabel"
        Me.LayOverroundLabel.Size = New System.Drawing.Size(59, 20)
        Me.LayOverroundLabel.TabIndex = 9
        Me.LayOverroundLabel.Text = "0.00%"
        Me.LayOverroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BackOverroundLabel
        '
        Me.BackOverroundLabel.BackColor = System.Drawing.Color.Blue
        Me.BackOverroundLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BackOverroundLabel.ForeColor = System.Drawing.Color.White
        Me.BackOverroundLabel.Location = New System.Drawing.Point(3, 50)
        Me.BackOverroundLabel.Name = "BackOverroundLabel"
        Me.BackOverroundLabel.Size = New System.Drawing.Size(59, 20)
        Me.BackOverroundLabel.TabIndex = 8
        Me.BackOverroundLabel.Text = "0.00%"
        Me.BackOverroundLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CountDownLabel
        '
        Me.CountDownLabel.AutoSize = True
        Me.CountDownLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CountDownLabel.ForeColor = System.Drawing.Color.Blue
        Me.CountDownLabel.Location = New System.Drawing.Point(3, 14)
        Me.CountDownLabel.Name = "CountDownLabel"
        Me.CountDownLabel.Size = New System.Drawing.Size(72, 17)
        Me.CountDownLabel.TabIndex = 7
        Me.CountDownLabel.Text = "00:00:00"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ChartsButton)
        Me.Panel1.Controls.Add(Me.LiveStreamButton)
        Me.Panel1.Controls.Add(Me.MarketHedgeLabel)
        Me.Panel1.Controls.Add(Me.TransCountLabel)
        Me.Panel1.Controls.Add(Me.MaximizeButton)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.CentreLaddersButton)
        Me.Panel1.Controls.Add(Me.CloseButton)
        Me.Panel1.Controls.Add(Me.ColsUpDown)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.RowsUpDown)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(464, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(294, 74)
        Me.Panel1.TabIndex = 6
        '
        'LiveStreamButton
        '
        Me.LiveStreamButton.fixedForeColor = System.Drawing.Color.Empty
        Me.LiveStreamButton.highlighted = False
        Me.LiveStreamButton.Image = CType(resources.GetObject("LiveStreamButton.Image"), System.Drawing.Image)
        Me.LiveStreamButton.isBackButton = False
        Me.LiveStreamButton.isLayButton = False
        Me.LiveStreamButton.Location = New System.Drawing.Point(155, 1)
        Me.LiveStreamButton.Name = "LiveStreamButton"
        Me.LiveStreamButton.Size = New System.Drawing.Size(24, 26)
        Me.LiveStreamButton.TabIndex = 16
        Me.LiveStreamButton.useParentBackground = False
        Me.LiveStreamButton.UseVisualStyleBackColor = True
        '
        'MarketHedgeLabel
        '
        Me.MarketHedgeLabel.BackColor = System.Drawing.Color.White
        Me.MarketHedgeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MarketHedgeLabel.ForeColor = System.Drawing.Color.Green
        Me.MarketHedgeLabel.Location = New System.Drawing.Point(141, 30)
        Me.MarketHedgeLabel.Name = "MarketHedgeLabel"
        Me.MarketHedgeLabel.Size = New System.Drawing.Size(142, 30)
        Me.MarketHedgeLabel.TabIndex = 15
        Me.MarketHedgeLabel.Text = "0.00"
        Me.MarketHedgeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TransCountLabel
        '
        Me.TransCountLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransCountLabel.ForeColor = System.Drawing.Color.Black
        Me.TransCountLabel.Location = New System.Drawing.Point(65, 38)
        Me.TransCountLabel.Name = "TransCountLabel"
        Me.TransCountLabel.Size = New System.Drawing.Size(70, 11)
        Me.TransCountLabel.TabIndex = 14
        Me.TransCountLabel.Text = "Trans:"
        '
        'MaximizeButton
        '
        Me.MaximizeButton.BackColor = System.Drawing.Color.White
        Me.MaximizeButton.ImageIndex = 0
        Me.MaximizeButton.ImageList = Me.ImageList1
        Me.MaximizeButton.Location = New System.Drawing.Point(235, 1)
        Me.MaximizeButton.Name = "MaximizeButton"
        Me.MaximizeButton.Size = New System.Drawing.Size(24, 26)
        Me.MaximizeButton.TabIndex = 13
        Me.MaximizeButton.UseVisualStyleBackColor = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Maximize.bmp")
        Me.ImageList1.Images.SetKeyName(1, "NormalSize.bmp")
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.White
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(3, 2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(52, 26)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "Bets"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'CentreLaddersButton
        '
        Me.CentreLaddersButton.BackColor = System.Drawing.Color.White
        Me.CentreLaddersButton.Image = CType(resources.GetObject("CentreLaddersButton.Image"), System.Drawing.Image)
        Me.CentreLaddersButton.Location = New System.Drawing.Point(205, 1)
        Me.CentreLaddersButton.Name = "CentreLaddersButton"
        Me.CentreLaddersButton.Size = New System.Drawing.Size(24, 26)
        Me.CentreLaddersButton.TabIndex = 11
        Me.CentreLaddersButton.UseVisualStyleBackColor = False
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.Red
        Me.CloseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.White
        Me.CloseButton.Location = New System.Drawing.Point(265, 0)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(29, 26)
        Me.CloseButton.TabIndex = 10
        Me.CloseButton.Text = "X"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'ColsUpDown
        '
        Me.ColsUpDown.Location = New System.Drawing.Point(121, 3)
        Me.ColsUpDown.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.ColsUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ColsUpDown.Name = "ColsUpDown"
        Me.ColsUpDown.Size = New System.Drawing.Size(33, 20)
        Me.ColsUpDown.TabIndex = 8
        Me.ColsUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(56, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(25, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "RC:"
        '
        'RowsUpDown
        '
        Me.RowsUpDown.Location = New System.Drawing.Point(83, 3)
        Me.RowsUpDown.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.RowsUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.RowsUpDown.Name = "RowsUpDown"
        Me.RowsUpDown.Size = New System.Drawing.Size(32, 20)
        Me.RowsUpDown.TabIndex = 6
        Me.RowsUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.ForeColor = System.Drawing.Color.Black
        Me.TitleLabel.Location = New System.Drawing.Point(3, 0)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(300, 14)
        Me.TitleLabel.TabIndex = 1
        Me.TitleLabel.Text = "Label1"
        '
        'LPopupMenu
        '
        Me.LPopupMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuickPickMenuItem, Me.ShowToolBarMenuItem, Me.AutoCentreMenuItem, Me.ShowTransCounterMenuItem, Me.ShowOverroundMenuItem})
        Me.LPopupMenu.Name = "Menu"
        Me.LPopupMenu.Size = New System.Drawing.Size(180, 114)
        '
        'QuickPickMenuItem
        '
        Me.QuickPickMenuItem.Name = "QuickPickMenuItem"
        Me.QuickPickMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.QuickPickMenuItem.Text = "Quick Pick"
        '
        'ShowToolBarMenuItem
        '
        Me.ShowToolBarMenuItem.Name = "ShowToolBarMenuItem"
        Me.ShowToolBarMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.ShowToolBarMenuItem.Text = "Show Toolbar"
        '
        'AutoCentreMenuItem
        '
        Me.AutoCentreMenuItem.Name = "AutoCentreMenuItem"
        Me.AutoCentreMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.AutoCentreMenuItem.Text = "Auto Centre"
        '
        'ShowTransCounterMenuItem
        '
        Me.ShowTransCounterMenuItem.Name = "ShowTransCounterMenuItem"
        Me.ShowTransCounterMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.ShowTransCounterMenuItem.Text = "Show Trans Counter"
        '
        'ShowOverroundMenuItem
        '
        Me.ShowOverroundMenuItem.Name = "ShowOverroundMenuItem"
        Me.ShowOverroundMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.ShowOverroundMenuItem.Text = "Show Overround"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshRate, Me.refreshButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 76)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(760, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'RefreshRate
        '
        Me.RefreshRate.Name = "RefreshRate"
        Me.RefreshRate.Size = New System.Drawing.Size(33, 22)
        Me.RefreshRate.Text = "1 sec"
        '
        'refreshButton
        '
        Me.refreshButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.refreshButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTextBox1, Me.ToolStripTextBox2, Me.ToolStripTextBox3, Me.ToolStripTextBox4, Me.ToolStripTextBox5, Me.ToolStripTextBox6, Me.ToolStripTextBox7, Me.ToolStripTextBox8, Me.ToolStripTextBox9, Me.ToolStripTextBox10})
        Me.refreshButton.Image = CType(resources.GetObject("refreshButton.Image"), System.Drawing.Image)
        Me.refreshButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.refreshButton.Name = "refreshButton"
        Me.refreshButton.Size = New System.Drawing.Size(29, 22)
        Me.refreshButton.Text = "ToolStripDropDownButton1"
        Me.refreshButton.ToolTipText = "Set refresh rate"
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.ShortcutsEnabled = False
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox1.Text = "0.2"
        '
        'ToolStripTextBox2
        '
        Me.ToolStripTextBox2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox2.Name = "ToolStripTextBox2"
        Me.ToolStripTextBox2.ShortcutsEnabled = False
        Me.ToolStripTextBox2.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox2.Text = "0.5"
        '
        'ToolStripTextBox3
        '
        Me.ToolStripTextBox3.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox3.Name = "ToolStripTextBox3"
        Me.ToolStripTextBox3.ShortcutsEnabled = False
        Me.ToolStripTextBox3.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox3.Text = "1"
        '
        'ToolStripTextBox4
        '
        Me.ToolStripTextBox4.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox4.Name = "ToolStripTextBox4"
        Me.ToolStripTextBox4.ShortcutsEnabled = False
        Me.ToolStripTextBox4.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox4.Text = "2"
        '
        'ToolStripTextBox5
        '
        Me.ToolStripTextBox5.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox5.Name = "ToolStripTextBox5"
        Me.ToolStripTextBox5.ShortcutsEnabled = False
        Me.ToolStripTextBox5.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox5.Text = "5"
        '
        'ToolStripTextBox6
        '
        Me.ToolStripTextBox6.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox6.Name = "ToolStripTextBox6"
        Me.ToolStripTextBox6.ShortcutsEnabled = False
        Me.ToolStripTextBox6.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox6.Text = "10"
        '
        'ToolStripTextBox7
        '
        Me.ToolStripTextBox7.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox7.Name = "ToolStripTextBox7"
        Me.ToolStripTextBox7.ShortcutsEnabled = False
        Me.ToolStripTextBox7.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox7.Text = "20"
        '
        'ToolStripTextBox8
        '
        Me.ToolStripTextBox8.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox8.Name = "ToolStripTextBox8"
        Me.ToolStripTextBox8.ShortcutsEnabled = False
        Me.ToolStripTextBox8.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox8.Text = "30"
        '
        'ToolStripTextBox9
        '
        Me.ToolStripTextBox9.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox9.Name = "ToolStripTextBox9"
        Me.ToolStripTextBox9.ShortcutsEnabled = False
        Me.ToolStripTextBox9.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox9.Text = "50"
        '
        'ToolStripTextBox10
        '
        Me.ToolStripTextBox10.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripTextBox10.Name = "ToolStripTextBox10"
        Me.ToolStripTextBox10.ShortcutsEnabled = False
        Me.ToolStripTextBox10.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox10.Text = "100"
        '
        'ChartsButton
        '
        Me.ChartsButton.fixedForeColor = System.Drawing.Color.Empty
        Me.ChartsButton.highlighted = False
        Me.ChartsButton.Image = My.Resources.Resources.Chart
        Me.ChartsButton.isBackButton = False
        Me.ChartsButton.isLayButton = False
        Me.ChartsButton.Location = New System.Drawing.Point(180, 1)
        Me.ChartsButton.Name = "ChartsButton"
        Me.ChartsButton.Size = New System.Drawing.Size(24, 26)
        Me.ChartsButton.TabIndex = 17
        Me.ChartsButton.useParentBackground = False
        Me.ChartsButton.UseVisualStyleBackColor = True
        '
        'LadderPopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(760, 662)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TopPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LadderPopup"
        Me.ShowIcon = False
        Me.Text = "LadderPopup"
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ColsUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RowsUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LPopupMenu.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TopPanel As Panel
    Friend WithEvents TitleLabel As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents CloseButton As Button
    Friend WithEvents ColsUpDown As NumericUpDownNoMouseWheel
    Friend WithEvents Label1 As Label
    Friend WithEvents RowsUpDown As NumericUpDownNoMouseWheel
    Friend WithEvents CentreLaddersButton As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents CountDownLabel As Label
    Friend WithEvents MaximizeButton As Button
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents LPopupMenu As ContextMenuStrip
    Friend WithEvents QuickPickMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents RefreshRate As ToolStripLabel
    Friend WithEvents refreshButton As ToolStripDropDownButton
    Friend WithEvents ToolStripTextBox1 As ToolStripTextBox
    Friend WithEvents ToolStripTextBox2 As ToolStripTextBox
    Friend WithEvents ToolStripTextBox3 As ToolStripTextBox
    Friend WithEvents ToolStripTextBox4 As ToolStripTextBox
    Friend WithEvents ToolStripTextBox5 As ToolStripTextBox
    Friend WithEvents ToolStripTextBox6 As ToolStripTextBox
    Friend WithEvents ToolStripTextBox7 As ToolStripTextBox
    Friend WithEvents ToolStripTextBox8 As ToolStripTextBox
    Friend WithEvents ToolStripTextBox9 As ToolStripTextBox
    Friend WithEvents ToolStripTextBox10 As ToolStripTextBox
    Friend WithEvents ShowToolBarMenuItem As ToolStripMenuItem
    Friend WithEvents AutoCentreMenuItem As ToolStripMenuItem
    Friend WithEvents ShowTransCounterMenuItem As ToolStripMenuItem
    Friend WithEvents TransCountLabel As Label
    Friend WithEvents MarketHedgeLabel As Label
    Friend WithEvents BackOverroundLabel As Label
    Friend WithEvents LayOverroundLabel As Label
    Friend WithEvents ShowOverroundMenuItem As ToolStripMenuItem
    Friend WithEvents LiveStreamButton As MyButton
    Friend WithEvents RaceStatusLabel As Label
    Friend WithEvents TotalMarketMatchedLabel As Label
    Friend WithEvents ChartsButton As MyButton
End Class
