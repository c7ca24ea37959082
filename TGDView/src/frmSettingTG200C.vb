''' <summary>
''' Shows and edits the settings of one gauge, held in the shared array gaudtSetting at index
''' mintNo. LoadSetting must run first: it sets mintNo and copies each stored value into a control,
''' mapping codes to list indexes and falling back to a default when a value is out of range. The
''' set and release points are each split into a mantissa box and an exponent box. Changing the
''' pressure unit converts those points through SaveARPoints, ConvertARPoints and LoadARPoints. OK
''' writes the controls back through SaveSetting, and Cancel only closes the form.
''' </summary>
Public Class frmSettingTG200C
    ''' <summary>
    ''' Zero-based index into gaudtSetting, set by LoadSetting; every later read and write uses this
    ''' entry.
    ''' </summary>
    Private mintNo As Integer                   ' 機器No

    ''' <summary>
    ''' Unit index the set point boxes are currently expressed in; the unit change handler converts
    ''' from this value to the new one, then updates it.
    ''' </summary>
    Private mintSelectedIndex As Integer        ' 選択しているインデックス

    Public Sub LoadSetting(ByVal intNo As Integer)
        Dim strNudValue As String
        Dim aryNudValue() As String

        ' Must be stored before anything else, because SetARPointMinMax, the change handlers and
        ' SaveSetting all index gaudtSetting through mintNo.
        mintNo = intNo

        'フォーム名にNo記入
        Me.Text = "ToughGauge 200C Setting" & " No." & mintNo + 1
        ' The title shows a one-based number, so mintNo 0 is shown as "No.1".
        Me.lblTitle.Text = CStr(mintNo + 1)

        'ガスエミッッションのON/OFF状態によってセンサー選択を可能化/不可化
        If gaudtSetting(mintNo).blnIsEmission = False Then
            ' The sensor can only be chosen while emission is off.
            Me.cboSensor.Enabled = True
        Else
            Me.cboSensor.Enabled = False
        End If

        '圧力単位
        Select Case gaudtSetting(mintNo).bytUnit
            Case 0
                Me.cboUnit.SelectedIndex = 0
            Case 1
                Me.cboUnit.SelectedIndex = 1
            Case 2
                Me.cboUnit.SelectedIndex = 2
            Case Else
                ' Any stored unit code other than 0 to 2 is shown as unit index 0.
                Me.cboUnit.SelectedIndex = 0
        End Select

        ' Exponent limits depend on the unit, so they are set here, before the exponents below are
        ' loaded and clamped against them.
        Call SetARPointMinMax()

        ' Records the loaded unit as the starting point for later conversions in
        ' cboUnit_SelectedIndexChanged.
        mintSelectedIndex = Me.cboUnit.SelectedIndex

        'デガス種類
        Select Case gaudtSetting(mintNo).bytDegas
            Case 0
                Me.cboDegas.SelectedIndex = 0
            Case 1
                Me.cboDegas.SelectedIndex = 1
            Case Else
                Me.cboDegas.SelectedIndex = 0
        End Select

        'タフモード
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
                ' Tough mode is stored as a temperature, not an index: 0, 300, 500, 700 and 900
                ' map to indexes 0 to 4, and any other value selects index 2, which is 500.
                Me.cboToughModeTemp.SelectedIndex = 2
        End Select

        'SP1リリースポイント
        strNudValue = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        aryNudValue = Split(strNudValue, "E")
        ' Defaults of mantissa 1 and the lowest exponent stay in place if the text does not split
        ' into exactly two parts.
        Me.nudSP1RM.Value = 1
        Me.nudSP1RE.Value = Me.nudSP1RE.Minimum
        If UBound(aryNudValue) = 1 Then
            ' A mantissa outside the box's range is clamped to the nearest limit instead of being
            ' assigned, since the box would reject it.
            If CDec(aryNudValue(0)) > Me.nudSP1RM.Maximum Or CDec(aryNudValue(0)) < Me.nudSP1RM.Minimum Then
                If CDec(aryNudValue(0)) > Me.nudSP1RM.Maximum Then
                    Me.nudSP1RM.Value = Me.nudSP1RM.Maximum
                Else
                    Me.nudSP1RM.Value = Me.nudSP1RM.Minimum
                End If
            Else
                Me.nudSP1RM.Value = CDec(aryNudValue(0))
            End If
            ' The exponent is clamped the same way against the unit-dependent limits set by
            ' SetARPointMinMax.
            If CDec(aryNudValue(1)) > Me.nudSP1RE.Maximum Or CDec(aryNudValue(1)) < Me.nudSP1RE.Minimum Then
                If CDec(aryNudValue(1)) > Me.nudSP1RE.Maximum Then
                    Me.nudSP1RE.Value = Me.nudSP1RE.Maximum
                Else
                    Me.nudSP1RE.Value = Me.nudSP1RE.Minimum
                End If
            Else
                Me.nudSP1RE.Value = CDec(aryNudValue(1))
            End If
        End If

        'SP1アタックポイント
        strNudValue = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        aryNudValue = Split(strNudValue, "E")
        Me.nudSP1AM.Value = 1
        Me.nudSP1AE.Value = Me.nudSP1AE.Minimum
        If UBound(aryNudValue) = 1 Then
            If CDec(aryNudValue(0)) > Me.nudSP1AM.Maximum Or CDec(aryNudValue(0)) < Me.nudSP1AM.Minimum Then
                If CDec(aryNudValue(0)) > Me.nudSP1AM.Maximum Then
                    Me.nudSP1AM.Value = Me.nudSP1AM.Maximum
                Else
                    Me.nudSP1AM.Value = Me.nudSP1AM.Minimum
                End If
            Else
                Me.nudSP1AM.Value = CDec(aryNudValue(0))
            End If
            If CDec(aryNudValue(1)) > Me.nudSP1AE.Maximum Or CDec(aryNudValue(1)) < Me.nudSP1AE.Minimum Then
                If CDec(aryNudValue(1)) > Me.nudSP1AE.Maximum Then
                    Me.nudSP1AE.Value = Me.nudSP1AE.Maximum
                Else
                    Me.nudSP1AE.Value = Me.nudSP1AE.Minimum
                End If
            Else
                Me.nudSP1AE.Value = CDec(aryNudValue(1))
            End If
        End If


        'SP2リリースポイント
        strNudValue = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        aryNudValue = Split(strNudValue, "E")
        Me.nudSP2RM.Value = 1
        Me.nudSP2RE.Value = Me.nudSP2RE.Minimum
        If UBound(aryNudValue) = 1 Then
            If CDec(aryNudValue(0)) > Me.nudSP2RM.Maximum Or CDec(aryNudValue(0)) < Me.nudSP2RM.Minimum Then
                If CDec(aryNudValue(0)) > Me.nudSP2RM.Maximum Then
                    Me.nudSP2RM.Value = Me.nudSP2RM.Maximum
                Else
                    Me.nudSP2RM.Value = Me.nudSP2RM.Minimum
                End If
            Else
                Me.nudSP2RM.Value = CDec(aryNudValue(0))
            End If
            If CDec(aryNudValue(1)) > Me.nudSP2RE.Maximum Or CDec(aryNudValue(1)) < Me.nudSP2RE.Minimum Then
                If CDec(aryNudValue(1)) > Me.nudSP2RE.Maximum Then
                    Me.nudSP2RE.Value = Me.nudSP2RE.Maximum
                Else
                    Me.nudSP2RE.Value = Me.nudSP2RE.Minimum
                End If
            Else
                Me.nudSP2RE.Value = CDec(aryNudValue(1))
            End If
        End If

        'SP2アタックポイント
        strNudValue = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        aryNudValue = Split(strNudValue, "E")
        Me.nudSP2AM.Value = 1
        Me.nudSP2AE.Value = Me.nudSP2AE.Minimum
        If UBound(aryNudValue) = 1 Then
            If CDec(aryNudValue(0)) > Me.nudSP2AM.Maximum Or CDec(aryNudValue(0)) < Me.nudSP2AM.Minimum Then
                If CDec(aryNudValue(0)) > Me.nudSP2AM.Maximum Then
                    Me.nudSP2AM.Value = Me.nudSP2AM.Maximum
                Else
                    Me.nudSP2AM.Value = Me.nudSP2AM.Minimum
                End If
            Else
                Me.nudSP2AM.Value = CDec(aryNudValue(0))
            End If
            If CDec(aryNudValue(1)) > Me.nudSP2AE.Maximum Or CDec(aryNudValue(1)) < Me.nudSP2AE.Minimum Then
                If CDec(aryNudValue(1)) > Me.nudSP2AE.Maximum Then
                    Me.nudSP2AE.Value = Me.nudSP2AE.Maximum
                Else
                    Me.nudSP2AE.Value = Me.nudSP2AE.Minimum
                End If
            Else
                Me.nudSP2AE.Value = CDec(aryNudValue(1))
            End If
        End If

        '-----古いオートレンジ動作点仮数/指数保存
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = CStr(Me.nudSP1RM.Value) & "E" & CStr(Me.nudSP1RE.Value)
        gaudtSetting(mintNo).dbloldSP1AtackPoint = CStr(Me.nudSP1AM.Value) & "E" & CStr(Me.nudSP1AE.Value)
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = CStr(Me.nudSP2RM.Value) & "E" & CStr(Me.nudSP2RE.Value)
        gaudtSetting(mintNo).dbloldSP2AtackPoint = CStr(Me.nudSP2AM.Value) & "E" & CStr(Me.nudSP2AE.Value)

        'ガス種
        Select Case gaudtSetting(mintNo).bytGas
            ' Gas codes 0 to 3 map directly to indexes; anything else selects 3, the only index
            ' that enables the ion and Pirani boxes.
            Case 0, 1, 2, 3
                Me.cboGAS.SelectedIndex = CInt(gaudtSetting(mintNo).bytGas)
            Case Else
                Me.cboGAS.SelectedIndex = 3
        End Select

        'イオンゲージ感度
        If CDec(gaudtSetting(mintNo).dblIon) >= Me.nudIon.Minimum And CDec(gaudtSetting(mintNo).dblIon) <= Me.nudIon.Maximum Then
            Me.nudIon.Value = CDec(gaudtSetting(mintNo).dblIon)
        Else
            Me.nudIon.Value = 0.01D
        End If

        'ピラニ係数
        If CDec(gaudtSetting(mintNo).dblPirani) >= Me.nudPirani.Minimum And CDec(gaudtSetting(mintNo).dblPirani) <= Me.nudPirani.Maximum Then
            Me.nudPirani.Value = CDec(gaudtSetting(mintNo).dblPirani)
        Else
            Me.nudPirani.Value = 0.01D
        End If

        '設定名
        Me.txtName.Text = gaudtSetting(mintNo).strName

        'オートエミッション
        Select Case gaudtSetting(mintNo).shtEmission
            Case 0
                Me.cboEmission.SelectedIndex = 0
            Case 1
                Me.cboEmission.SelectedIndex = 1
            Case Else
                Me.cboEmission.SelectedIndex = 0
        End Select

        'アナログ出力モード
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 0
                Me.cboAnalog.SelectedIndex = 0
            Case 1
                Me.cboAnalog.SelectedIndex = 1
            Case 2
                Me.cboAnalog.SelectedIndex = 2
            ' Codes 2 and 3 both select index 2, and SaveSetting writes index 2 back as 2, so a
            ' stored 3 becomes 2 once the dialog is saved with OK.
            Case 3
                Me.cboAnalog.SelectedIndex = 2
            Case Else
                Me.cboAnalog.SelectedIndex = 2
        End Select

        'センサー
        Select Case gaudtSetting(mintNo).bytSensor
            Case 0
                Me.cboSensor.SelectedIndex = 0
            Case 1
                Me.cboSensor.SelectedIndex = 1
            Case Else
                Me.cboSensor.SelectedIndex = 0
        End Select

        '測定開始/停止制御
        Select Case gaudtSetting(mintNo).bytMeasureControl
            Case 0
                Me.cboMeasureControl.SelectedIndex = 0
            Case 1
                Me.cboMeasureControl.SelectedIndex = 1
            Case Else
                Me.cboMeasureControl.SelectedIndex = 0
        End Select

        '平均化個数
        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            ' Codes 0 to 4 are used as the index directly; index 4 enables the user count box.
            Case 0, 1, 2, 3, 4
                Me.cboAverageNumber.SelectedIndex = gaudtSetting(mintNo).bytAverageNumberIndex
            Case Else
                Me.cboAverageNumber.SelectedIndex = 0
        End Select

        '平均化個数USER
        Select Case gaudtSetting(mintNo).shtAverageNumberUser
            ' A user count outside 1 to 500 is replaced by 50.
            Case 1 To 500
                Me.nudAverageNumber.Value = gaudtSetting(mintNo).shtAverageNumberUser
            Case Else
                Me.nudAverageNumber.Value = 50
        End Select

    End Sub

    ''' <summary>
    ''' Sets the exponent limits for all three set point pairs from the selected unit: -7 to 4 for
    ''' index 0, and -9 to 2 for indexes 1 and 2. Any other index leaves the limits unchanged.
    ''' Narrowing the limits makes each box clamp its current value.
    ''' </summary>
    Private Sub SetARPointMinMax()
        Select Case Me.cboUnit.SelectedIndex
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

    ''' <summary>
    ''' Writes every control back into gaudtSetting(mintNo). Most lists are stored as their selected
    ''' index; tough mode is stored from its text.
    ''' </summary>
    Public Sub SaveSetting()

        '圧力単位
        gaudtSetting(mintNo).bytUnit = CByte(Me.cboUnit.SelectedIndex)

        'タフモード
        If Not IsNumeric(Me.cboToughModeTemp.Text) Then
            ' Non-numeric text in the tough mode list is saved as 0; otherwise the displayed
            ' temperature itself is stored.
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            gaudtSetting(mintNo).shtToughModeTemp = CShort(Me.cboToughModeTemp.Text)
        End If

        'デガス種類
        gaudtSetting(mintNo).bytDegas = CByte(Me.cboDegas.SelectedIndex)

        'SP1リリースポイント
        gaudtSetting(mintNo).dblSP1ReleasePoint = CStr(Me.nudSP1RM.Value) & "E" & CStr(Me.nudSP1RE.Value)

        'SP1アタックポイント
        gaudtSetting(mintNo).dblSP1AtackPoint = CStr(Me.nudSP1AM.Value) & "E" & CStr(Me.nudSP1AE.Value)

        'SP2リリースポイント
        gaudtSetting(mintNo).dblSP2ReleasePoint = CStr(Me.nudSP2RM.Value) & "E" & CStr(Me.nudSP2RE.Value)

        'SP2アタックポイント
        gaudtSetting(mintNo).dblSP2AtackPoint = CStr(Me.nudSP2AM.Value) & "E" & CStr(Me.nudSP2AE.Value)

        'ガス種
        gaudtSetting(mintNo).bytGas = CByte(Me.cboGAS.SelectedIndex)

        'イオンゲージ感度
        gaudtSetting(mintNo).dblIon = CDbl(Me.nudIon.Value)

        'ピラニ係数
        gaudtSetting(mintNo).dblPirani = CDbl(Me.nudPirani.Value)

        '設定名
        gaudtSetting(mintNo).strName = Me.txtName.Text

        'オートエミッション
        gaudtSetting(mintNo).shtEmission = CShort(Me.cboEmission.SelectedIndex)

        'アナログ出力モード
        Select Case Me.cboAnalog.SelectedIndex
            Case 0
                gaudtSetting(mintNo).bytAnalog = CByte(0)
            Case 1
                gaudtSetting(mintNo).bytAnalog = CByte(1)
            Case 2
                gaudtSetting(mintNo).bytAnalog = CByte(2)
            ' Any index other than 0 to 2 is saved as 2.
            Case Else
                gaudtSetting(mintNo).bytAnalog = CByte(2)
        End Select

        'センサー
        gaudtSetting(mintNo).bytSensor = CByte(Me.cboSensor.SelectedIndex)

        '測定開始/停止制御
        gaudtSetting(mintNo).bytMeasureControl = CByte(Me.cboMeasureControl.SelectedIndex)

        '平均化個数
        gaudtSetting(mintNo).bytAverageNumberIndex = CByte(Me.cboAverageNumber.SelectedIndex)
        gaudtSetting(mintNo).shtAverageNumberUser = CInt(Me.nudAverageNumber.Value)

    End Sub

    ' フォームロード
    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Settings are written back only on OK.
        Call SaveSetting()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Cancel does not call SaveSetting, so no control values are written. The dbloldSP fields,
        ' however, keep any unit conversion already made by ConvertARPoints.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        ' Rows 0 to 2 are SP1 to SP3; column 0 holds the attack point and column 1 the release
        ' point.
        Dim aadblARPoints(2, 1) As Double       'ARポイント配列

        '前回選択中の値から変わっていたら変換
        If mintSelectedIndex <> Me.cboUnit.SelectedIndex Then
            ' Current values are read before SetARPointMinMax changes the limits, because the new
            ' limits could clamp the boxes and lose the original values. The boxes are then
            ' reloaded from the converted values.
            Call SaveARPoints(aadblARPoints)
            Call SetARPointMinMax()
            Call ConvertARPoints(aadblARPoints, mintSelectedIndex, Me.cboUnit.SelectedIndex)
            Call LoadARPoints(aadblARPoints)
            mintSelectedIndex = Me.cboUnit.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Gathers each mantissa and exponent pair into the array through SaveARPoint, using the row
    ''' and column layout shown above.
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
    ''' The array is passed ByVal, but arrays are references, so the converted elements are still
    ''' seen by LoadARPoints in the caller.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)
        ' The old and new unit indexes are packed into one code, old in the upper 16 bits and new
        ' in the lower 16: old 1 and new 0 give &H10000, and old 2 and new 1 give &H20001.
        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 0) = ConvertARPoint(aadblARPoints(2, 0), (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 1) = ConvertARPoint(aadblARPoints(2, 1), (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
        ' The old-value fields in gaudtSetting are converted too, so they stay in the same unit as
        ' the boxes.
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1ReleasePoint, (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP1AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1AtackPoint, (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2ReleasePoint, (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2AtackPoint, (intOldUnit And &HFFFF) * 65536 And &HFFFF0000 Or intNewUnit And &HFFFF)
    End Sub

    ''' <summary>
    ''' Writes each converted value back into its mantissa and exponent boxes through LoadARPoint,
    ''' using the same layout as SaveARPoints.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
        LoadARPoint(Me.nudSP1AM, Me.nudSP1AE, aadblARPoints(0, 0))
        LoadARPoint(Me.nudSP1RM, Me.nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(Me.nudSP2AM, Me.nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(Me.nudSP2RM, Me.nudSP2RE, aadblARPoints(1, 1))
        LoadARPoint(Me.nudSP3AM, Me.nudSP3AE, aadblARPoints(2, 0))
        LoadARPoint(Me.nudSP3RM, Me.nudSP3RE, aadblARPoints(2, 1))
    End Sub

    Private Sub cboGAS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGAS.SelectedIndexChanged
        ' Ion sensitivity and Pirani factor can only be edited for gas index 3.
        If Me.cboGAS.SelectedIndex = 3 Then
            Me.nudIon.Enabled = True
            Me.nudPirani.Enabled = True
        Else
            Me.nudIon.Enabled = False
            Me.nudPirani.Enabled = False
        End If
    End Sub

    Private Sub cboAverageNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAverageNumber.SelectedIndexChanged
        ' The user count box is enabled only when index 4 is selected.
        If Me.cboAverageNumber.SelectedIndex = 4 Then
            Me.nudAverageNumber.Enabled = True
        Else
            Me.nudAverageNumber.Enabled = False
        End If
    End Sub

End Class
