''' <summary>
''' Edits one entry of the global gaudtSetting array through a dialog. LoadSetting must be called
''' first: it stores the entry index in mintNo and copies each stored value into the controls, using
''' a default or clamping when a value has no matching item or lies outside a control's range.
''' SaveSetting runs only from the OK button and writes the controls back into the same entry. Each
''' set point is edited as a mantissa/exponent pair of NumericUpDown controls. When the unit
''' changes, the pairs are read into a buffer, given new exponent ranges, converted and written
''' back, while mintSelectedIndex tracks the unit the controls currently express.
''' </summary>
Public Class frmSettingTG201C

    '設定値変数
    Private mintNo As Integer
    ''' <summary>
    ''' Unit index (0 Pa, 1 Torr, 2 mbar) that the set-point controls currently express.
    ''' cboUnit_SelectedIndexChanged uses it as the source unit for conversion, so it must be
    ''' updated whenever the controls are re-expressed in another unit.
    ''' </summary>
    Private mintSelectedIndex As Integer

    ''' <summary>
    ''' Every later read and write of gaudtSetting in this form, including SaveSetting and
    ''' ConvertARPoints, uses the index stored here. So this must run before the dialog is shown.
    ''' </summary>
    Public Sub LoadSetting(ByVal intNo As Integer)
        '設定値を読み込む

        '機器No保存
        mintNo = intNo

        'タイトル設定
        Me.Text = "ToughGauge 201C Setting No." & mintNo + 1
        ' The stored index is zero-based, but the title shows it one-based, so entry 0 appears as
        ' No.1.
        lblTitle.Text = mintNo + 1

        ' The sensor type can be changed only when blnIsEmission is False.
        If gaudtSetting(mintNo).blnIsEmission = False Then
            cboSensor.Enabled = True
        Else
            cboSensor.Enabled = False
        End If

        '単位
        Select Case gaudtSetting(mintNo).bytUnit
            ' Setting SelectedIndex to a different index raises cboUnit_SelectedIndexChanged. That
            ' converts whatever the set-point controls hold at that moment and also converts the
            ' stored pre-change values. Both are overwritten further down, so the order of this
            ' method matters.
            Case 0
                cboUnit.SelectedIndex = 0
            Case 1
                cboUnit.SelectedIndex = 1
            Case 2
                cboUnit.SelectedIndex = 2
            Case Else
                cboUnit.SelectedIndex = 0
        End Select

        ' The exponent ranges must match the unit before the exponents below are clamped against
        ' Minimum and Maximum.
        SetARPointMinMax()
        ' Records the unit the controls now express, so the next unit change converts from the
        ' right unit.
        mintSelectedIndex = cboUnit.SelectedIndex

        'デガス種類
        Select Case gaudtSetting(mintNo).bytDegas
            Case 0:     cboDegas.SelectedIndex = 0
            Case 1:     cboDegas.SelectedIndex = 1
            Case Else:  cboDegas.SelectedIndex = 0
        End Select

        'タフモード温度
        Select Case gaudtSetting(mintNo).shtToughModeTemp
            Case 0:     cboToughModeTemp.SelectedIndex = 0
            Case 300:   cboToughModeTemp.SelectedIndex = 1
            Case 500:   cboToughModeTemp.SelectedIndex = 2
            Case 700:   cboToughModeTemp.SelectedIndex = 3
            Case 900:   cboToughModeTemp.SelectedIndex = 4
            ' Stored temperatures 0, 300, 500, 700 and 900 map to items 0 to 4. Any other value
            ' shows item 2. SaveSetting reads the item text back as a number, so the item texts
            ' must be these numbers for the round trip to hold.
            Case Else:  cboToughModeTemp.SelectedIndex = 2
        End Select

        'SP1リリースポイント
        Dim pstrTemp As String
        Dim paudtTemp() As String
        ' The scientific format splits a value into mantissa and exponent text. For example,
        ' 0.0015 becomes "1.50E-03", which Split turns into "1.50" and "-03".
        pstrTemp = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        paudtTemp = Split(pstrTemp, "E")
        ' These defaults (mantissa 1, lowest exponent) remain if the text does not split into
        ' exactly two parts.
        nudSP1RM.Value = 1
        nudSP1RE.Value = nudSP1RE.Minimum
        If UBound(paudtTemp) = 1 Then
            ' The strings are compared numerically with the Decimal limits through implicit
            ' conversion. A mantissa outside the control's range is pinned to the nearer limit.
            If paudtTemp(0) > nudSP1RM.Maximum Or paudtTemp(0) < nudSP1RM.Minimum Then
                If paudtTemp(0) > nudSP1RM.Maximum Then
                    nudSP1RM.Value = nudSP1RM.Maximum
                Else
                    nudSP1RM.Value = nudSP1RM.Minimum
                End If
            Else
                nudSP1RM.Value = paudtTemp(0)
            End If
            ' The exponent is clamped the same way, which can change the value. With Pa (range -7
            ' to 4), 2.00E+05 loads as mantissa 2 and exponent 4.
            If paudtTemp(1) > nudSP1RE.Maximum Or paudtTemp(1) < nudSP1RE.Minimum Then
                If paudtTemp(1) > nudSP1RE.Maximum Then
                    nudSP1RE.Value = nudSP1RE.Maximum
                Else
                    nudSP1RE.Value = nudSP1RE.Minimum
                End If
            Else
                nudSP1RE.Value = paudtTemp(1)
            End If
        End If

        'SP1アタックポイント
        pstrTemp = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        paudtTemp = Split(pstrTemp, "E")
        nudSP1AM.Value = 1
        nudSP1AE.Value = nudSP1AE.Minimum
        If UBound(paudtTemp) = 1 Then
            If paudtTemp(0) > nudSP1AM.Maximum Or paudtTemp(0) < nudSP1AM.Minimum Then
                If paudtTemp(0) > nudSP1AM.Maximum Then
                    nudSP1AM.Value = nudSP1AM.Maximum
                Else
                    nudSP1AM.Value = nudSP1AM.Minimum
                End If
            Else
                nudSP1AM.Value = paudtTemp(0)
            End If
            If paudtTemp(1) > nudSP1AE.Maximum Or paudtTemp(1) < nudSP1AE.Minimum Then
                If paudtTemp(1) > nudSP1AE.Maximum Then
                    nudSP1AE.Value = nudSP1AE.Maximum
                Else
                    nudSP1AE.Value = nudSP1AE.Minimum
                End If
            Else
                nudSP1AE.Value = paudtTemp(1)
            End If
        End If

        'SP2リリースポイント
        pstrTemp = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        paudtTemp = Split(pstrTemp, "E")
        nudSP2RM.Value = 1
        nudSP2RE.Value = nudSP2RE.Minimum
        If UBound(paudtTemp) = 1 Then
            If paudtTemp(0) > nudSP2RM.Maximum Or paudtTemp(0) < nudSP2RM.Minimum Then
                If paudtTemp(0) > nudSP2RM.Maximum Then
                    nudSP2RM.Value = nudSP2RM.Maximum
                Else
                    nudSP2RM.Value = nudSP2RM.Minimum
                End If
            Else
                nudSP2RM.Value = paudtTemp(0)
            End If
            If paudtTemp(1) > nudSP2RE.Maximum Or paudtTemp(1) < nudSP2RE.Minimum Then
                If paudtTemp(1) > nudSP2RE.Maximum Then
                    nudSP2RE.Value = nudSP2RE.Maximum
                Else
                    nudSP2RE.Value = nudSP2RE.Minimum
                End If
            Else
                nudSP2RE.Value = paudtTemp(1)
            End If
        End If

        'SP2アタックポイント
        pstrTemp = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        paudtTemp = Split(pstrTemp, "E")
        nudSP2AM.Value = 1
        nudSP2AE.Value = nudSP2AE.Minimum
        If UBound(paudtTemp) = 1 Then
            If paudtTemp(0) > nudSP2AM.Maximum Or paudtTemp(0) < nudSP2AM.Minimum Then
                If paudtTemp(0) > nudSP2AM.Maximum Then
                    nudSP2AM.Value = nudSP2AM.Maximum
                Else
                    nudSP2AM.Value = nudSP2AM.Minimum
                End If
            Else
                nudSP2AM.Value = paudtTemp(0)
            End If
            If paudtTemp(1) > nudSP2AE.Maximum Or paudtTemp(1) < nudSP2AE.Minimum Then
                If paudtTemp(1) > nudSP2AE.Maximum Then
                    nudSP2AE.Value = nudSP2AE.Maximum
                Else
                    nudSP2AE.Value = nudSP2AE.Minimum
                End If
            Else
                nudSP2AE.Value = paudtTemp(1)
            End If
        End If

        'ARポイント変更前値
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = nudSP1RM.Value & "E" & nudSP1RE.Value
        gaudtSetting(mintNo).dbloldSP1AtackPoint = nudSP1AM.Value & "E" & nudSP1AE.Value
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = nudSP2RM.Value & "E" & nudSP2RE.Value
        gaudtSetting(mintNo).dbloldSP2AtackPoint = nudSP2AM.Value & "E" & nudSP2AE.Value

        'ガス種
        Select Case gaudtSetting(mintNo).bytGas
            ' Gas codes 0 to 3 map directly to items, and any other code selects item 3. Selecting
            ' an item raises cboGAS_SelectedIndexChanged, which enables or disables the
            ' coefficient inputs.
            Case 0, 1, 2, 3
                cboGAS.SelectedIndex = gaudtSetting(mintNo).bytGas
            Case Else
                cboGAS.SelectedIndex = 3
        End Select

        'Ion係数
        If CDec(gaudtSetting(mintNo).dblIon) >= nudIon.Minimum And _
            CDec(gaudtSetting(mintNo).dblIon) <= nudIon.Maximum Then
            ' A coefficient outside the control's range falls back to 1.00 rather than being
            ' clamped.
            nudIon.Value = gaudtSetting(mintNo).dblIon
        Else
            nudIon.Value = 1.00D
        End If

        'Pirani係数
        If CDec(gaudtSetting(mintNo).dblPirani) >= nudPirani.Minimum And _
            CDec(gaudtSetting(mintNo).dblPirani) <= nudPirani.Maximum Then
            nudPirani.Value = gaudtSetting(mintNo).dblPirani
        Else
            nudPirani.Value = 1.00D
        End If

        '名前
        txtName.Text = gaudtSetting(mintNo).strName

        'オートエミッション
        Select Case gaudtSetting(mintNo).shtEmission
            Case 0:     cboEmission.SelectedIndex = 0
            Case 1:     cboEmission.SelectedIndex = 1
            Case Else:  cboEmission.SelectedIndex = 0
        End Select

        '出力モード
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 0:     cboAnalog.SelectedIndex = 0
            Case 1:     cboAnalog.SelectedIndex = 1
            Case 2:     cboAnalog.SelectedIndex = 2
            ' Code 3 is shown as item 2. SaveSetting never writes 3, so saving converts such an
            ' entry to 2.
            Case 3:     cboAnalog.SelectedIndex = 2 '旧設定値
            Case Else:  cboAnalog.SelectedIndex = 2
        End Select

        'センサー種類
        Select Case gaudtSetting(mintNo).bytSensor
            Case 0:     cboSensor.SelectedIndex = 0
            Case 1:     cboSensor.SelectedIndex = 1
            Case Else:  cboSensor.SelectedIndex = 0
        End Select

        '測定開始/停止制御
        Select Case gaudtSetting(mintNo).bytMeasureControl
            Case 0:     cboMeasureControl.SelectedIndex = 0
            Case 1:     cboMeasureControl.SelectedIndex = 1
            Case Else:  cboMeasureControl.SelectedIndex = 0
        End Select

        '平均化個数
        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            ' Indices 0 to 4 are used as they are, and anything else selects 0. Item 4 enables the
            ' user count through cboAverageNumber_SelectedIndexChanged.
            Case 0, 1, 2, 3, 4
                cboAverageNumber.SelectedIndex = gaudtSetting(mintNo).bytAverageNumberIndex
            Case Else
                cboAverageNumber.SelectedIndex = 0
        End Select

        '平均化個数USER設定値
        If gaudtSetting(mintNo).shtAverageNumberUser >= 1 And _
            gaudtSetting(mintNo).shtAverageNumberUser <= 500 Then
            ' The accepted range 1 to 500 is fixed here, not taken from the control. Outside it
            ' the count becomes 50.
            nudAverageNumber.Value = gaudtSetting(mintNo).shtAverageNumberUser
        Else
            nudAverageNumber.Value = 50
        End If

        'Baudレート
        Select Case gaudtSetting(mintNo).intBaudRate
            ' Only 38400, 19200 and 9600 have items. Any other rate shows item 0. SaveSetting
            ' parses the item text, so each item text must be its rate.
            Case 38400 : cboBps.SelectedIndex = 0
            Case 19200 : cboBps.SelectedIndex = 1
            Case 9600 : cboBps.SelectedIndex = 2
            Case Else : cboBps.SelectedIndex = 0
        End Select

        'ユーザー感度
        Me.tbUserSensitivity.Value = CInt(gaudtSetting(mintNo).dblUserSensitivity * 100)
        Me.lblUserSensitivityValue.Text = Format(Me.tbUserSensitivity.Value / 100, "0.00")
        '出荷時設定
        Me.lblFactrySensitivityValue.Text = Format(gaudtSetting(mintNo).dblFactrySensitivity, "0.00")
    End Sub

    ''' <summary>
    ''' Sets exponent limits for all three set-point pairs from the selected unit: Pa allows -7 to
    ''' 4, while Torr and mbar allow -9 to 2. Any other index leaves the limits unchanged. The SP3
    ''' pair gets limits and takes part in unit conversion, but LoadSetting and SaveSetting neither
    ''' read nor write it.
    ''' </summary>
    Private Sub SetARPointMinMax()
        '単位によってARポイントの最大値・最小値を設定

        Select Case cboUnit.SelectedIndex
            Case 0
                nudSP1AE.Maximum = 4
                nudSP1AE.Minimum = -7
                nudSP1RE.Maximum = 4
                nudSP1RE.Minimum = -7
                nudSP2AE.Maximum = 4
                nudSP2AE.Minimum = -7
                nudSP2RE.Maximum = 4
                nudSP2RE.Minimum = -7
                nudSP3AE.Maximum = 4
                nudSP3AE.Minimum = -7
                nudSP3RE.Maximum = 4
                nudSP3RE.Minimum = -7
            Case 1
                nudSP1AE.Maximum = 2
                nudSP1AE.Minimum = -9
                nudSP1RE.Maximum = 2
                nudSP1RE.Minimum = -9
                nudSP2AE.Maximum = 2
                nudSP2AE.Minimum = -9
                nudSP2RE.Maximum = 2
                nudSP2RE.Minimum = -9
                nudSP3AE.Maximum = 2
                nudSP3AE.Minimum = -9
                nudSP3RE.Maximum = 2
                nudSP3RE.Minimum = -9
            Case 2
                nudSP1AE.Maximum = 2
                nudSP1AE.Minimum = -9
                nudSP1RE.Maximum = 2
                nudSP1RE.Minimum = -9
                nudSP2AE.Maximum = 2
                nudSP2AE.Minimum = -9
                nudSP2RE.Maximum = 2
                nudSP2RE.Minimum = -9
                nudSP3AE.Maximum = 2
                nudSP3AE.Minimum = -9
                nudSP3RE.Maximum = 2
                nudSP3RE.Minimum = -9
        End Select
    End Sub

    ''' <summary>
    ''' Writes the controls back into the entry selected by LoadSetting. Most combos are stored as
    ''' their SelectedIndex, so item order must match the stored codes.
    ''' </summary>
    Public Sub SaveSetting()
        '設定値を保存

        '単位
        gaudtSetting(mintNo).bytUnit = cboUnit.SelectedIndex

        'タフモード温度
        If IsNumeric(cboToughModeTemp.Text) = False Then
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            ' Stores the item text parsed as a number, and stores 0 when the text is not numeric.
            gaudtSetting(mintNo).shtToughModeTemp = CShort(cboToughModeTemp.Text)
        End If

        'デガス種類
        gaudtSetting(mintNo).bytDegas = cboDegas.SelectedIndex

        'SP1リリースポイント
        gaudtSetting(mintNo).dblSP1ReleasePoint = _
            nudSP1RM.Value & "E" & nudSP1RE.Value
        'SP1アタックポイント
        gaudtSetting(mintNo).dblSP1AtackPoint = _
            nudSP1AM.Value & "E" & nudSP1AE.Value
        'SP2リリースポイント
        gaudtSetting(mintNo).dblSP2ReleasePoint = _
            nudSP2RM.Value & "E" & nudSP2RE.Value
        'SP2アタックポイント
        gaudtSetting(mintNo).dblSP2AtackPoint = _
            nudSP2AM.Value & "E" & nudSP2AE.Value

        'ガス種
        gaudtSetting(mintNo).bytGas = cboGAS.SelectedIndex

        'Ion係数
        gaudtSetting(mintNo).dblIon = nudIon.Value

        'Pirani係数
        gaudtSetting(mintNo).dblPirani = nudPirani.Value

        '名前
        gaudtSetting(mintNo).strName = txtName.Text

        'オートエミッション
        gaudtSetting(mintNo).shtEmission = cboEmission.SelectedIndex

        '出力モード
        Select Case cboAnalog.SelectedIndex
            ' Indices 0 to 2 are stored as they are. Any other index, including -1 when nothing is
            ' selected, is stored as 2.
            Case 0
                gaudtSetting(mintNo).bytAnalog = 0
            Case 1
                gaudtSetting(mintNo).bytAnalog = 1
            Case 2
                gaudtSetting(mintNo).bytAnalog = 2
            Case Else
                gaudtSetting(mintNo).bytAnalog = 2
        End Select

        'センサー種類
        gaudtSetting(mintNo).bytSensor = cboSensor.SelectedIndex

        '測定開始/停止制御
        gaudtSetting(mintNo).bytMeasureControl = cboMeasureControl.SelectedIndex

        '平均化個数
        gaudtSetting(mintNo).bytAverageNumberIndex = cboAverageNumber.SelectedIndex

        '平均化個数USER設定値
        gaudtSetting(mintNo).shtAverageNumberUser = CInt(nudAverageNumber.Value)

        'Baudレート
        gaudtSetting(mintNo).intBaudRate = CInt(cboBps.Text)

        'ユーザー感度
        gaudtSetting(mintNo).dblUserSensitivity = Me.tbUserSensitivity.Value / 100
    End Sub

    '------------------------------------------------------------------
    '各種コントロールイベント定義

    'フォームロード時処理
    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    '「適用」コマンドボタンクリック時処理
    Private Sub cmdOK_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Saving happens before closing, so the caller sees the updated entry once the dialog
        ' returns OK.
        SaveSetting()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    '「キャンセル」コマンドボタンクリック時処理
    Private Sub cmdCancel_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Nothing is written back here. Pre-change values already converted by a unit change in
        ' ConvertARPoints remain in gaudtSetting.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '単位が変更された場合の処理
    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        ' The buffer has one row per set point (SP1 to SP3) and columns for attack (0) and release
        ' (1).
        Dim adblARPoints(2, 1) As Double

        ' Returns early when the index matches the unit already expressed, which happens when
        ' LoadSetting reselects the current unit.
        If mintSelectedIndex = cboUnit.SelectedIndex Then
            Exit Sub
        End If

        '入力されている値を保存
        SaveARPoints(adblARPoints)

        'MinMaxを設定
        SetARPointMinMax()

        'ARポイント変換
        ConvertARPoints(adblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)

        'ARポイントをコントロールにセット
        LoadARPoints(adblARPoints)

        ' From here on, the controls express the new unit.
        mintSelectedIndex = cboUnit.SelectedIndex
    End Sub

    '入力されている(SetDevice)ARポイントをバッファに保存
    Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)
        ' Each pair is combined by modPublic.SaveARPoint into one value in the unit still
        ' expressed by the controls.
        aadblARPoints(0, 0) = modPublic.SaveARPoint(nudSP1AM, nudSP1AE)
        aadblARPoints(0, 1) = modPublic.SaveARPoint(nudSP1RM, nudSP1RE)
        aadblARPoints(1, 0) = modPublic.SaveARPoint(nudSP2AM, nudSP2AE)
        aadblARPoints(1, 1) = modPublic.SaveARPoint(nudSP2RM, nudSP2RE)
        aadblARPoints(2, 0) = modPublic.SaveARPoint(nudSP3AM, nudSP3AE)
        aadblARPoints(2, 1) = modPublic.SaveARPoint(nudSP3RM, nudSP3RE)
    End Sub
    ''' <summary>
    ''' The array is passed ByVal, but it is a reference type, so converted elements are visible to
    ''' the caller's buffer. The unit code puts the old unit in the upper 16 bits and the new unit
    ''' in the lower 16 bits. For Torr to mbar this gives 1 * &amp;H10000 Or 2, which is
    ''' &amp;H10002.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, _
        ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)
        '単位変換

        '単位コード
        '   上位2バイト：OldUnit
        '   下位2バイト：NewUnit
        '   Unit 0:Pa,1:Torr,2:mbar

        'SP1ARポイント
        aadblARPoints(0, 0) = modPublic.ConvertARPoint(aadblARPoints(0, 0), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        aadblARPoints(0, 1) = modPublic.ConvertARPoint(aadblARPoints(0, 1), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        'SP2ARポイント
        aadblARPoints(1, 0) = modPublic.ConvertARPoint(aadblARPoints(1, 0), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        aadblARPoints(1, 1) = modPublic.ConvertARPoint(aadblARPoints(1, 1), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        'SP3ARポイント
        aadblARPoints(2, 0) = modPublic.ConvertARPoint(aadblARPoints(2, 0), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        aadblARPoints(2, 1) = modPublic.ConvertARPoint(aadblARPoints(2, 1), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))

        'ARポイント変更前値
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = modPublic.ConvertARPoint(gaudtSetting(mintNo).dbloldSP1ReleasePoint, ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        gaudtSetting(mintNo).dbloldSP1AtackPoint = modPublic.ConvertARPoint(gaudtSetting(mintNo).dbloldSP1AtackPoint, ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = modPublic.ConvertARPoint(gaudtSetting(mintNo).dbloldSP2ReleasePoint, ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        gaudtSetting(mintNo).dbloldSP2AtackPoint = modPublic.ConvertARPoint(gaudtSetting(mintNo).dbloldSP2AtackPoint, ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
    End Sub
    ''' <summary>
    ''' Writes each buffer value back into its mantissa/exponent pair, using the same row and column
    ''' layout as SaveARPoints.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
        LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))
        LoadARPoint(nudSP3AM, nudSP3AE, aadblARPoints(2, 0))
        LoadARPoint(nudSP3RM, nudSP3RE, aadblARPoints(2, 1))
    End Sub

    'ガス種類変更時
    Private Sub cboGAS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGAS.SelectedIndexChanged
        ' Only item 3 allows editing the coefficients. For other items they stay disabled, but
        ' SaveSetting still stores their values.
        If cboGAS.SelectedIndex = 3 Then
            nudIon.Enabled = True
            nudPirani.Enabled = True
        Else
            nudIon.Enabled = False
            nudPirani.Enabled = False
        End If
    End Sub

    '平均化個数変更時
    Private Sub cboAverageNumber_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAverageNumber.SelectedIndexChanged
        ' Item 4 is the only one that enables the user-defined count.
        If cboAverageNumber.SelectedIndex = 4 Then
            nudAverageNumber.Enabled = True
        Else
            nudAverageNumber.Enabled = False
        End If
    End Sub

    'ユーザー感度Changeイベント
    Private Sub tbUserSensitivity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbUserSensitivity.ValueChanged
        ' Uses the same hundredths scaling as LoadSetting, so a bar value of 87 shows "0.87".
        Me.lblUserSensitivityValue.Text = Format(Me.tbUserSensitivity.Value / 100, "0.00")
    End Sub
End Class
