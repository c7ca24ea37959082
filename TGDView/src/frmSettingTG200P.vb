' Shows one entry of the shared gaudtSetting array in the form's controls, lets the user edit it,
' and writes it back. LoadSetting must be called first with the entry index, which it keeps in
' mintNo for SaveSetting and the unit-change path. Each set point is a mantissa/exponent pair of
' numeric controls: LoadSetting splits the stored double through "0.00E+00" formatting and clamps
' each part, and SaveSetting rebuilds the double by joining the parts with "E". A unit change
' re-bounds the exponent controls and converts the shown points, and the saved "old" points, from
' the previous unit to the new one. OK saves and closes with DialogResult.OK, and Cancel closes
' without calling SaveSetting.
Option Strict On
Option Explicit On

''' <summary>
''' ToughGauge200P設定画面
''' </summary>
''' <remarks></remarks>
Partial Public Class frmSettingTG200P
    ''' <summary>測定機器番号</summary>
    Private mintNo As Integer
    ''' <summary>前回のコンボボックスインデックス番号</summary>
    Private mintSelectedIndex As Integer

    ''' <summary>
    ''' Fills every control from gaudtSetting(intNo). Setting SelectedIndex raises the
    ''' SelectedIndexChanged handlers, so cboUnit can run the conversion path if its index differs
    ''' from mintSelectedIndex, and cboGAS and cboAverageNumber set which inputs are enabled.
    ''' </summary>
    Public Sub LoadSetting(ByVal intNo As Integer)

        'タイトル
        mintNo = intNo
        ' The index is zero-based but shown one-based, because + binds tighter than &: index 0
        ' gives "ToughGauge 200P Setting No.1".
        Me.Text = "ToughGauge 200P Setting No." & mintNo + 1
        lblTitle.Text = CStr(mintNo + 1)

        'オートエミッション
        If gaudtSetting(mintNo).blnIsEmission = False Then
            ' The sensor choice can be edited only while blnIsEmission is False.
            cboSensor.Enabled = True

        Else
            cboSensor.Enabled = False
        End If

        '単位
        Select Case gaudtSetting(mintNo).bytUnit
            Case 0
                ' Stored units 0 to 2 map directly to list positions, and any other value falls
                ' back to index 0.
                cboUnit.SelectedIndex = 0

            Case 1
                cboUnit.SelectedIndex = 1

            Case 2
                cboUnit.SelectedIndex = 2

            Case Else
                cboUnit.SelectedIndex = 0
        End Select

        '単位に伴う上限下限設定
        SetARPointMinMax()
        ' The unit index is recorded after the bounds are set, so cboUnit_SelectedIndexChanged
        ' treats this unit as the baseline and does no conversion until the user picks a different
        ' unit.
        mintSelectedIndex = cboUnit.SelectedIndex

        'デガス
        Select Case gaudtSetting(mintNo).bytDegas
            Case 0
                cboDegas.SelectedIndex = 0

            Case 1
                cboDegas.SelectedIndex = 1

            Case Else
                cboDegas.SelectedIndex = 0
        End Select

        'タフモード温度
        Select Case gaudtSetting(mintNo).shtToughModeTemp
            ' Only the temperatures 0, 300, 500, 700 and 900 have list positions, and any other
            ' stored value shows index 2. SaveSetting reads the combo's text rather than its
            ' index.
            Case 0
                cboToughModeTemp.SelectedIndex = 0

            Case 300
                cboToughModeTemp.SelectedIndex = 1

            Case 500
                cboToughModeTemp.SelectedIndex = 2

            Case 700
                cboToughModeTemp.SelectedIndex = 3

            Case 900
                cboToughModeTemp.SelectedIndex = 4

            Case Else
                cboToughModeTemp.SelectedIndex = 2
        End Select

        Dim strDoubleCheck As String
        Dim strTemporary() As String

        'SP1リリース
        strDoubleCheck = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        ' Splits the formatted value into mantissa and exponent. For example, 0.0015 formats as
        ' "1.50E-03", which gives "1.50" and "-03", and CDec turns these into 1.50 and -3.
        strTemporary = Split(strDoubleCheck, "E")

        ' These defaults remain if the split does not produce exactly two parts.
        nudSP1RM.Value = 1  '避難
        nudSP1RE.Value = nudSP1RE.Minimum

        'SP1リリース
        If UBound(strTemporary) = 1 Then
            '入力可能数値ならばコンボへ代入
            '仮数部
            If CDec(strTemporary(0)) > nudSP1RM.Maximum Or CDec(strTemporary(0)) < nudSP1RM.Minimum Then
                ' An out-of-range mantissa is clamped to the nearer bound of the control instead
                ' of being rejected.
                If CDec(strTemporary(0)) > nudSP1RM.Maximum Then nudSP1RM.Value = nudSP1RM.Maximum Else nudSP1RM.Value = nudSP1RM.Minimum
            Else
                nudSP1RM.Value = CDec(strTemporary(0))
            End If

            '指数部
            If CDec(strTemporary(1)) > nudSP1RE.Maximum Or CDec(strTemporary(1)) < nudSP1RE.Minimum Then
                ' The exponent bounds depend on the unit that SetARPointMinMax has already
                ' applied. For example, in Pa (-1 to 4) a stored 1.00E-05 has exponent -5, which
                ' becomes -1.
                If CDec(strTemporary(1)) > nudSP1RE.Maximum Then nudSP1RE.Value = nudSP1RE.Maximum Else nudSP1RE.Value = nudSP1RE.Minimum
            Else
                nudSP1RE.Value = CDec(strTemporary(1))
            End If

        End If

        'SP1アタック
        strDoubleCheck = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        ' Uses the same split, default and clamp steps as the SP1 release point, here for the SP1
        ' attack pair.
        strTemporary = Split(strDoubleCheck, "E")

        nudSP1AM.Value = 1  '避難
        nudSP1AE.Value = nudSP1AE.Minimum

        'SP1アタック
        If UBound(strTemporary) = 1 Then
            '入力可能数値ならばコンボへ代入
            '仮数部
            If CDec(strTemporary(0)) > nudSP1AM.Maximum Or CDec(strTemporary(0)) < nudSP1AM.Minimum Then
                If CDec(strTemporary(0)) > nudSP1AM.Maximum Then nudSP1AM.Value = nudSP1AM.Maximum Else nudSP1AM.Value = nudSP1AM.Minimum
            Else
                nudSP1AM.Value = CDec(strTemporary(0))
            End If

            '指数部
            If CDec(strTemporary(1)) > nudSP1AE.Maximum Or CDec(strTemporary(1)) < nudSP1AE.Minimum Then
                If CDec(strTemporary(1)) > nudSP1AE.Maximum Then nudSP1AE.Value = nudSP1AE.Maximum Else nudSP1AE.Value = nudSP1AE.Minimum
            Else
                nudSP1AE.Value = CDec(strTemporary(1))
            End If
        End If

        'SP2リリース
        strDoubleCheck = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        ' Uses the same split, default and clamp steps for the SP2 release pair.
        strTemporary = Split(strDoubleCheck, "E")

        nudSP2RM.Value = 1  '避難
        nudSP2RE.Value = nudSP2RE.Minimum

        'SP2リリース
        If UBound(strTemporary) = 1 Then
            '入力可能数値ならばコンボへ代入
            '仮数部
            If CDec(strTemporary(0)) > nudSP2RM.Maximum Or CDec(strTemporary(0)) < nudSP2RM.Minimum Then
                If CDec(strTemporary(0)) > nudSP2RM.Maximum Then nudSP2RM.Value = nudSP2RM.Maximum Else nudSP2RM.Value = nudSP2RM.Minimum
            Else
                nudSP2RM.Value = CDec(strTemporary(0))
            End If

            '指数部
            If CDec(strTemporary(1)) > nudSP2RE.Maximum Or CDec(strTemporary(1)) < nudSP2RE.Minimum Then
                If CDec(strTemporary(1)) > nudSP2RE.Maximum Then nudSP2RE.Value = nudSP2RE.Maximum Else nudSP2RE.Value = nudSP2RE.Minimum
            Else
                nudSP2RE.Value = CDec(strTemporary(1))
            End If
        End If

        'SP2アタック
        strDoubleCheck = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        ' Uses the same split, default and clamp steps for the SP2 attack pair.
        strTemporary = Split(strDoubleCheck, "E")

        nudSP2AM.Value = 1  '避難
        nudSP2AE.Value = nudSP2AE.Minimum

        'SP2アタック
        If UBound(strTemporary) = 1 Then
            '入力可能数値ならばコンボへ代入
            '仮数部
            If CDec(strTemporary(0)) > nudSP2AM.Maximum Or CDec(strTemporary(0)) < nudSP2AM.Minimum Then
                If CDec(strTemporary(0)) > nudSP2AM.Maximum Then nudSP2AM.Value = nudSP2AM.Maximum Else nudSP2AM.Value = nudSP2AM.Minimum
            Else
                nudSP2AM.Value = CDec(strTemporary(0))
            End If

            '指数部
            If CDec(strTemporary(1)) > nudSP2AE.Maximum Or CDec(strTemporary(1)) < nudSP2AE.Minimum Then
                If CDec(strTemporary(1)) > nudSP2AE.Maximum Then nudSP2AE.Value = nudSP2AE.Maximum Else nudSP2AE.Value = nudSP2AE.Minimum
            Else
                nudSP2AE.Value = CDec(strTemporary(1))
            End If
        End If


        '変更前の値を保存
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = CDbl(CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value))
        ' The old values are rebuilt from the clamped controls, not copied from the stored
        ' doubles, so they match exactly what SaveSetting would write if nothing were edited. For
        ' example, mantissa 1.5 and exponent -3 give "1.5E-3", which is 0.0015.
        gaudtSetting(mintNo).dbloldSP1AtackPoint = CDbl(CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value))
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = CDbl(CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value))
        gaudtSetting(mintNo).dbloldSP2AtackPoint = CDbl(CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value))

        'ガス
        Select Case gaudtSetting(mintNo).bytGas
            Case 0, 1, 2, 3
                ' Gas values 0 to 3 are used as the index directly, and others select 3. That
                ' index then decides through cboGAS_SelectedIndexChanged whether Ion and Pirani
                ' are editable.
                cboGAS.SelectedIndex = gaudtSetting(mintNo).bytGas
            Case Else
                cboGAS.SelectedIndex = 3
        End Select

        'イオン
        If CDec(gaudtSetting(mintNo).dblIon) >= nudIon.Minimum And CDec(gaudtSetting(mintNo).dblIon) <= nudIon.Maximum Then
            ' A stored value outside the control's range is replaced by 0.01. Because assigning a
            ' NumericUpDown value outside Minimum and Maximum throws, 0.01 must lie within both
            ' controls' ranges.
            nudIon.Value = CDec(gaudtSetting(mintNo).dblIon)
        Else
            nudIon.Value = 0.01D
        End If

        'ピラニ
        If CDec(gaudtSetting(mintNo).dblPirani) >= nudPirani.Minimum And CDec(gaudtSetting(mintNo).dblPirani) <= nudPirani.Maximum Then
            nudPirani.Value = CDec(gaudtSetting(mintNo).dblPirani)
        Else
            nudPirani.Value = 0.01D
        End If

        '名前
        txtName.Text = gaudtSetting(mintNo).strName

        'オートエミッション
        Select Case gaudtSetting(mintNo).shtEmission
            Case 0
                ' Emission values 0 and 1 map directly, and anything else shows index 0.
                cboEmission.SelectedIndex = 0

            Case 1
                cboEmission.SelectedIndex = 1

            Case Else
                cboEmission.SelectedIndex = 0
        End Select

        'アナログ出力
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 0
                cboAnalog.SelectedIndex = 0

            Case 1
                cboAnalog.SelectedIndex = 1

            Case 2
                cboAnalog.SelectedIndex = 2

            Case 3
                ' A stored 3 and any unknown value both show index 2. SaveSetting then writes 2
                ' back, so a stored 3 becomes 2 after OK.
                cboAnalog.SelectedIndex = 2
            Case Else
                cboAnalog.SelectedIndex = 2
        End Select

        'センサー種類
        Select Case gaudtSetting(mintNo).bytSensor
            Case 0
                ' Sensor values 0 and 1 map directly, and anything else shows index 0.
                cboSensor.SelectedIndex = 0

            Case 1
                cboSensor.SelectedIndex = 1

            Case Else
                cboSensor.SelectedIndex = 0
        End Select

        'MeasureControl
        Select Case gaudtSetting(mintNo).bytMeasureControl
            Case 0
                ' Measure-control values 0 and 1 map directly, and anything else shows index 0.
                cboMeasureControl.SelectedIndex = 0

            Case 1
                cboMeasureControl.SelectedIndex = 1

            Case Else
                cboMeasureControl.SelectedIndex = 0
        End Select

        'AverageNumber
        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            Case 0, 1, 2, 3, 4
                ' Indexes 0 to 4 are used directly. Index 4 enables the user-count control through
                ' cboAverageNumber_SelectedIndexChanged.
                cboAverageNumber.SelectedIndex = gaudtSetting(mintNo).bytAverageNumberIndex

            Case Else
                cboAverageNumber.SelectedIndex = 0
        End Select

        '平均化個数UserSelect値が１～500の範囲になければ補正
        Select Case gaudtSetting(mintNo).shtAverageNumberUser
            Case 1 To 500
                ' A user count outside 1 to 500 is shown as 50.
                nudAverageNumber.Value = CDec(gaudtSetting(mintNo).shtAverageNumberUser)

            Case Else
                nudAverageNumber.Value = CDec(50)

        End Select

    End Sub

    ''' <summary>
    ''' 上限下限設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetARPointMinMax()
        ' Sets the exponent range of all six exponent controls from the unit index: Pa gives -1 to
        ' 4, Torr gives -4 to 2, and mbar gives -3 to 2. With no selection (-1) the bounds are
        ' left unchanged. A NumericUpDown moves its Value inside new bounds, so callers must read
        ' the current points before calling this.
        Select Case cboUnit.SelectedIndex

            Case 0  'UNIT_Pa
                nudSP1AE.Maximum = CDec(4)
                nudSP1AE.Minimum = CDec(-1)

                nudSP1RE.Maximum = CDec(4)
                nudSP1RE.Minimum = CDec(-1)

                nudSP2AE.Maximum = CDec(4)
                nudSP2AE.Minimum = CDec(-1)

                nudSP2RE.Maximum = CDec(4)
                nudSP2RE.Minimum = CDec(-1)

                nudSP3AE.Maximum = CDec(4)
                nudSP3AE.Minimum = CDec(-1)

                nudSP3RE.Maximum = CDec(4)
                nudSP3RE.Minimum = CDec(-1)


            Case 1  'UNIT_Torr
                nudSP1AE.Maximum = CDec(2)
                nudSP1AE.Minimum = CDec(-4)

                nudSP1RE.Maximum = CDec(2)
                nudSP1RE.Minimum = CDec(-4)

                nudSP2AE.Maximum = CDec(2)
                nudSP2AE.Minimum = CDec(-4)

                nudSP2RE.Maximum = CDec(2)
                nudSP2RE.Minimum = CDec(-4)

                nudSP3AE.Maximum = CDec(2)
                nudSP3AE.Minimum = CDec(-4)

                nudSP3RE.Maximum = CDec(2)
                nudSP3RE.Minimum = CDec(-4)

            Case 2  'UNIT_mbar
                nudSP1AE.Maximum = CDec(2)
                nudSP1AE.Minimum = CDec(-3)

                nudSP1RE.Maximum = CDec(2)
                nudSP1RE.Minimum = CDec(-3)

                nudSP2AE.Maximum = CDec(2)
                nudSP2AE.Minimum = CDec(-3)

                nudSP2RE.Maximum = CDec(2)
                nudSP2RE.Minimum = CDec(-3)

                nudSP3AE.Maximum = CDec(2)
                nudSP3AE.Minimum = CDec(-3)

                nudSP3RE.Maximum = CDec(2)
                nudSP3RE.Minimum = CDec(-3)
        End Select

    End Sub

    ''' <summary>
    ''' Writes the controls back into gaudtSetting(mintNo), so it relies on LoadSetting having set
    ''' mintNo.
    ''' </summary>
    Public Sub SaveSetting()

        gaudtSetting(mintNo).bytUnit = CByte(cboUnit.SelectedIndex)

        '入力がない場合は0として扱う
        If IsNumeric(cboToughModeTemp.Text) Then
            ' The combo text is parsed, so a typed numeric value is stored as is, while empty or
            ' non-numeric text is stored as 0.
            gaudtSetting(mintNo).shtToughModeTemp = CShort(cboToughModeTemp.Text)
        Else
            gaudtSetting(mintNo).shtToughModeTemp = 0
        End If

        gaudtSetting(mintNo).bytDegas = CByte(cboDegas.SelectedIndex)
        ' Each set point is rebuilt as mantissa & "E" & exponent, the reverse of the split done in
        ' LoadSetting.
        gaudtSetting(mintNo).dblSP1ReleasePoint = CDbl(CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value))
        gaudtSetting(mintNo).dblSP1AtackPoint = CDbl(CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value))
        gaudtSetting(mintNo).dblSP2ReleasePoint = CDbl(CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value))
        gaudtSetting(mintNo).dblSP2AtackPoint = CDbl(CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value))
        gaudtSetting(mintNo).bytGas = CByte(cboGAS.SelectedIndex)
        gaudtSetting(mintNo).dblIon = CDbl(nudIon.Value)
        gaudtSetting(mintNo).dblPirani = CDbl(nudPirani.Value)
        gaudtSetting(mintNo).strName = txtName.Text

        'アナログ出力
        Select Case cboAnalog.SelectedIndex
            ' Indexes 0 to 2 are stored as they are, and no selection (-1) stores 2.
            Case 0
                gaudtSetting(mintNo).bytAnalog = 0

            Case 1
                gaudtSetting(mintNo).bytAnalog = 1

            Case 2
                gaudtSetting(mintNo).bytAnalog = 2

            Case Else
                gaudtSetting(mintNo).bytAnalog = 2
        End Select

        'MeasureControl
        gaudtSetting(mintNo).bytMeasureControl = CByte(cboMeasureControl.SelectedIndex)

        'AverageNumber
        gaudtSetting(mintNo).bytAverageNumberIndex = CByte(cboAverageNumber.SelectedIndex)

        '平均化個数UserSelect値
        gaudtSetting(mintNo).shtAverageNumberUser = CInt(nudAverageNumber.Value)
    End Sub


    ''' <summary>
    ''' The handler is empty, and all filling of the controls happens in LoadSetting.
    ''' </summary>
    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Saving runs before the close, so a caller that sees DialogResult.OK finds the entry
        ' already updated.
        SaveSetting()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' SaveSetting is skipped, but any old-point values converted by unit changes in
        ' ConvertARPoints stay converted in gaudtSetting.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' The steps must run in this order: read the points, widen or narrow the bounds, convert the
    ''' values, then write them back. If the bounds changed first, the clamping would alter the
    ''' values before conversion. The array holds three set points, each with an attack and a
    ''' release value.
    ''' </summary>
    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged

        '単位が変わっていたら
        Dim aadblARPoints(2, 1) As Double
        ' Assignments that leave the index unchanged, such as the one made in LoadSetting, do not
        ' cause a conversion.
        If mintSelectedIndex <> cboUnit.SelectedIndex Then

            '現在表示しているARポイントを一時保存
            SaveARPoints(aadblARPoints)

            '単位に伴う上限下限設定
            SetARPointMinMax()

            '変換
            ConvertARPoints(aadblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)

            'ARポイントを設定
            LoadARPoints(aadblARPoints)

            ' The new unit becomes the baseline for the next change.
            mintSelectedIndex = cboUnit.SelectedIndex
        End If

    End Sub

    ''' <summary>
    ''' ARポイントを保存
    ''' </summary>
    ''' <param name="aadblARPoints">保存先配列</param>
    ''' <remarks></remarks>
    Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)
        'ARポイント
        aadblARPoints(0, 0) = SaveARPoint(nudSP1AM, nudSP1AE)
        ' The row is the set point (1 to 3) and the column is 0 for attack and 1 for release, the
        ' same layout LoadARPoints reads.
        aadblARPoints(0, 1) = SaveARPoint(nudSP1RM, nudSP1RE)
        aadblARPoints(1, 0) = SaveARPoint(nudSP2AM, nudSP2AE)
        aadblARPoints(1, 1) = SaveARPoint(nudSP2RM, nudSP2RE)
        aadblARPoints(2, 0) = SaveARPoint(nudSP3AM, nudSP3AE)
        aadblARPoints(2, 1) = SaveARPoint(nudSP3RM, nudSP3RE)
    End Sub

    ''' <summary>
    ''' ARポイントを変換
    ''' </summary>
    ''' <param name="aadblARPoints">変換するARポイント行列</param>
    ''' <param name="intOldUnit">変換元単位</param>
    ''' <param name="intNewUnit">変換先単位</param>
    ''' <remarks></remarks>
    Private Sub ConvertARPoints(ByVal aadblARPoints As Double(,), ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)

        'ARポイント
        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
        ' The second argument packs the old unit into the high 16 bits and the new unit into the
        ' low 16 bits. For example, old 1 (Torr) and new 2 (mbar) give &H10002. The array is
        ' passed ByVal, but it is a reference type, so these writes reach the caller's array.
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
        aadblARPoints(2, 0) = ConvertARPoint(aadblARPoints(2, 0), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
        aadblARPoints(2, 1) = ConvertARPoint(aadblARPoints(2, 1), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))

        '変更前の値
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1ReleasePoint, ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
        ' The stored pre-edit values are converted as well, so they stay in the same unit as the
        ' displayed points.
        gaudtSetting(mintNo).dbloldSP1AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1AtackPoint, ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2ReleasePoint, ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
        gaudtSetting(mintNo).dbloldSP2AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2AtackPoint, ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))

    End Sub

    ''' <summary>
    ''' ARポイントを設定
    ''' </summary>
    ''' <param name="aadblARPoints">設定元配列</param>
    ''' <remarks></remarks>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
        'ARポイント
        LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        ' Each converted value is handed to its own mantissa and exponent controls, using the same
        ' row and column layout as SaveARPoints.
        LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))
        LoadARPoint(nudSP3AM, nudSP3AE, aadblARPoints(2, 0))
        LoadARPoint(nudSP3RM, nudSP3RE, aadblARPoints(2, 1))
    End Sub

    ''' <summary>GAS変更イベント</summary>
    ''' <remarks></remarks>
    Private Sub cboGAS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGAS.SelectedIndexChanged
        ' Ion and Pirani values can be edited only when gas index 3 is selected.
        If cboGAS.SelectedIndex = 3 Then
            nudIon.Enabled = True
            nudPirani.Enabled = True
        Else
            nudIon.Enabled = False
            nudPirani.Enabled = False
        End If

    End Sub

    Private Sub cboAverageNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAverageNumber.SelectedIndexChanged
        ' The user-entered average count can be edited only when index 4 is selected.
        If cboAverageNumber.SelectedIndex = 4 Then
            nudAverageNumber.Enabled = True
        Else
            nudAverageNumber.Enabled = False
        End If

    End Sub


End Class
