<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommPort
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCommPort))
        Me.cboNo1Port = New System.Windows.Forms.ComboBox
        Me.lblNo1Label = New System.Windows.Forms.Label
        Me.cboNo2Port = New System.Windows.Forms.ComboBox
        Me.lblNo2Label = New System.Windows.Forms.Label
        Me.cboNo3Port = New System.Windows.Forms.ComboBox
        Me.lblNo3Label = New System.Windows.Forms.Label
        Me.cboNo4Port = New System.Windows.Forms.ComboBox
        Me.lblNo4Label = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblTimerLabel = New System.Windows.Forms.Label
        Me.lblTimerUnitLabel = New System.Windows.Forms.Label
        Me.nudTimer = New System.Windows.Forms.NumericUpDown
        Me.rbTg = New System.Windows.Forms.RadioButton
        Me.rbTgd = New System.Windows.Forms.RadioButton
        Me.cbChannel1 = New System.Windows.Forms.CheckBox
        Me.cbChannel2 = New System.Windows.Forms.CheckBox
        Me.cbChannel3 = New System.Windows.Forms.CheckBox
        CType(Me.nudTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboNo1Port
        '
        Me.cboNo1Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNo1Port.FormattingEnabled = True
        Me.cboNo1Port.Items.AddRange(New Object() {"(NO USE)"})
        Me.cboNo1Port.Location = New System.Drawing.Point(69, 12)
        Me.cboNo1Port.Name = "cboNo1Port"
        Me.cboNo1Port.Size = New System.Drawing.Size(88, 20)
        Me.cboNo1Port.TabIndex = 2
        '
        'lblNo1Label
        '
        Me.lblNo1Label.AutoSize = True
        Me.lblNo1Label.Location = New System.Drawing.Point(5, 16)
        Me.lblNo1Label.Name = "lblNo1Label"
        Me.lblNo1Label.Size = New System.Drawing.Size(57, 12)
        Me.lblNo1Label.TabIndex = 1
        Me.lblNo1Label.Text = "機器No.1："
        '
        'cboNo2Port
        '
        Me.cboNo2Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNo2Port.FormattingEnabled = True
        Me.cboNo2Port.Items.AddRange(New Object() {"(NO USE)"})
        Me.cboNo2Port.Location = New System.Drawing.Point(69, 44)
        Me.cboNo2Port.Name = "cboNo2Port"
        Me.cboNo2Port.Size = New System.Drawing.Size(88, 20)
        Me.cboNo2Port.TabIndex = 4
        '
        'lblNo2Label
        '
        Me.lblNo2Label.AutoSize = True
        Me.lblNo2Label.Location = New System.Drawing.Point(5, 48)
        Me.lblNo2Label.Name = "lblNo2Label"
        Me.lblNo2Label.Size = New System.Drawing.Size(57, 12)
        Me.lblNo2Label.TabIndex = 3
        Me.lblNo2Label.Text = "機器No.2："
        '
        'cboNo3Port
        '
        Me.cboNo3Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNo3Port.FormattingEnabled = True
        Me.cboNo3Port.Items.AddRange(New Object() {"(NO USE)"})
        Me.cboNo3Port.Location = New System.Drawing.Point(69, 76)
        Me.cboNo3Port.Name = "cboNo3Port"
        Me.cboNo3Port.Size = New System.Drawing.Size(88, 20)
        Me.cboNo3Port.TabIndex = 6
        '
        'lblNo3Label
        '
        Me.lblNo3Label.AutoSize = True
        Me.lblNo3Label.Location = New System.Drawing.Point(5, 80)
        Me.lblNo3Label.Name = "lblNo3Label"
        Me.lblNo3Label.Size = New System.Drawing.Size(57, 12)
        Me.lblNo3Label.TabIndex = 5
        Me.lblNo3Label.Text = "機器No.3："
        '
        'cboNo4Port
        '
        Me.cboNo4Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNo4Port.FormattingEnabled = True
        Me.cboNo4Port.Items.AddRange(New Object() {"(NO USE)"})
        Me.cboNo4Port.Location = New System.Drawing.Point(69, 108)
        Me.cboNo4Port.Name = "cboNo4Port"
        Me.cboNo4Port.Size = New System.Drawing.Size(88, 20)
        Me.cboNo4Port.TabIndex = 8
        '
        'lblNo4Label
        '
        Me.lblNo4Label.AutoSize = True
        Me.lblNo4Label.Location = New System.Drawing.Point(5, 112)
        Me.lblNo4Label.Name = "lblNo4Label"
        Me.lblNo4Label.Size = New System.Drawing.Size(57, 12)
        Me.lblNo4Label.TabIndex = 7
        Me.lblNo4Label.Text = "機器No.4："
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(86, 168)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(6, 168)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 12
        Me.cmdOK.Text = "適用"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblTimerLabel
        '
        Me.lblTimerLabel.AutoSize = True
        Me.lblTimerLabel.Location = New System.Drawing.Point(5, 144)
        Me.lblTimerLabel.Name = "lblTimerLabel"
        Me.lblTimerLabel.Size = New System.Drawing.Size(77, 12)
        Me.lblTimerLabel.TabIndex = 9
        Me.lblTimerLabel.Text = "圧力取得間隔"
        '
        'lblTimerUnitLabel
        '
        Me.lblTimerUnitLabel.AutoSize = True
        Me.lblTimerUnitLabel.Location = New System.Drawing.Point(141, 144)
        Me.lblTimerUnitLabel.Name = "lblTimerUnitLabel"
        Me.lblTimerUnitLabel.Size = New System.Drawing.Size(17, 12)
        Me.lblTimerUnitLabel.TabIndex = 11
        Me.lblTimerUnitLabel.Text = "秒"
        '
        'nudTimer
        '
        Me.nudTimer.Location = New System.Drawing.Point(85, 140)
        Me.nudTimer.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudTimer.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTimer.Name = "nudTimer"
        Me.nudTimer.Size = New System.Drawing.Size(56, 19)
        Me.nudTimer.TabIndex = 10
        Me.nudTimer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudTimer.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'rbTg
        '
        Me.rbTg.AutoSize = True
        Me.rbTg.Checked = True
        Me.rbTg.Enabled = False
        Me.rbTg.Location = New System.Drawing.Point(67, 243)
        Me.rbTg.Name = "rbTg"
        Me.rbTg.Size = New System.Drawing.Size(90, 16)
        Me.rbTg.TabIndex = 13
        Me.rbTg.TabStop = True
        Me.rbTg.Text = "Tough Gauge"
        Me.rbTg.UseVisualStyleBackColor = True
        Me.rbTg.Visible = False
        '
        'rbTgd
        '
        Me.rbTgd.AutoSize = True
        Me.rbTgd.Enabled = False
        Me.rbTgd.Location = New System.Drawing.Point(68, 217)
        Me.rbTgd.Name = "rbTgd"
        Me.rbTgd.Size = New System.Drawing.Size(80, 16)
        Me.rbTgd.TabIndex = 14
        Me.rbTgd.Text = "TG Display"
        Me.rbTgd.UseVisualStyleBackColor = True
        Me.rbTgd.Visible = False
        '
        'cbChannel1
        '
        Me.cbChannel1.AutoSize = True
        Me.cbChannel1.Location = New System.Drawing.Point(38, 38)
        Me.cbChannel1.Name = "cbChannel1"
        Me.cbChannel1.Size = New System.Drawing.Size(83, 16)
        Me.cbChannel1.TabIndex = 5
        Me.cbChannel1.Text = "CHANNEL1"
        Me.cbChannel1.UseVisualStyleBackColor = True
        '
        'cbChannel2
        '
        Me.cbChannel2.AutoSize = True
        Me.cbChannel2.Location = New System.Drawing.Point(38, 60)
        Me.cbChannel2.Name = "cbChannel2"
        Me.cbChannel2.Size = New System.Drawing.Size(83, 16)
        Me.cbChannel2.TabIndex = 6
        Me.cbChannel2.Text = "CHANNEL2"
        Me.cbChannel2.UseVisualStyleBackColor = True
        '
        'cbChannel3
        '
        Me.cbChannel3.AutoSize = True
        Me.cbChannel3.Location = New System.Drawing.Point(38, 82)
        Me.cbChannel3.Name = "cbChannel3"
        Me.cbChannel3.Size = New System.Drawing.Size(83, 16)
        Me.cbChannel3.TabIndex = 7
        Me.cbChannel3.Text = "CHANNEL3"
        Me.cbChannel3.UseVisualStyleBackColor = True
        '
        'frmCommPort
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(169, 200)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbChannel3)
        Me.Controls.Add(Me.cbChannel2)
        Me.Controls.Add(Me.cbChannel1)
        Me.Controls.Add(Me.rbTgd)
        Me.Controls.Add(Me.rbTg)
        Me.Controls.Add(Me.nudTimer)
        Me.Controls.Add(Me.lblTimerUnitLabel)
        Me.Controls.Add(Me.lblTimerLabel)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cboNo4Port)
        Me.Controls.Add(Me.lblNo4Label)
        Me.Controls.Add(Me.cboNo3Port)
        Me.Controls.Add(Me.lblNo3Label)
        Me.Controls.Add(Me.cboNo2Port)
        Me.Controls.Add(Me.lblNo2Label)
        Me.Controls.Add(Me.cboNo1Port)
        Me.Controls.Add(Me.lblNo1Label)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCommPort"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Comポート設定"
        CType(Me.nudTimer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cboNo1Port As System.Windows.Forms.ComboBox
    Public WithEvents lblNo1Label As System.Windows.Forms.Label
    Public WithEvents cboNo2Port As System.Windows.Forms.ComboBox
    Public WithEvents lblNo2Label As System.Windows.Forms.Label
    Public WithEvents cboNo3Port As System.Windows.Forms.ComboBox
    Public WithEvents lblNo3Label As System.Windows.Forms.Label
    Public WithEvents cboNo4Port As System.Windows.Forms.ComboBox
    Public WithEvents lblNo4Label As System.Windows.Forms.Label
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblTimerLabel As System.Windows.Forms.Label
    Public WithEvents lblTimerUnitLabel As System.Windows.Forms.Label
    Public WithEvents nudTimer As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbTg As System.Windows.Forms.RadioButton
    Friend WithEvents rbTgd As System.Windows.Forms.RadioButton
    Friend WithEvents cbChannel1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbChannel2 As System.Windows.Forms.CheckBox
    Friend WithEvents cbChannel3 As System.Windows.Forms.CheckBox
End Class
