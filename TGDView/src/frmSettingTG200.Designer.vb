<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettingTG200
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettingTG200))
        Me.cboFilamentSP2Value = New System.Windows.Forms.ComboBox()
        Me.cboFilamentSP1Value = New System.Windows.Forms.ComboBox()
        Me.lblFilamentSP2Title = New System.Windows.Forms.Label()
        Me.lblFilamentSP1Title = New System.Windows.Forms.Label()
        Me.lblFilamentTitle = New System.Windows.Forms.Label()
        Me.lblUSersensitivityFilTitle3 = New System.Windows.Forms.Label()
        Me.lblUSersensitivityFilValue1 = New System.Windows.Forms.Label()
        Me.lblUSersensitivityFilValue2 = New System.Windows.Forms.Label()
        Me.lblUSersensitivityFil2Value = New System.Windows.Forms.Label()
        Me.lblUSersensitivityFil1Value = New System.Windows.Forms.Label()
        Me.lblUSersensitivityFilTitle2 = New System.Windows.Forms.Label()
        Me.lblUSersensitivityFil2Title = New System.Windows.Forms.Label()
        Me.lblUSersensitivityFil1Title = New System.Windows.Forms.Label()
        Me.lblHLine6 = New System.Windows.Forms.Label()
        Me.tbUserSensitivityFil2 = New System.Windows.Forms.TrackBar()
        Me.tbUserSensitivityFil1 = New System.Windows.Forms.TrackBar()
        Me.lblUSersensitivityFilTitle = New System.Windows.Forms.Label()
        Me.lblOutputLabel = New System.Windows.Forms.Label()
        Me.nudAverageNumber = New System.Windows.Forms.NumericUpDown()
        Me.cboAverageNumber = New System.Windows.Forms.ComboBox()
        Me.lblAverageNumber = New System.Windows.Forms.Label()
        Me.cboMeasureControl = New System.Windows.Forms.ComboBox()
        Me.lblMeasureControl = New System.Windows.Forms.Label()
        Me.cboSensor = New System.Windows.Forms.ComboBox()
        Me.lblSensorlabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblPiraniLabel = New System.Windows.Forms.Label()
        Me.lblIonLabel = New System.Windows.Forms.Label()
        Me.nudPirani = New System.Windows.Forms.NumericUpDown()
        Me.nudIon = New System.Windows.Forms.NumericUpDown()
        Me.cboGAS = New System.Windows.Forms.ComboBox()
        Me.lblGASLabel = New System.Windows.Forms.Label()
        Me.cboEmission = New System.Windows.Forms.ComboBox()
        Me.lblEmissionLabel = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblTitleLabel = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblHLine5 = New System.Windows.Forms.Label()
        Me.lblHLine4 = New System.Windows.Forms.Label()
        Me.lblHLine3 = New System.Windows.Forms.Label()
        Me.lblHLine2 = New System.Windows.Forms.Label()
        Me.lblHLine1 = New System.Windows.Forms.Label()
        Me.lblVLine1 = New System.Windows.Forms.Label()
        Me.cboAnalog = New System.Windows.Forms.ComboBox()
        Me.lblNameLabel = New System.Windows.Forms.Label()
        Me.cboToughModeTemp = New System.Windows.Forms.ComboBox()
        Me.lblToughModeTempLabel = New System.Windows.Forms.Label()
        Me.nudSP2RE = New System.Windows.Forms.NumericUpDown()
        Me.nudSP2AE = New System.Windows.Forms.NumericUpDown()
        Me.nudSP1RE = New System.Windows.Forms.NumericUpDown()
        Me.nudSP1AE = New System.Windows.Forms.NumericUpDown()
        Me.lblSP2RUnitLabel = New System.Windows.Forms.Label()
        Me.lblSP2AUnitLabel = New System.Windows.Forms.Label()
        Me.lblSP1RUnitLabel = New System.Windows.Forms.Label()
        Me.lblSP1AUnitLabel = New System.Windows.Forms.Label()
        Me.lblSP2RLabel = New System.Windows.Forms.Label()
        Me.lblSP2ALabel = New System.Windows.Forms.Label()
        Me.lblSP1RLabel = New System.Windows.Forms.Label()
        Me.lblSP1ALabel = New System.Windows.Forms.Label()
        Me.nudSP2RM = New System.Windows.Forms.NumericUpDown()
        Me.nudSP2AM = New System.Windows.Forms.NumericUpDown()
        Me.nudSP1RM = New System.Windows.Forms.NumericUpDown()
        Me.nudSP1AM = New System.Windows.Forms.NumericUpDown()
        Me.cboUnit = New System.Windows.Forms.ComboBox()
        Me.lblUnitLabel = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        CType(Me.tbUserSensitivityFil2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbUserSensitivityFil1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAverageNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPirani, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudIon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSP2RE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSP2AE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSP1RE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSP1AE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSP2RM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSP2AM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSP1RM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSP1AM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboFilamentSP2Value
        '
        Me.cboFilamentSP2Value.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFilamentSP2Value.FormattingEnabled = True
        Me.cboFilamentSP2Value.Items.AddRange(New Object() {"ON", "OFF"})
        Me.cboFilamentSP2Value.Location = New System.Drawing.Point(170, 193)
        Me.cboFilamentSP2Value.Name = "cboFilamentSP2Value"
        Me.cboFilamentSP2Value.Size = New System.Drawing.Size(56, 20)
        Me.cboFilamentSP2Value.TabIndex = 29
        '
        'cboFilamentSP1Value
        '
        Me.cboFilamentSP1Value.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFilamentSP1Value.FormattingEnabled = True
        Me.cboFilamentSP1Value.Items.AddRange(New Object() {"ON", "OFF"})
        Me.cboFilamentSP1Value.Location = New System.Drawing.Point(170, 170)
        Me.cboFilamentSP1Value.Name = "cboFilamentSP1Value"
        Me.cboFilamentSP1Value.Size = New System.Drawing.Size(56, 20)
        Me.cboFilamentSP1Value.TabIndex = 27
        '
        'lblFilamentSP2Title
        '
        Me.lblFilamentSP2Title.AutoSize = True
        Me.lblFilamentSP2Title.Location = New System.Drawing.Point(122, 196)
        Me.lblFilamentSP2Title.Name = "lblFilamentSP2Title"
        Me.lblFilamentSP2Title.Size = New System.Drawing.Size(31, 12)
        Me.lblFilamentSP2Title.TabIndex = 28
        Me.lblFilamentSP2Title.Text = "SP2："
        '
        'lblFilamentSP1Title
        '
        Me.lblFilamentSP1Title.AutoSize = True
        Me.lblFilamentSP1Title.Location = New System.Drawing.Point(122, 173)
        Me.lblFilamentSP1Title.Name = "lblFilamentSP1Title"
        Me.lblFilamentSP1Title.Size = New System.Drawing.Size(31, 12)
        Me.lblFilamentSP1Title.TabIndex = 26
        Me.lblFilamentSP1Title.Text = "SP1："
        '
        'lblFilamentTitle
        '
        Me.lblFilamentTitle.AutoSize = True
        Me.lblFilamentTitle.Location = New System.Drawing.Point(9, 173)
        Me.lblFilamentTitle.Name = "lblFilamentTitle"
        Me.lblFilamentTitle.Size = New System.Drawing.Size(101, 12)
        Me.lblFilamentTitle.TabIndex = 25
        Me.lblFilamentTitle.Text = "フェラメント断線信号"
        '
        'lblUSersensitivityFilTitle3
        '
        Me.lblUSersensitivityFilTitle3.AutoSize = True
        Me.lblUSersensitivityFilTitle3.Location = New System.Drawing.Point(226, 246)
        Me.lblUSersensitivityFilTitle3.Name = "lblUSersensitivityFilTitle3"
        Me.lblUSersensitivityFilTitle3.Size = New System.Drawing.Size(11, 12)
        Me.lblUSersensitivityFilTitle3.TabIndex = 66
        Me.lblUSersensitivityFilTitle3.Text = "）"
        '
        'lblUSersensitivityFilValue1
        '
        Me.lblUSersensitivityFilValue1.AutoSize = True
        Me.lblUSersensitivityFilValue1.Location = New System.Drawing.Point(107, 246)
        Me.lblUSersensitivityFilValue1.Name = "lblUSersensitivityFilValue1"
        Me.lblUSersensitivityFilValue1.Size = New System.Drawing.Size(56, 12)
        Me.lblUSersensitivityFilValue1.TabIndex = 38
        Me.lblUSersensitivityFilValue1.Text = "Fil.1： 1.30"
        '
        'lblUSersensitivityFilValue2
        '
        Me.lblUSersensitivityFilValue2.AutoSize = True
        Me.lblUSersensitivityFilValue2.Location = New System.Drawing.Point(167, 246)
        Me.lblUSersensitivityFilValue2.Name = "lblUSersensitivityFilValue2"
        Me.lblUSersensitivityFilValue2.Size = New System.Drawing.Size(56, 12)
        Me.lblUSersensitivityFilValue2.TabIndex = 39
        Me.lblUSersensitivityFilValue2.Text = "Fil.2： 1.30"
        '
        'lblUSersensitivityFil2Value
        '
        Me.lblUSersensitivityFil2Value.AutoSize = True
        Me.lblUSersensitivityFil2Value.Location = New System.Drawing.Point(39, 285)
        Me.lblUSersensitivityFil2Value.Name = "lblUSersensitivityFil2Value"
        Me.lblUSersensitivityFil2Value.Size = New System.Drawing.Size(29, 12)
        Me.lblUSersensitivityFil2Value.TabIndex = 44
        Me.lblUSersensitivityFil2Value.Text = " 1.30"
        '
        'lblUSersensitivityFil1Value
        '
        Me.lblUSersensitivityFil1Value.AutoSize = True
        Me.lblUSersensitivityFil1Value.Location = New System.Drawing.Point(39, 264)
        Me.lblUSersensitivityFil1Value.Name = "lblUSersensitivityFil1Value"
        Me.lblUSersensitivityFil1Value.Size = New System.Drawing.Size(29, 12)
        Me.lblUSersensitivityFil1Value.TabIndex = 41
        Me.lblUSersensitivityFil1Value.Text = " 1.30"
        '
        'lblUSersensitivityFilTitle2
        '
        Me.lblUSersensitivityFilTitle2.AutoSize = True
        Me.lblUSersensitivityFilTitle2.Location = New System.Drawing.Point(44, 246)
        Me.lblUSersensitivityFilTitle2.Name = "lblUSersensitivityFilTitle2"
        Me.lblUSersensitivityFilTitle2.Size = New System.Drawing.Size(59, 12)
        Me.lblUSersensitivityFilTitle2.TabIndex = 37
        Me.lblUSersensitivityFilTitle2.Text = "（現在設定"
        '
        'lblUSersensitivityFil2Title
        '
        Me.lblUSersensitivityFil2Title.AutoSize = True
        Me.lblUSersensitivityFil2Title.Location = New System.Drawing.Point(9, 285)
        Me.lblUSersensitivityFil2Title.Name = "lblUSersensitivityFil2Title"
        Me.lblUSersensitivityFil2Title.Size = New System.Drawing.Size(32, 12)
        Me.lblUSersensitivityFil2Title.TabIndex = 43
        Me.lblUSersensitivityFil2Title.Text = "Fil.2："
        '
        'lblUSersensitivityFil1Title
        '
        Me.lblUSersensitivityFil1Title.AutoSize = True
        Me.lblUSersensitivityFil1Title.Location = New System.Drawing.Point(9, 263)
        Me.lblUSersensitivityFil1Title.Name = "lblUSersensitivityFil1Title"
        Me.lblUSersensitivityFil1Title.Size = New System.Drawing.Size(32, 12)
        Me.lblUSersensitivityFil1Title.TabIndex = 40
        Me.lblUSersensitivityFil1Title.Text = "Fil.1："
        '
        'lblHLine6
        '
        Me.lblHLine6.BackColor = System.Drawing.Color.Black
        Me.lblHLine6.Location = New System.Drawing.Point(2, 306)
        Me.lblHLine6.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHLine6.Name = "lblHLine6"
        Me.lblHLine6.Size = New System.Drawing.Size(512, 1)
        Me.lblHLine6.TabIndex = 64
        '
        'tbUserSensitivityFil2
        '
        Me.tbUserSensitivityFil2.AutoSize = False
        Me.tbUserSensitivityFil2.Location = New System.Drawing.Point(74, 282)
        Me.tbUserSensitivityFil2.Maximum = 200
        Me.tbUserSensitivityFil2.Minimum = 10
        Me.tbUserSensitivityFil2.Name = "tbUserSensitivityFil2"
        Me.tbUserSensitivityFil2.Size = New System.Drawing.Size(179, 26)
        Me.tbUserSensitivityFil2.TabIndex = 45
        Me.tbUserSensitivityFil2.TickFrequency = 0
        Me.tbUserSensitivityFil2.TickStyle = System.Windows.Forms.TickStyle.None
        Me.tbUserSensitivityFil2.Value = 10
        '
        'tbUserSensitivityFil1
        '
        Me.tbUserSensitivityFil1.AutoSize = False
        Me.tbUserSensitivityFil1.Location = New System.Drawing.Point(74, 259)
        Me.tbUserSensitivityFil1.Maximum = 200
        Me.tbUserSensitivityFil1.Minimum = 10
        Me.tbUserSensitivityFil1.Name = "tbUserSensitivityFil1"
        Me.tbUserSensitivityFil1.Size = New System.Drawing.Size(179, 26)
        Me.tbUserSensitivityFil1.TabIndex = 42
        Me.tbUserSensitivityFil1.TickFrequency = 0
        Me.tbUserSensitivityFil1.TickStyle = System.Windows.Forms.TickStyle.None
        Me.tbUserSensitivityFil1.Value = 10
        '
        'lblUSersensitivityFilTitle
        '
        Me.lblUSersensitivityFilTitle.AutoSize = True
        Me.lblUSersensitivityFilTitle.Location = New System.Drawing.Point(9, 229)
        Me.lblUSersensitivityFilTitle.Name = "lblUSersensitivityFilTitle"
        Me.lblUSersensitivityFilTitle.Size = New System.Drawing.Size(83, 12)
        Me.lblUSersensitivityFilTitle.TabIndex = 36
        Me.lblUSersensitivityFilTitle.Text = "ユーザ感度設定"
        '
        'lblOutputLabel
        '
        Me.lblOutputLabel.AutoSize = True
        Me.lblOutputLabel.Location = New System.Drawing.Point(265, 65)
        Me.lblOutputLabel.Name = "lblOutputLabel"
        Me.lblOutputLabel.Size = New System.Drawing.Size(100, 12)
        Me.lblOutputLabel.TabIndex = 7
        Me.lblOutputLabel.Text = "アナログ出力モード："
        '
        'nudAverageNumber
        '
        Me.nudAverageNumber.Location = New System.Drawing.Point(458, 319)
        Me.nudAverageNumber.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudAverageNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudAverageNumber.Name = "nudAverageNumber"
        Me.nudAverageNumber.Size = New System.Drawing.Size(48, 19)
        Me.nudAverageNumber.TabIndex = 54
        Me.nudAverageNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudAverageNumber.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'cboAverageNumber
        '
        Me.cboAverageNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAverageNumber.FormattingEnabled = True
        Me.cboAverageNumber.Items.AddRange(New Object() {"1(最速)", "10(高速)", "50(通常)", "500(低速)", "USER"})
        Me.cboAverageNumber.Location = New System.Drawing.Point(377, 318)
        Me.cboAverageNumber.Name = "cboAverageNumber"
        Me.cboAverageNumber.Size = New System.Drawing.Size(72, 20)
        Me.cboAverageNumber.TabIndex = 53
        '
        'lblAverageNumber
        '
        Me.lblAverageNumber.AutoSize = True
        Me.lblAverageNumber.Location = New System.Drawing.Point(265, 321)
        Me.lblAverageNumber.Name = "lblAverageNumber"
        Me.lblAverageNumber.Size = New System.Drawing.Size(71, 12)
        Me.lblAverageNumber.TabIndex = 52
        Me.lblAverageNumber.Text = "平均化個数："
        '
        'cboMeasureControl
        '
        Me.cboMeasureControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMeasureControl.FormattingEnabled = True
        Me.cboMeasureControl.Items.AddRange(New Object() {"ノーマル", "電気信号"})
        Me.cboMeasureControl.Location = New System.Drawing.Point(377, 275)
        Me.cboMeasureControl.Name = "cboMeasureControl"
        Me.cboMeasureControl.Size = New System.Drawing.Size(120, 20)
        Me.cboMeasureControl.TabIndex = 49
        '
        'lblMeasureControl
        '
        Me.lblMeasureControl.AutoSize = True
        Me.lblMeasureControl.Location = New System.Drawing.Point(265, 279)
        Me.lblMeasureControl.Name = "lblMeasureControl"
        Me.lblMeasureControl.Size = New System.Drawing.Size(113, 12)
        Me.lblMeasureControl.TabIndex = 48
        Me.lblMeasureControl.Text = "測定開始/停止制御："
        '
        'cboSensor
        '
        Me.cboSensor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSensor.FormattingEnabled = True
        Me.cboSensor.Items.AddRange(New Object() {"COMBI", "SINGLE"})
        Me.cboSensor.Location = New System.Drawing.Point(121, 318)
        Me.cboSensor.Name = "cboSensor"
        Me.cboSensor.Size = New System.Drawing.Size(80, 20)
        Me.cboSensor.TabIndex = 51
        Me.cboSensor.Visible = False
        '
        'lblSensorlabel
        '
        Me.lblSensorlabel.AutoSize = True
        Me.lblSensorlabel.Location = New System.Drawing.Point(9, 321)
        Me.lblSensorlabel.Name = "lblSensorlabel"
        Me.lblSensorlabel.Size = New System.Drawing.Size(74, 12)
        Me.lblSensorlabel.TabIndex = 50
        Me.lblSensorlabel.Text = "センサー種類："
        Me.lblSensorlabel.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(2, 349)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(512, 1)
        Me.Label1.TabIndex = 65
        '
        'lblPiraniLabel
        '
        Me.lblPiraniLabel.AutoSize = True
        Me.lblPiraniLabel.Location = New System.Drawing.Point(441, 173)
        Me.lblPiraniLabel.Name = "lblPiraniLabel"
        Me.lblPiraniLabel.Size = New System.Drawing.Size(31, 12)
        Me.lblPiraniLabel.TabIndex = 34
        Me.lblPiraniLabel.Text = "ピラニ"
        Me.lblPiraniLabel.Visible = False
        '
        'lblIonLabel
        '
        Me.lblIonLabel.AutoSize = True
        Me.lblIonLabel.Location = New System.Drawing.Point(377, 173)
        Me.lblIonLabel.Name = "lblIonLabel"
        Me.lblIonLabel.Size = New System.Drawing.Size(32, 12)
        Me.lblIonLabel.TabIndex = 32
        Me.lblIonLabel.Text = "イオン"
        '
        'nudPirani
        '
        Me.nudPirani.DecimalPlaces = 2
        Me.nudPirani.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudPirani.Location = New System.Drawing.Point(441, 193)
        Me.nudPirani.Maximum = New Decimal(New Integer() {9999, 0, 0, 131072})
        Me.nudPirani.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudPirani.Name = "nudPirani"
        Me.nudPirani.Size = New System.Drawing.Size(56, 19)
        Me.nudPirani.TabIndex = 35
        Me.nudPirani.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudPirani.Value = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudPirani.Visible = False
        '
        'nudIon
        '
        Me.nudIon.DecimalPlaces = 2
        Me.nudIon.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudIon.Location = New System.Drawing.Point(377, 193)
        Me.nudIon.Maximum = New Decimal(New Integer() {9999, 0, 0, 131072})
        Me.nudIon.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudIon.Name = "nudIon"
        Me.nudIon.Size = New System.Drawing.Size(56, 19)
        Me.nudIon.TabIndex = 33
        Me.nudIon.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudIon.Value = New Decimal(New Integer() {1, 0, 0, 131072})
        '
        'cboGAS
        '
        Me.cboGAS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGAS.FormattingEnabled = True
        Me.cboGAS.Items.AddRange(New Object() {"N2", "Ar", "H2", "USER"})
        Me.cboGAS.Location = New System.Drawing.Point(313, 193)
        Me.cboGAS.Name = "cboGAS"
        Me.cboGAS.Size = New System.Drawing.Size(56, 20)
        Me.cboGAS.TabIndex = 31
        '
        'lblGASLabel
        '
        Me.lblGASLabel.AutoSize = True
        Me.lblGASLabel.Location = New System.Drawing.Point(265, 197)
        Me.lblGASLabel.Name = "lblGASLabel"
        Me.lblGASLabel.Size = New System.Drawing.Size(42, 12)
        Me.lblGASLabel.TabIndex = 30
        Me.lblGASLabel.Text = "ガス種："
        '
        'cboEmission
        '
        Me.cboEmission.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEmission.FormattingEnabled = True
        Me.cboEmission.Items.AddRange(New Object() {"AUTO", "42", "2500"})
        Me.cboEmission.Location = New System.Drawing.Point(377, 233)
        Me.cboEmission.Name = "cboEmission"
        Me.cboEmission.Size = New System.Drawing.Size(56, 20)
        Me.cboEmission.TabIndex = 47
        '
        'lblEmissionLabel
        '
        Me.lblEmissionLabel.AutoSize = True
        Me.lblEmissionLabel.Location = New System.Drawing.Point(265, 237)
        Me.lblEmissionLabel.Name = "lblEmissionLabel"
        Me.lblEmissionLabel.Size = New System.Drawing.Size(83, 12)
        Me.lblEmissionLabel.TabIndex = 46
        Me.lblEmissionLabel.Text = "エミッション電流："
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(329, 362)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(21, 21)
        Me.lblTitle.TabIndex = 56
        Me.lblTitle.Text = "0"
        '
        'lblTitleLabel
        '
        Me.lblTitleLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTitleLabel.AutoSize = True
        Me.lblTitleLabel.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitleLabel.Location = New System.Drawing.Point(9, 362)
        Me.lblTitleLabel.Name = "lblTitleLabel"
        Me.lblTitleLabel.Size = New System.Drawing.Size(294, 21)
        Me.lblTitleLabel.TabIndex = 55
        Me.lblTitleLabel.Text = "タフゲージ200 セッティング 機器No."
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(89, 62)
        Me.txtName.MaxLength = 20
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(152, 19)
        Me.txtName.TabIndex = 6
        '
        'lblHLine5
        '
        Me.lblHLine5.BackColor = System.Drawing.Color.Black
        Me.lblHLine5.Location = New System.Drawing.Point(257, 263)
        Me.lblHLine5.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHLine5.Name = "lblHLine5"
        Me.lblHLine5.Size = New System.Drawing.Size(256, 1)
        Me.lblHLine5.TabIndex = 63
        '
        'lblHLine4
        '
        Me.lblHLine4.BackColor = System.Drawing.Color.Black
        Me.lblHLine4.Location = New System.Drawing.Point(1, 221)
        Me.lblHLine4.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHLine4.Name = "lblHLine4"
        Me.lblHLine4.Size = New System.Drawing.Size(512, 1)
        Me.lblHLine4.TabIndex = 62
        '
        'lblHLine3
        '
        Me.lblHLine3.BackColor = System.Drawing.Color.Black
        Me.lblHLine3.Location = New System.Drawing.Point(1, 161)
        Me.lblHLine3.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHLine3.Name = "lblHLine3"
        Me.lblHLine3.Size = New System.Drawing.Size(512, 1)
        Me.lblHLine3.TabIndex = 61
        '
        'lblHLine2
        '
        Me.lblHLine2.BackColor = System.Drawing.Color.Black
        Me.lblHLine2.Location = New System.Drawing.Point(1, 93)
        Me.lblHLine2.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHLine2.Name = "lblHLine2"
        Me.lblHLine2.Size = New System.Drawing.Size(512, 1)
        Me.lblHLine2.TabIndex = 60
        '
        'lblHLine1
        '
        Me.lblHLine1.BackColor = System.Drawing.Color.Black
        Me.lblHLine1.Location = New System.Drawing.Point(1, 45)
        Me.lblHLine1.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHLine1.Name = "lblHLine1"
        Me.lblHLine1.Size = New System.Drawing.Size(512, 1)
        Me.lblHLine1.TabIndex = 59
        '
        'lblVLine1
        '
        Me.lblVLine1.BackColor = System.Drawing.Color.Black
        Me.lblVLine1.Location = New System.Drawing.Point(257, 5)
        Me.lblVLine1.Margin = New System.Windows.Forms.Padding(0)
        Me.lblVLine1.Name = "lblVLine1"
        Me.lblVLine1.Size = New System.Drawing.Size(1, 344)
        Me.lblVLine1.TabIndex = 58
        '
        'cboAnalog
        '
        Me.cboAnalog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnalog.FormattingEnabled = True
        Me.cboAnalog.Items.AddRange(New Object() {"仮数", "指数", "対数", "複合"})
        Me.cboAnalog.Location = New System.Drawing.Point(377, 61)
        Me.cboAnalog.Name = "cboAnalog"
        Me.cboAnalog.Size = New System.Drawing.Size(56, 20)
        Me.cboAnalog.TabIndex = 8
        '
        'lblNameLabel
        '
        Me.lblNameLabel.AutoSize = True
        Me.lblNameLabel.Location = New System.Drawing.Point(9, 65)
        Me.lblNameLabel.Name = "lblNameLabel"
        Me.lblNameLabel.Size = New System.Drawing.Size(35, 12)
        Me.lblNameLabel.TabIndex = 5
        Me.lblNameLabel.Text = "名前："
        '
        'cboToughModeTemp
        '
        Me.cboToughModeTemp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboToughModeTemp.FormattingEnabled = True
        Me.cboToughModeTemp.Items.AddRange(New Object() {"DISABLE", "300", "500", "700", "900"})
        Me.cboToughModeTemp.Location = New System.Drawing.Point(377, 13)
        Me.cboToughModeTemp.Name = "cboToughModeTemp"
        Me.cboToughModeTemp.Size = New System.Drawing.Size(80, 20)
        Me.cboToughModeTemp.TabIndex = 4
        '
        'lblToughModeTempLabel
        '
        Me.lblToughModeTempLabel.AutoSize = True
        Me.lblToughModeTempLabel.Location = New System.Drawing.Point(265, 17)
        Me.lblToughModeTempLabel.Name = "lblToughModeTempLabel"
        Me.lblToughModeTempLabel.Size = New System.Drawing.Size(79, 12)
        Me.lblToughModeTempLabel.TabIndex = 3
        Me.lblToughModeTempLabel.Text = "タフモード温度："
        '
        'nudSP2RE
        '
        Me.nudSP2RE.Location = New System.Drawing.Point(449, 109)
        Me.nudSP2RE.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudSP2RE.Minimum = New Decimal(New Integer() {7, 0, 0, -2147483648})
        Me.nudSP2RE.Name = "nudSP2RE"
        Me.nudSP2RE.Size = New System.Drawing.Size(48, 19)
        Me.nudSP2RE.TabIndex = 20
        Me.nudSP2RE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSP2RE.Value = New Decimal(New Integer() {7, 0, 0, -2147483648})
        '
        'nudSP2AE
        '
        Me.nudSP2AE.Location = New System.Drawing.Point(449, 133)
        Me.nudSP2AE.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudSP2AE.Minimum = New Decimal(New Integer() {7, 0, 0, -2147483648})
        Me.nudSP2AE.Name = "nudSP2AE"
        Me.nudSP2AE.Size = New System.Drawing.Size(48, 19)
        Me.nudSP2AE.TabIndex = 24
        Me.nudSP2AE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSP2AE.Value = New Decimal(New Integer() {7, 0, 0, -2147483648})
        '
        'nudSP1RE
        '
        Me.nudSP1RE.Location = New System.Drawing.Point(193, 109)
        Me.nudSP1RE.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudSP1RE.Minimum = New Decimal(New Integer() {7, 0, 0, -2147483648})
        Me.nudSP1RE.Name = "nudSP1RE"
        Me.nudSP1RE.Size = New System.Drawing.Size(48, 19)
        Me.nudSP1RE.TabIndex = 12
        Me.nudSP1RE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSP1RE.Value = New Decimal(New Integer() {7, 0, 0, -2147483648})
        '
        'nudSP1AE
        '
        Me.nudSP1AE.Location = New System.Drawing.Point(193, 133)
        Me.nudSP1AE.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudSP1AE.Minimum = New Decimal(New Integer() {7, 0, 0, -2147483648})
        Me.nudSP1AE.Name = "nudSP1AE"
        Me.nudSP1AE.Size = New System.Drawing.Size(48, 19)
        Me.nudSP1AE.TabIndex = 16
        Me.nudSP1AE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSP1AE.Value = New Decimal(New Integer() {7, 0, 0, -2147483648})
        '
        'lblSP2RUnitLabel
        '
        Me.lblSP2RUnitLabel.AutoSize = True
        Me.lblSP2RUnitLabel.Location = New System.Drawing.Point(425, 112)
        Me.lblSP2RUnitLabel.Name = "lblSP2RUnitLabel"
        Me.lblSP2RUnitLabel.Size = New System.Drawing.Size(24, 12)
        Me.lblSP2RUnitLabel.TabIndex = 19
        Me.lblSP2RUnitLabel.Text = "×E"
        '
        'lblSP2AUnitLabel
        '
        Me.lblSP2AUnitLabel.AutoSize = True
        Me.lblSP2AUnitLabel.Location = New System.Drawing.Point(425, 136)
        Me.lblSP2AUnitLabel.Name = "lblSP2AUnitLabel"
        Me.lblSP2AUnitLabel.Size = New System.Drawing.Size(24, 12)
        Me.lblSP2AUnitLabel.TabIndex = 23
        Me.lblSP2AUnitLabel.Text = "×E"
        '
        'lblSP1RUnitLabel
        '
        Me.lblSP1RUnitLabel.AutoSize = True
        Me.lblSP1RUnitLabel.Location = New System.Drawing.Point(169, 112)
        Me.lblSP1RUnitLabel.Name = "lblSP1RUnitLabel"
        Me.lblSP1RUnitLabel.Size = New System.Drawing.Size(24, 12)
        Me.lblSP1RUnitLabel.TabIndex = 11
        Me.lblSP1RUnitLabel.Text = "×E"
        '
        'lblSP1AUnitLabel
        '
        Me.lblSP1AUnitLabel.AutoSize = True
        Me.lblSP1AUnitLabel.Location = New System.Drawing.Point(169, 136)
        Me.lblSP1AUnitLabel.Name = "lblSP1AUnitLabel"
        Me.lblSP1AUnitLabel.Size = New System.Drawing.Size(24, 12)
        Me.lblSP1AUnitLabel.TabIndex = 15
        Me.lblSP1AUnitLabel.Text = "×E"
        '
        'lblSP2RLabel
        '
        Me.lblSP2RLabel.AutoSize = True
        Me.lblSP2RLabel.Location = New System.Drawing.Point(265, 112)
        Me.lblSP2RLabel.Name = "lblSP2RLabel"
        Me.lblSP2RLabel.Size = New System.Drawing.Size(100, 12)
        Me.lblSP2RLabel.TabIndex = 17
        Me.lblSP2RLabel.Text = "SP2リリースポイント："
        '
        'lblSP2ALabel
        '
        Me.lblSP2ALabel.AutoSize = True
        Me.lblSP2ALabel.Location = New System.Drawing.Point(265, 136)
        Me.lblSP2ALabel.Name = "lblSP2ALabel"
        Me.lblSP2ALabel.Size = New System.Drawing.Size(99, 12)
        Me.lblSP2ALabel.TabIndex = 21
        Me.lblSP2ALabel.Text = "SP2アタックポイント："
        '
        'lblSP1RLabel
        '
        Me.lblSP1RLabel.AutoSize = True
        Me.lblSP1RLabel.Location = New System.Drawing.Point(9, 112)
        Me.lblSP1RLabel.Name = "lblSP1RLabel"
        Me.lblSP1RLabel.Size = New System.Drawing.Size(100, 12)
        Me.lblSP1RLabel.TabIndex = 9
        Me.lblSP1RLabel.Text = "SP1リリースポイント："
        '
        'lblSP1ALabel
        '
        Me.lblSP1ALabel.AutoSize = True
        Me.lblSP1ALabel.Location = New System.Drawing.Point(9, 136)
        Me.lblSP1ALabel.Name = "lblSP1ALabel"
        Me.lblSP1ALabel.Size = New System.Drawing.Size(99, 12)
        Me.lblSP1ALabel.TabIndex = 13
        Me.lblSP1ALabel.Text = "SP1アタックポイント："
        '
        'nudSP2RM
        '
        Me.nudSP2RM.DecimalPlaces = 2
        Me.nudSP2RM.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudSP2RM.Location = New System.Drawing.Point(377, 109)
        Me.nudSP2RM.Maximum = New Decimal(New Integer() {999, 0, 0, 131072})
        Me.nudSP2RM.Minimum = New Decimal(New Integer() {100, 0, 0, 131072})
        Me.nudSP2RM.Name = "nudSP2RM"
        Me.nudSP2RM.Size = New System.Drawing.Size(48, 19)
        Me.nudSP2RM.TabIndex = 18
        Me.nudSP2RM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSP2RM.Value = New Decimal(New Integer() {100, 0, 0, 131072})
        '
        'nudSP2AM
        '
        Me.nudSP2AM.DecimalPlaces = 2
        Me.nudSP2AM.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudSP2AM.Location = New System.Drawing.Point(377, 133)
        Me.nudSP2AM.Maximum = New Decimal(New Integer() {999, 0, 0, 131072})
        Me.nudSP2AM.Minimum = New Decimal(New Integer() {100, 0, 0, 131072})
        Me.nudSP2AM.Name = "nudSP2AM"
        Me.nudSP2AM.Size = New System.Drawing.Size(48, 19)
        Me.nudSP2AM.TabIndex = 22
        Me.nudSP2AM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSP2AM.Value = New Decimal(New Integer() {100, 0, 0, 131072})
        '
        'nudSP1RM
        '
        Me.nudSP1RM.DecimalPlaces = 2
        Me.nudSP1RM.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudSP1RM.Location = New System.Drawing.Point(121, 109)
        Me.nudSP1RM.Maximum = New Decimal(New Integer() {999, 0, 0, 131072})
        Me.nudSP1RM.Minimum = New Decimal(New Integer() {100, 0, 0, 131072})
        Me.nudSP1RM.Name = "nudSP1RM"
        Me.nudSP1RM.Size = New System.Drawing.Size(48, 19)
        Me.nudSP1RM.TabIndex = 10
        Me.nudSP1RM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSP1RM.Value = New Decimal(New Integer() {100, 0, 0, 131072})
        '
        'nudSP1AM
        '
        Me.nudSP1AM.DecimalPlaces = 2
        Me.nudSP1AM.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudSP1AM.Location = New System.Drawing.Point(121, 133)
        Me.nudSP1AM.Maximum = New Decimal(New Integer() {999, 0, 0, 131072})
        Me.nudSP1AM.Minimum = New Decimal(New Integer() {100, 0, 0, 131072})
        Me.nudSP1AM.Name = "nudSP1AM"
        Me.nudSP1AM.Size = New System.Drawing.Size(48, 19)
        Me.nudSP1AM.TabIndex = 14
        Me.nudSP1AM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudSP1AM.Value = New Decimal(New Integer() {100, 0, 0, 131072})
        '
        'cboUnit
        '
        Me.cboUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnit.FormattingEnabled = True
        Me.cboUnit.Items.AddRange(New Object() {"Pa", "Torr", "mbar"})
        Me.cboUnit.Location = New System.Drawing.Point(121, 13)
        Me.cboUnit.Name = "cboUnit"
        Me.cboUnit.Size = New System.Drawing.Size(72, 20)
        Me.cboUnit.TabIndex = 2
        '
        'lblUnitLabel
        '
        Me.lblUnitLabel.AutoSize = True
        Me.lblUnitLabel.Location = New System.Drawing.Point(9, 17)
        Me.lblUnitLabel.Name = "lblUnitLabel"
        Me.lblUnitLabel.Size = New System.Drawing.Size(59, 12)
        Me.lblUnitLabel.TabIndex = 1
        Me.lblUnitLabel.Text = "圧力単位："
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(434, 364)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(354, 364)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 57
        Me.cmdOK.Text = "適用"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmSettingTG200
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(514, 392)
        Me.ControlBox = False
        Me.Controls.Add(Me.cboFilamentSP2Value)
        Me.Controls.Add(Me.cboFilamentSP1Value)
        Me.Controls.Add(Me.lblFilamentSP2Title)
        Me.Controls.Add(Me.lblFilamentSP1Title)
        Me.Controls.Add(Me.lblFilamentTitle)
        Me.Controls.Add(Me.lblUSersensitivityFilTitle3)
        Me.Controls.Add(Me.lblUSersensitivityFilValue1)
        Me.Controls.Add(Me.lblUSersensitivityFilValue2)
        Me.Controls.Add(Me.lblUSersensitivityFil2Value)
        Me.Controls.Add(Me.lblUSersensitivityFil1Value)
        Me.Controls.Add(Me.lblUSersensitivityFilTitle2)
        Me.Controls.Add(Me.lblUSersensitivityFil2Title)
        Me.Controls.Add(Me.lblUSersensitivityFil1Title)
        Me.Controls.Add(Me.lblHLine6)
        Me.Controls.Add(Me.tbUserSensitivityFil2)
        Me.Controls.Add(Me.tbUserSensitivityFil1)
        Me.Controls.Add(Me.lblUSersensitivityFilTitle)
        Me.Controls.Add(Me.lblOutputLabel)
        Me.Controls.Add(Me.nudAverageNumber)
        Me.Controls.Add(Me.cboAverageNumber)
        Me.Controls.Add(Me.lblAverageNumber)
        Me.Controls.Add(Me.cboMeasureControl)
        Me.Controls.Add(Me.lblMeasureControl)
        Me.Controls.Add(Me.cboSensor)
        Me.Controls.Add(Me.lblSensorlabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblPiraniLabel)
        Me.Controls.Add(Me.lblIonLabel)
        Me.Controls.Add(Me.nudPirani)
        Me.Controls.Add(Me.nudIon)
        Me.Controls.Add(Me.cboGAS)
        Me.Controls.Add(Me.lblGASLabel)
        Me.Controls.Add(Me.cboEmission)
        Me.Controls.Add(Me.lblEmissionLabel)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblTitleLabel)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblHLine5)
        Me.Controls.Add(Me.lblHLine4)
        Me.Controls.Add(Me.lblHLine3)
        Me.Controls.Add(Me.lblHLine2)
        Me.Controls.Add(Me.lblHLine1)
        Me.Controls.Add(Me.lblVLine1)
        Me.Controls.Add(Me.cboAnalog)
        Me.Controls.Add(Me.lblNameLabel)
        Me.Controls.Add(Me.cboToughModeTemp)
        Me.Controls.Add(Me.lblToughModeTempLabel)
        Me.Controls.Add(Me.nudSP2RE)
        Me.Controls.Add(Me.nudSP2AE)
        Me.Controls.Add(Me.nudSP1RE)
        Me.Controls.Add(Me.nudSP1AE)
        Me.Controls.Add(Me.lblSP2RUnitLabel)
        Me.Controls.Add(Me.lblSP2AUnitLabel)
        Me.Controls.Add(Me.lblSP1RUnitLabel)
        Me.Controls.Add(Me.lblSP1AUnitLabel)
        Me.Controls.Add(Me.lblSP2RLabel)
        Me.Controls.Add(Me.lblSP2ALabel)
        Me.Controls.Add(Me.lblSP1RLabel)
        Me.Controls.Add(Me.lblSP1ALabel)
        Me.Controls.Add(Me.nudSP2RM)
        Me.Controls.Add(Me.nudSP2AM)
        Me.Controls.Add(Me.nudSP1RM)
        Me.Controls.Add(Me.nudSP1AM)
        Me.Controls.Add(Me.cboUnit)
        Me.Controls.Add(Me.lblUnitLabel)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettingTG200"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToughGauge Setting"
        CType(Me.tbUserSensitivityFil2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbUserSensitivityFil1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAverageNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPirani, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudIon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSP2RE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSP2AE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSP1RE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSP1AE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSP2RM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSP2AM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSP1RM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSP1AM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cboFilamentSP2Value As System.Windows.Forms.ComboBox
    Public WithEvents cboFilamentSP1Value As System.Windows.Forms.ComboBox
    Public WithEvents lblFilamentSP2Title As System.Windows.Forms.Label
    Public WithEvents lblFilamentSP1Title As System.Windows.Forms.Label
    Public WithEvents lblFilamentTitle As System.Windows.Forms.Label
    Public WithEvents lblUSersensitivityFilTitle3 As System.Windows.Forms.Label
    Public WithEvents lblUSersensitivityFilValue1 As System.Windows.Forms.Label
    Public WithEvents lblUSersensitivityFilValue2 As System.Windows.Forms.Label
    Public WithEvents lblUSersensitivityFil2Value As System.Windows.Forms.Label
    Public WithEvents lblUSersensitivityFil1Value As System.Windows.Forms.Label
    Public WithEvents lblUSersensitivityFilTitle2 As System.Windows.Forms.Label
    Public WithEvents lblUSersensitivityFil2Title As System.Windows.Forms.Label
    Public WithEvents lblUSersensitivityFil1Title As System.Windows.Forms.Label
    Public WithEvents lblHLine6 As System.Windows.Forms.Label
    Friend WithEvents tbUserSensitivityFil2 As System.Windows.Forms.TrackBar
    Friend WithEvents tbUserSensitivityFil1 As System.Windows.Forms.TrackBar
    Public WithEvents lblUSersensitivityFilTitle As System.Windows.Forms.Label
    Public WithEvents lblOutputLabel As System.Windows.Forms.Label
    Public WithEvents nudAverageNumber As System.Windows.Forms.NumericUpDown
    Public WithEvents cboAverageNumber As System.Windows.Forms.ComboBox
    Public WithEvents lblAverageNumber As System.Windows.Forms.Label
    Public WithEvents cboMeasureControl As System.Windows.Forms.ComboBox
    Public WithEvents lblMeasureControl As System.Windows.Forms.Label
    Public WithEvents cboSensor As System.Windows.Forms.ComboBox
    Public WithEvents lblSensorlabel As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblPiraniLabel As System.Windows.Forms.Label
    Public WithEvents lblIonLabel As System.Windows.Forms.Label
    Public WithEvents nudPirani As System.Windows.Forms.NumericUpDown
    Public WithEvents nudIon As System.Windows.Forms.NumericUpDown
    Public WithEvents cboGAS As System.Windows.Forms.ComboBox
    Public WithEvents lblGASLabel As System.Windows.Forms.Label
    Public WithEvents cboEmission As System.Windows.Forms.ComboBox
    Public WithEvents lblEmissionLabel As System.Windows.Forms.Label
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents lblTitleLabel As System.Windows.Forms.Label
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents lblHLine5 As System.Windows.Forms.Label
    Public WithEvents lblHLine4 As System.Windows.Forms.Label
    Public WithEvents lblHLine3 As System.Windows.Forms.Label
    Public WithEvents lblHLine2 As System.Windows.Forms.Label
    Public WithEvents lblHLine1 As System.Windows.Forms.Label
    Public WithEvents lblVLine1 As System.Windows.Forms.Label
    Public WithEvents cboAnalog As System.Windows.Forms.ComboBox
    Public WithEvents lblNameLabel As System.Windows.Forms.Label
    Public WithEvents cboToughModeTemp As System.Windows.Forms.ComboBox
    Public WithEvents lblToughModeTempLabel As System.Windows.Forms.Label
    Public WithEvents nudSP2RE As System.Windows.Forms.NumericUpDown
    Public WithEvents nudSP2AE As System.Windows.Forms.NumericUpDown
    Public WithEvents nudSP1RE As System.Windows.Forms.NumericUpDown
    Public WithEvents nudSP1AE As System.Windows.Forms.NumericUpDown
    Public WithEvents lblSP2RUnitLabel As System.Windows.Forms.Label
    Public WithEvents lblSP2AUnitLabel As System.Windows.Forms.Label
    Public WithEvents lblSP1RUnitLabel As System.Windows.Forms.Label
    Public WithEvents lblSP1AUnitLabel As System.Windows.Forms.Label
    Public WithEvents lblSP2RLabel As System.Windows.Forms.Label
    Public WithEvents lblSP2ALabel As System.Windows.Forms.Label
    Public WithEvents lblSP1RLabel As System.Windows.Forms.Label
    Public WithEvents lblSP1ALabel As System.Windows.Forms.Label
    Public WithEvents nudSP2RM As System.Windows.Forms.NumericUpDown
    Public WithEvents nudSP2AM As System.Windows.Forms.NumericUpDown
    Public WithEvents nudSP1RM As System.Windows.Forms.NumericUpDown
    Public WithEvents nudSP1AM As System.Windows.Forms.NumericUpDown
    Public WithEvents cboUnit As System.Windows.Forms.ComboBox
    Public WithEvents lblUnitLabel As System.Windows.Forms.Label
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
End Class
