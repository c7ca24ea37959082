''' <summary>
''' Edits one entry of the global gaudtSetting array for a ToughGauge 300C in a dialog. LoadSetting
''' copies the entry at the given index into the controls, mapping stored codes to combo indices and
''' clamping numbers to control ranges. SaveSetting copies the controls back into that same entry,
''' so LoadSetting must run first to set mintNo. Each set point is shown as a mantissa box and an
''' exponent box, and the exponent limits depend on the pressure unit. When the unit changes,
''' cboUnit_SelectedIndexChanged reads the set points, resets the limits, converts the values
''' between units and shows them again; OK saves and closes, Cancel only closes.
''' </summary>
Public Class frmSettingTG300C
    ''' <summary>
    ''' Index into gaudtSetting of the entry being edited; LoadSetting sets it and every later read
    ''' and write of the entry uses it.
    ''' </summary>
    Dim mintNo As Integer
    ''' <summary>
    ''' Unit index that the set point controls are currently expressed in.
    ''' cboUnit_SelectedIndexChanged passes it as the old unit and then updates it, so a change
    ''' event that leaves the index the same does nothing.
    ''' </summary>
    Dim mintSelectedIndex As Integer

    '*************************************************
    '    機能:  ロード処理 
    '*************************************************
    Public Sub LoadSetting(ByVal intNo As Integer)

        Dim strTmp() As String
        Dim strTmp2 As String

        ' intNo is zero-based; the title and label show it plus one, so entry 0 appears as No.1.
        mintNo = intNo

        Me.Text = "ToughGauge 300C Setting No." & CStr(mintNo + 1)
        Me.lblTitle.Text = CStr(mintNo + 1)

        ' While blnIsEmission is set, the sensor type can't be changed here, but its stored value
        ' is still loaded and saved.
        If gaudtSetting(mintNo).blnIsEmission = False Then
            Me.cboSensor.Enabled = True
        Else
            Me.cboSensor.Enabled = False
        End If

        '圧力単位
        Select Case gaudtSetting(mintNo).bytUnit
            ' Changing cboUnit.SelectedIndex here raises cboUnit_SelectedIndexChanged, which
            ' compares against the previous mintSelectedIndex. Anything it does to the SP1 and SP2
            ' boxes is overwritten by the loading below, and mintSelectedIndex is reassigned
            ' afterwards.
            Case 0
                Me.cboUnit.SelectedIndex = 0
            Case 1
                Me.cboUnit.SelectedIndex = 1
            Case 2
                Me.cboUnit.SelectedIndex = 2
            ' Unit codes other than 0 to 2 show index 0, which SaveSetting then stores as 0.
            Case Else
                Me.cboUnit.SelectedIndex = 0
        End Select

        ' Must follow the unit selection, because the exponent limits it sets are the ones the
        ' exponents below are clamped to.
        SetARPointMinMax()                  '最大・最小値設定
        ' Records the unit the loaded set points are in, so a later unit change converts from this
        ' unit.
        mintSelectedIndex = Me.cboUnit.SelectedIndex
        ' ｵｰﾄﾃﾞｶﾞｽ 種類
        Select Case gaudtSetting(mintNo).bytDegas
            Case 0
                Me.cboDegas.SelectedIndex = 0
            Case 1
                Me.cboDegas.SelectedIndex = 1
            Case Else
                Me.cboDegas.SelectedIndex = 0
        End Select

        'タフモード温度
        Select Case gaudtSetting(mintNo).shtToughModeTemp
            Case 0
                Me.cboToughModeTemp.SelectedIndex = 0
            Case 300
                Me.cboToughModeTemp.SelectedIndex = 1
            Case 500
                Me.cboToughModeTemp.SelectedIndex = 2
            Case 700
                Me.cboToughModeTemp.SelectedIndex = 3
            Case 900
                Me.cboToughModeTemp.SelectedIndex = 4
            Case Else
                ' Temperatures other than 0, 300, 500, 700 and 900 show index 2, the entry used
                ' for 500.
                Me.cboToughModeTemp.SelectedIndex = 2
        End Select

        ' SP1 リリースポイント
        strTmp2 = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        ' Format gives scientific text with two decimals, e.g. 0.0015 becomes 1.50E-03. Splitting
        ' on E yields the mantissa text 1.50 and the exponent text -03.
        strTmp = Split(strTmp2, "E")
        ' These are the defaults used if the text doesn't split into exactly two parts: mantissa 1
        ' and the lowest exponent allowed for the current unit.
        Me.nudSP1RM.Value = 1   'ダミー
        Me.nudSP1RE.Value = Me.nudSP1RE.Minimum

        ' Each part is clamped to its box's range, with VB converting the text for the comparison.
        ' For example, with unit index 0 an exponent of -09 is below the minimum -7, so the box
        ' shows -7 and the value changes.
        If UBound(strTmp) = 1 Then              '配列サイズをチェック
            If strTmp(0) > Me.nudSP1RM.Maximum Or strTmp(0) < Me.nudSP1RM.Minimum Then
                If strTmp(0) > Me.nudSP1RM.Maximum Then
                    Me.nudSP1RM.Value = Me.nudSP1RM.Maximum
                Else
                    Me.nudSP1RM.Value = Me.nudSP1RM.Minimum
                End If
            Else
                Me.nudSP1RM.Value = strTmp(0)
            End If

            If strTmp(1) > Me.nudSP1RE.Maximum Or strTmp(1) < Me.nudSP1RE.Minimum Then
                If strTmp(1) > Me.nudSP1RE.Maximum Then
                    Me.nudSP1RE.Value = Me.nudSP1RE.Maximum
                Else
                    Me.nudSP1RE.Value = Me.nudSP1RE.Minimum
                End If
            Else
                Me.nudSP1RE.Value = strTmp(1)
            End If
        End If

        ' SP1 アタックポイント
        strTmp2 = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        ' Same split, default and clamp steps as for the SP1 release point; the SP2 points below
        ' follow them too.
        strTmp = Split(strTmp2, "E")
        Me.nudSP1AM.Value = 1   'ダミー
        Me.nudSP1AE.Value = Me.nudSP1AE.Minimum

        If UBound(strTmp) = 1 Then              '配列サイズをチェック
            If strTmp(0) > Me.nudSP1AM.Maximum Or strTmp(0) < Me.nudSP1AM.Minimum Then
                If strTmp(0) > Me.nudSP1AM.Maximum Then
                    Me.nudSP1AM.Value = Me.nudSP1AM.Maximum
                Else
                    Me.nudSP1AM.Value = Me.nudSP1AM.Minimum
                End If
            Else
                Me.nudSP1AM.Value = strTmp(0)
            End If

            If strTmp(1) > Me.nudSP1AE.Maximum Or strTmp(1) < Me.nudSP1AE.Minimum Then
                If strTmp(1) > Me.nudSP1AE.Maximum Then
                    Me.nudSP1AE.Value = Me.nudSP1AE.Maximum
                Else
                    Me.nudSP1AE.Value = Me.nudSP1AE.Minimum
                End If
            Else
                Me.nudSP1AE.Value = strTmp(1)
            End If
        End If

        ' SP2 リリースポイント
        strTmp2 = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        strTmp = Split(strTmp2, "E")
        Me.nudSP2RM.Value = 1   'ダミー
        Me.nudSP2RE.Value = Me.nudSP2RE.Minimum

        If UBound(strTmp) = 1 Then              '配列サイズをチェック
            If strTmp(0) > Me.nudSP2RM.Maximum Or strTmp(0) < Me.nudSP2RM.Minimum Then
                If strTmp(0) > Me.nudSP2RM.Maximum Then
                    Me.nudSP2RM.Value = Me.nudSP2RM.Maximum
                Else
                    Me.nudSP2RM.Value = Me.nudSP2RM.Minimum
                End If
            Else
                Me.nudSP2RM.Value = strTmp(0)
            End If

            If strTmp(1) > Me.nudSP2RE.Maximum Or strTmp(1) < Me.nudSP2RE.Minimum Then
                If strTmp(1) > Me.nudSP2RE.Maximum Then
                    Me.nudSP2RE.Value = Me.nudSP2RE.Maximum
                Else
                    Me.nudSP2RE.Value = Me.nudSP2RE.Minimum
                End If
            Else
                Me.nudSP2RE.Value = strTmp(1)
            End If
        End If

        ' SP2 アタックポイント
        strTmp2 = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        strTmp = Split(strTmp2, "E")
        Me.nudSP2AM.Value = 1   'ダミー
        Me.nudSP2AE.Value = Me.nudSP2AE.Minimum

        If UBound(strTmp) = 1 Then              '配列サイズをチェック
            If strTmp(0) > Me.nudSP2AM.Maximum Or strTmp(0) < Me.nudSP2AM.Minimum Then
                If strTmp(0) > Me.nudSP2AM.Maximum Then
                    Me.nudSP2AM.Value = Me.nudSP2AM.Maximum
                Else
                    Me.nudSP2AM.Value = Me.nudSP2AM.Minimum
                End If
            Else
                Me.nudSP2AM.Value = strTmp(0)
            End If

            If strTmp(1) > Me.nudSP2AE.Maximum Or strTmp(1) < Me.nudSP2AE.Minimum Then
                If strTmp(1) > Me.nudSP2AE.Maximum Then
                    Me.nudSP2AE.Value = Me.nudSP2AE.Maximum
                Else
                    Me.nudSP2AE.Value = Me.nudSP2AE.Minimum
                End If
            Else
                Me.nudSP2AE.Value = strTmp(1)
            End If
        End If

        ' SP1R
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = CStr(Me.nudSP1RM.Value) & "E" & CStr(Me.nudSP1RE.Value)
        ' SP1A
        gaudtSetting(mintNo).dbloldSP1AtackPoint = CStr(Me.nudSP1AM.Value) & "E" & CStr(Me.nudSP1AE.Value)
        ' SP2R
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = CStr(Me.nudSP2RM.Value) & "E" & CStr(Me.nudSP2RE.Value)
        ' SP2A
        gaudtSetting(mintNo).dbloldSP2AtackPoint = CStr(Me.nudSP2AM.Value) & "E" & CStr(Me.nudSP2AE.Value)

        ' GAS
        Select Case gaudtSetting(mintNo).bytGas
            ' Codes 0 to 3 map directly to the combo index. Anything else selects index 3, which
            ' also enables the ion and pirani boxes through cboGAS_SelectedIndexChanged.
            Case 0, 1, 2, 3
                Me.cboGAS.SelectedIndex = gaudtSetting(mintNo).bytGas
            Case Else
                Me.cboGAS.SelectedIndex = 3
        End Select

        ' ion
        If CDec(gaudtSetting(mintNo).dblIon) >= Me.nudIon.Minimum And CDec(gaudtSetting(mintNo).dblIon) <= Me.nudIon.Maximum Then
            ' The stored value is used only when it lies inside the box's range, compared as
            ' Decimal; otherwise the box shows 0.01. The pirani factor below follows the same
            ' rule.
            Me.nudIon.Value = gaudtSetting(mintNo).dblIon
        Else
            Me.nudIon.Value = 0.01
        End If

        ' pirani
        If CDec(gaudtSetting(mintNo).dblPirani) >= Me.nudPirani.Minimum And CDec(gaudtSetting(mintNo).dblPirani) <= Me.nudPirani.Maximum Then
            Me.nudPirani.Value = gaudtSetting(mintNo).dblPirani
        Else
            Me.nudPirani.Value = 0.01
        End If

        ' 名称
        Me.txtName.Text = gaudtSetting(mintNo).strName

        'エミッション
        Select Case gaudtSetting(mintNo).shtEmission
            Case 0          'OFF
                Me.cboEmission.SelectedIndex = 0
            Case 1          'ON
                Me.cboEmission.SelectedIndex = 1
            Case Else
                Me.cboEmission.SelectedIndex = 0
        End Select

        'アナログ出力モード
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 0          '仮数
                Me.cboAnalog.SelectedIndex = 0
            Case 1          '指数
                Me.cboAnalog.SelectedIndex = 1
            Case 2          '対数
                Me.cboAnalog.SelectedIndex = 2
            ' Code 3 is shown as index 2, so saving without a change stores it as 2.
            Case 3          '旧対数
                Me.cboAnalog.SelectedIndex = 2
            Case Else
                Me.cboAnalog.SelectedIndex = 2
        End Select

        'センサー種類
        Select Case gaudtSetting(mintNo).bytSensor
            Case 0
                Me.cboSensor.SelectedIndex = 0
            Case 1
                Me.cboSensor.SelectedIndex = 1
            Case Else
                Me.cboSensor.SelectedIndex = 0
        End Select

        '測定開始・停止制御
        Select Case gaudtSetting(mintNo).bytMeasureControl
            Case 0      'ノーマル
                Me.cboMeasureControl.SelectedIndex = 0
            Case 1      '電気信号
                Me.cboMeasureControl.SelectedIndex = 1
            Case Else
                Me.cboMeasureControl.SelectedIndex = 0
        End Select

        '平均化個数
        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            ' Codes 0 to 4 map to the same index. Index 4 enables the user count box through
            ' cboAverageNumber_SelectedIndexChanged.
            Case 0, 1, 2, 3, 4
                Me.cboAverageNumber.SelectedIndex = gaudtSetting(mintNo).bytAverageNumberIndex
            Case Else
                Me.cboAverageNumber.SelectedIndex = 0
        End Select

        'ユーザ
        If gaudtSetting(mintNo).shtAverageNumberUser >= 1 And gaudtSetting(mintNo).shtAverageNumberUser <= 200 Then
            ' A user count outside 1 to 200 is replaced by 50.
            Me.nudAverageNumber.Value = gaudtSetting(mintNo).shtAverageNumberUser
        Else
            Me.nudAverageNumber.Value = 50
        End If

        'baudlate
        Select Case gaudtSetting(mintNo).intBaudRate
            ' Rates other than 38400, 19200 and 9600 show index 0. SaveSetting parses the selected
            ' item's text rather than mapping the index back to a rate.
            Case 38400
                Me.cboBps.SelectedIndex = 0
            Case 19200
                Me.cboBps.SelectedIndex = 1
            Case 9600
                Me.cboBps.SelectedIndex = 2
            Case Else
                Me.cboBps.SelectedIndex = 0
        End Select

        'USER SENSITIVITY
        tbUserSensitivity.Value = gaudtSetting(mintNo).dblUserSensitivity * 100
        ' The trackbar holds hundredths, e.g. a sensitivity of 1.25 is position 125, and the label
        ' shows 1.25 again.
        Me.lblUserSensitivityValue.Text = Format(tbUserSensitivity.Value / 100, "0.00")

        '出荷時SENSITIVITY
        Me.lblFactrySensitivityValue.Text = Format(gaudtSetting(mintNo).dblFactrySensitivity, "0.00")
    End Sub

    ''' <summary>
    ''' Sets the limits of all six exponent boxes from the selected unit: index 0 allows -7 to 4,
    ''' indices 1 and 2 allow -9 to 2, and no selection leaves the limits unchanged. Changing
    ''' NumericUpDown limits pulls the current value into the new range, which is why the unit
    ''' change handler reads the values first.
    ''' </summary>
    Private Sub SetARPointMinMax()
        Dim intNowSelectNo As Integer

        intNowSelectNo = Me.cboUnit.SelectedIndex
        Select Case intNowSelectNo
            Case 0
                Me.nudSP1AE.Maximum = 4
                Me.nudSP1AE.Minimum = -7
                Me.nudSP1RE.Maximum = 4
                Me.nudSP1RE.Minimum = -7
                Me.nudSP2AE.Maximum = 4
                Me.nudSP2AE.Minimum = -7
                Me.nudSP2RE.Maximum = 4
                Me.nudSP2RE.Minimum = -7
                Me.nudSP3AE.Maximum = 4
                Me.nudSP3AE.Minimum = -7
                Me.nudSP3RE.Maximum = 4
                Me.nudSP3RE.Minimum = -7
            Case 1
                Me.nudSP1AE.Maximum = 2
                Me.nudSP1AE.Minimum = -9
                Me.nudSP1RE.Maximum = 2
                Me.nudSP1RE.Minimum = -9
                Me.nudSP2AE.Maximum = 2
                Me.nudSP2AE.Minimum = -9
                Me.nudSP2RE.Maximum = 2
                Me.nudSP2RE.Minimum = -9
                Me.nudSP3AE.Maximum = 2
                Me.nudSP3AE.Minimum = -9
                Me.nudSP3RE.Maximum = 2
                Me.nudSP3RE.Minimum = -9
            Case 2
                Me.nudSP1AE.Maximum = 2
                Me.nudSP1AE.Minimum = -9
                Me.nudSP1RE.Maximum = 2
                Me.nudSP1RE.Minimum = -9
                Me.nudSP2AE.Maximum = 2
                Me.nudSP2AE.Minimum = -9
                Me.nudSP2RE.Maximum = 2
                Me.nudSP2RE.Minimum = -9
                Me.nudSP3AE.Maximum = 2
                Me.nudSP3AE.Minimum = -9
                Me.nudSP3RE.Maximum = 2
                Me.nudSP3RE.Minimum = -9
        End Select
    End Sub

    '*************************************************
    '    機能:  設定保存 
    '*************************************************
    Public Sub SaveSetting()

        '圧力単位
        gaudtSetting(mintNo).bytUnit = Me.cboUnit.SelectedIndex

        'タフモード温度
        If Not IsNumeric(Me.cboToughModeTemp.Text) Then
            ' The temperature is read from the shown text, not the index, so an item whose text
            ' isn't a number is stored as 0.
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            gaudtSetting(mintNo).shtToughModeTemp = CShort(Me.cboToughModeTemp.Text)
        End If

        'オートデガス種類
        gaudtSetting(mintNo).bytDegas = Me.cboDegas.SelectedIndex

        ' SP1R
        gaudtSetting(mintNo).dblSP1ReleasePoint = CStr(Me.nudSP1RM.Value) & "E" & CStr(Me.nudSP1RE.Value)
        ' SP1A
        gaudtSetting(mintNo).dblSP1AtackPoint = CStr(Me.nudSP1AM.Value) & "E" & CStr(Me.nudSP1AE.Value)
        ' SP2R
        gaudtSetting(mintNo).dblSP2ReleasePoint = CStr(Me.nudSP2RM.Value) & "E" & CStr(Me.nudSP2RE.Value)
        ' SP2A
        gaudtSetting(mintNo).dblSP2AtackPoint = CStr(Me.nudSP2AM.Value) & "E" & CStr(Me.nudSP2AE.Value)

        ' GAS
        gaudtSetting(mintNo).bytGas = Me.cboGAS.SelectedIndex
        ' ion
        gaudtSetting(mintNo).dblIon = Me.nudIon.Value
        ' pirani
        gaudtSetting(mintNo).dblPirani = Me.nudPirani.Value

        ' 名称
        gaudtSetting(mintNo).strName = Me.txtName.Text

        'エミッション
        gaudtSetting(mintNo).shtEmission = Me.cboEmission.SelectedIndex

        'アナログ出力モード
        Select Case Me.cboAnalog.SelectedIndex
            Case 0          '仮数
                gaudtSetting(mintNo).bytAnalog = 0
            Case 1          '指数
                gaudtSetting(mintNo).bytAnalog = 1
            Case 2          '対数
                gaudtSetting(mintNo).bytAnalog = 2
            ' Any index outside 0 to 2, such as no selection, stores code 2.
            Case Else
                gaudtSetting(mintNo).bytAnalog = 2
        End Select

        'センサー種類
        gaudtSetting(mintNo).bytSensor = Me.cboSensor.SelectedIndex

        '測定開始・停止制御
        gaudtSetting(mintNo).bytMeasureControl = Me.cboMeasureControl.SelectedIndex

        '平均化個数
        gaudtSetting(mintNo).bytAverageNumberIndex = Me.cboAverageNumber.SelectedIndex

        'ユーザ
        gaudtSetting(mintNo).shtAverageNumberUser = Me.nudAverageNumber.Value

        'baudlate
        gaudtSetting(mintNo).intBaudRate = CInt(Me.cboBps.Text)

        'USER SENSITIVITY
        gaudtSetting(mintNo).dblUserSensitivity = tbUserSensitivity.Value / 100

    End Sub

    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Writes the controls back into gaudtSetting before closing with OK, so the caller can check
    ''' DialogResult to know whether the entry was saved.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        SaveSetting()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without SaveSetting. The entry keeps its earlier values, apart from the dbloold
    ''' fields already written by LoadSetting and by unit changes.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Order matters here. The set points are read before SetARPointMinMax because the new limits
    ''' would clamp them; for example, an exponent of -9 under unit 1 would become -7 under unit 0
    ''' before it could be converted.
    ''' </summary>
    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged

        ' Three rows for SP1 to SP3; column 0 holds the attack point and column 1 the release
        ' point.
        Dim aadblARPoints(2, 1) As Double

        If mintSelectedIndex <> Me.cboUnit.SelectedIndex Then
            SaveARPoints(aadblARPoints)     'ARポイントを保存
            SetARPointMinMax()              '最大・最小値設定
            ConvertARPoints(aadblARPoints, mintSelectedIndex, Me.cboUnit.SelectedIndex)      'ARポイントを変換
            LoadARPoints(aadblARPoints)     'ARポイントを表示
            mintSelectedIndex = Me.cboUnit.SelectedIndex
        End If

    End Sub

    ''' <summary>
    ''' Stores the result of SaveARPoint for each mantissa and exponent box pair, in the row and
    ''' column layout the caller's array uses.
    ''' </summary>
    Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)

        aadblARPoints(0, 0) = SaveARPoint(Me.nudSP1AM, Me.nudSP1AE)
        aadblARPoints(0, 1) = SaveARPoint(Me.nudSP1RM, Me.nudSP1RE)
        aadblARPoints(1, 0) = SaveARPoint(Me.nudSP2AM, Me.nudSP2AE)
        aadblARPoints(1, 1) = SaveARPoint(Me.nudSP2RM, Me.nudSP2RE)
        aadblARPoints(2, 0) = SaveARPoint(Me.nudSP3AM, Me.nudSP3AE)
        aadblARPoints(2, 1) = SaveARPoint(Me.nudSP3RM, Me.nudSP3RE)

    End Sub

    ''' <summary>
    ''' The array is passed ByVal, but arrays are reference types, so the converted elements reach
    ''' the caller and then LoadARPoints. The unit pair is packed into one Integer, old unit in the
    ''' upper 16 bits and new unit in the lower, e.g. old 1 and new 0 give &amp;H10000, old 2 and
    ''' new 1 give &amp;H20001. The dbloold fields in gaudtSetting go through the same conversion so
    ''' they stay in the displayed unit.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)

        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 0) = ConvertARPoint(aadblARPoints(2, 0), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 1) = ConvertARPoint(aadblARPoints(2, 1), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)

        gaudtSetting(mintNo).dbloldSP1ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1ReleasePoint, (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP1AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1AtackPoint, (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2ReleasePoint, (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2AtackPoint, (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)

    End Sub

    ''' <summary>
    ''' Passes each converted value to LoadARPoint with its mantissa and exponent boxes, in the same
    ''' row and column order SaveARPoints used.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)

        LoadARPoint(Me.nudSP1AM, Me.nudSP1AE, aadblARPoints(0, 0))
        LoadARPoint(Me.nudSP1RM, Me.nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(Me.nudSP2AM, Me.nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(Me.nudSP2RM, Me.nudSP2RE, aadblARPoints(1, 1))
        LoadARPoint(Me.nudSP3AM, Me.nudSP3AE, aadblARPoints(2, 0))
        LoadARPoint(Me.nudSP3RM, Me.nudSP3RE, aadblARPoints(2, 1))

    End Sub

    ''' <summary>
    ''' The ion and pirani factors are editable only for gas index 3, but SaveSetting stores them
    ''' for any gas.
    ''' </summary>
    Private Sub cboGAS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGAS.SelectedIndexChanged

        If Me.cboGAS.SelectedIndex = 3 Then
            Me.nudIon.Enabled = True
            Me.nudPirani.Enabled = True
        Else
            Me.nudIon.Enabled = False
            Me.nudPirani.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The user count box is editable only for index 4, but SaveSetting stores its value whatever
    ''' the index.
    ''' </summary>
    Private Sub cboAverageNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAverageNumber.SelectedIndexChanged

        If Me.cboAverageNumber.SelectedIndex = 4 Then
            Me.nudAverageNumber.Enabled = True
        Else
            Me.nudAverageNumber.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Keeps the label in step with the trackbar by showing the position divided by 100.
    ''' </summary>
    Private Sub tbUserSensitivity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbUserSensitivity.ValueChanged
        Me.lblUserSensitivityValue.Text = Format(tbUserSensitivity.Value / 100, "0.00")
    End Sub
End Class
