''' <summary>
''' Dialog for viewing and editing one device's entry in the shared gaudtSetting array. The caller
''' runs LoadSetting with the zero-based device number before showing the form. LoadSetting stores
''' that number in mintNo, copies each field into the controls with range checks and fallbacks, and
''' hides controls whose stored value is a sentinel. OK runs SaveSetting to write the controls back
''' into the same entry; Cancel writes nothing back. Set and release points are edited as a mantissa
''' plus a power-of-ten exponent whose range depends on the pressure unit, and a unit change
''' converts them using mintSelectedIndex as the previous unit.
''' </summary>
Public Class frmSettingTG200
    '機器No
    Dim mintNo As Integer
    '選択されている圧力単位を記憶する
    Dim mintSelectedIndex As Integer
    ''' <summary>
    ''' 設定値読込
    ''' </summary>
    ''' <param name="intNo">機器No</param>
    ''' <remarks></remarks>
    Public Sub LoadSetting(ByVal intNo As Integer)
        '機器Noをセット
        mintNo = intNo
        ' mintNo is zero-based but the title shows it one-based, because + binds tighter than &,
        ' so device 0 appears as No.1.
        Me.Text = "ToughGauge 200 Setting No." & mintNo + 1
        lblTitle.Text = mintNo + 1

        ' When the emission flag is set, the sensor choice is shown but locked.
        If gaudtSetting(mintNo).blnIsEmission Then
            cboSensor.Enabled = False
        Else
            cboSensor.Enabled = True
        End If

        ' Unknown unit codes fall back to index 0. Assigning SelectedIndex can raise
        ' cboUnit_SelectedIndexChanged when it differs from mintSelectedIndex. Any conversion that
        ' handler makes here is overwritten, because the points and their old copies are loaded
        ' again below.
        Select Case gaudtSetting(mintNo).bytUnit
            Case 0
                cboUnit.SelectedIndex = 0
            Case 1
                cboUnit.SelectedIndex = 1
            Case 2
                cboUnit.SelectedIndex = 2
            Case Else
                cboUnit.SelectedIndex = 0
        End Select
        ' Called unconditionally because the change handler adjusts the exponent limits only when
        ' the index differs from mintSelectedIndex. The limits must be set before the exponents
        ' are clamped below.
        SetARPointMinMax()

        '圧力単位を記憶している場所を更新し、保存 ロードを行った時点では現在の単位
        mintSelectedIndex = cboUnit.SelectedIndex

        Dim strARPoint As String
        Dim strAry() As String

        ' Stored temperatures 0, 300, 500, 700 and 900 map to indexes 0 to 4. Any other value
        ' selects index 2.
        Select Case gaudtSetting(mintNo).shtToughModeTemp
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
        ' Splits the stored value into mantissa and exponent text. For example, 1.5E-3 formats as
        ' "1.50E-03", which splits into "1.50" and "-03" and converts to 1.50 and -3.
        strARPoint = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        strAry = Split(strARPoint, "E")
        ' These defaults stay in place if the text does not split into exactly two parts.
        nudSP1RM.Value = 1
        nudSP1RE.Value = nudSP1RE.Minimum
        ' Each part is clamped to its control's range instead of raising an error. For example, a
        ' stored 0 gives exponent 0, which in Torr (range -9 to -1) becomes -1.
        If UBound(strAry) = 1 Then
            If CDec(strAry(0)) > nudSP1RM.Maximum Or CDec(strAry(0)) < nudSP1RM.Minimum Then
                If CDec(strAry(0)) > nudSP1RM.Maximum Then nudSP1RM.Value = nudSP1RM.Maximum
                If CDec(strAry(0)) < nudSP1RM.Minimum Then nudSP1RM.Value = nudSP1RM.Minimum
            Else
                nudSP1RM.Value = CDec(strAry(0))
            End If
            If CDec(strAry(1)) > nudSP1RE.Maximum Or CDec(strAry(1)) < nudSP1RE.Minimum Then
                If CDec(strAry(1)) > nudSP1RE.Maximum Then nudSP1RE.Value = nudSP1RE.Maximum
                If CDec(strAry(1)) < nudSP1RE.Minimum Then nudSP1RE.Value = nudSP1RE.Minimum
            Else
                nudSP1RE.Value = CDec(strAry(1))
            End If
        End If

        ' Same split-and-clamp as the SP1 release point, for the SP1 attack point.
        strARPoint = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        strAry = Split(strARPoint, "E")
        nudSP1AM.Value = 1
        nudSP1AE.Value = nudSP1AE.Minimum
        If UBound(strAry) = 1 Then
            If CDec(strAry(0)) > nudSP1AM.Maximum Or CDec(strAry(0)) < nudSP1AM.Minimum Then
                If CDec(strAry(0)) > nudSP1AM.Maximum Then nudSP1AM.Value = nudSP1AM.Maximum
                If CDec(strAry(0)) < nudSP1AM.Minimum Then nudSP1AM.Value = nudSP1AM.Minimum
            Else
                nudSP1AM.Value = CDec(strAry(0))
            End If
            If CDec(strAry(1)) > nudSP1AE.Maximum Or CDec(strAry(1)) < nudSP1AE.Minimum Then
                If CDec(strAry(1)) > nudSP1AE.Maximum Then nudSP1AE.Value = nudSP1AE.Maximum
                If CDec(strAry(1)) < nudSP1AE.Minimum Then nudSP1AE.Value = nudSP1AE.Minimum
            Else
                nudSP1AE.Value = CDec(strAry(1))
            End If
        End If

        ' Same split-and-clamp, for the SP2 release point.
        strARPoint = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        strAry = Split(strARPoint, "E")
        nudSP2RM.Value = 1
        nudSP2RE.Value = nudSP2RE.Minimum
        If UBound(strAry) = 1 Then
            If CDec(strAry(0)) > nudSP2RM.Maximum Or CDec(strAry(0)) < nudSP2RM.Minimum Then
                If CDec(strAry(0)) > nudSP2RM.Maximum Then nudSP2RM.Value = nudSP2RM.Maximum
                If CDec(strAry(0)) < nudSP2RM.Minimum Then nudSP2RM.Value = nudSP2RM.Minimum
            Else
                nudSP2RM.Value = CDec(strAry(0))
            End If
            If CDec(strAry(1)) > nudSP2RE.Maximum Or CDec(strAry(1)) < nudSP2RE.Minimum Then
                If CDec(strAry(1)) > nudSP2RE.Maximum Then nudSP2RE.Value = nudSP2RE.Maximum
                If CDec(strAry(1)) < nudSP2RE.Minimum Then nudSP2RE.Value = nudSP2RE.Minimum
            Else
                nudSP2RE.Value = CDec(strAry(1))
            End If
        End If

        ' Same split-and-clamp, for the SP2 attack point.
        strARPoint = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        strAry = Split(strARPoint, "E")
        nudSP2AM.Value = 1
        nudSP2AE.Value = nudSP2AE.Minimum
        If UBound(strAry) = 1 Then
            If CDec(strAry(0)) > nudSP2AM.Maximum Or CDec(strAry(0)) < nudSP2AM.Minimum Then
                If CDec(strAry(0)) > nudSP2AM.Maximum Then nudSP2AM.Value = nudSP2AM.Maximum
                If CDec(strAry(0)) < nudSP2AM.Minimum Then nudSP2AM.Value = nudSP2AM.Minimum
            Else
                nudSP2AM.Value = CDec(strAry(0))
            End If
            If CDec(strAry(1)) > nudSP2AE.Maximum Or CDec(strAry(1)) < nudSP2AE.Minimum Then
                If CDec(strAry(1)) > nudSP2AE.Maximum Then nudSP2AE.Value = nudSP2AE.Maximum
                If CDec(strAry(1)) < nudSP2AE.Minimum Then nudSP2AE.Value = nudSP2AE.Minimum
            Else
                nudSP2AE.Value = CDec(strAry(1))
            End If
        End If
        'UIに表示された設定値をoldに保存する
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = CDbl(nudSP1RM.Value & "E" & nudSP1RE.Value)
        ' The old copies are rebuilt from the controls, so they hold the clamped values actually
        ' shown. For example, a Pa value of 5E+03 becomes 5.00E1, which is 50.
        gaudtSetting(mintNo).dbloldSP1AtackPoint = CDbl(nudSP1AM.Value & "E" & nudSP1AE.Value)
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = CDbl(nudSP2RM.Value & "E" & nudSP2RE.Value)
        gaudtSetting(mintNo).dbloldSP2AtackPoint = CDbl(nudSP2AM.Value & "E" & nudSP2AE.Value)

        ' Codes 0 to 3 are used directly as the index, and anything else selects 3. Index 3 is the
        ' case where cboGAS_SelectedIndexChanged enables the ion and Pirani inputs.
        Select Case gaudtSetting(mintNo).bytGas
            Case 0, 1, 2, 3
                cboGAS.SelectedIndex = gaudtSetting(mintNo).bytGas
            Case Else
                cboGAS.SelectedIndex = 3
        End Select
        ' An out-of-range factor is replaced by 0.01 rather than raising an error from the
        ' NumericUpDown.
        If (CDec(gaudtSetting(mintNo).dblIon) >= nudIon.Minimum) And (CDec(gaudtSetting(mintNo).dblIon) <= nudIon.Maximum) Then
            nudIon.Value = CDec(gaudtSetting(mintNo).dblIon)
        Else
            nudIon.Value = 0.01D
        End If
        ' Same range check and 0.01 fallback for the Pirani factor.
        If (CDec(gaudtSetting(mintNo).dblPirani) >= nudPirani.Minimum) And (CDec(gaudtSetting(mintNo).dblPirani) <= nudPirani.Maximum) Then
            nudPirani.Value = CDec(gaudtSetting(mintNo).dblPirani)
        Else
            nudPirani.Value = 0.01D
        End If
        txtName.Text = gaudtSetting(mintNo).strName


        ' Only 42 and 2500 have their own entries; every other value, including 0, selects index
        ' 0. On save, the text "AUTO" is stored as 0 and any other text is converted to a number.
        Select Case gaudtSetting(mintNo).shtEmission
            Case 42
                cboEmission.SelectedIndex = 1
            Case 2500
                cboEmission.SelectedIndex = 2
            Case Else
                cboEmission.SelectedIndex = 0
        End Select

        ' Codes 0 to 3 map directly; others select 2, which matches the default in SaveSetting.
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 0
                cboAnalog.SelectedIndex = 0
            Case 1
                cboAnalog.SelectedIndex = 1
            Case 2
                cboAnalog.SelectedIndex = 2
            Case 3
                cboAnalog.SelectedIndex = 3
            Case Else
                cboAnalog.SelectedIndex = 2
        End Select

        ' Codes other than 0 or 1 select index 0.
        Select Case gaudtSetting(mintNo).bytSensor
            Case 0
                cboSensor.SelectedIndex = 0
            Case 1
                cboSensor.SelectedIndex = 1
            Case Else
                cboSensor.SelectedIndex = 0
        End Select
        ' Codes other than 0 or 1 select index 0.
        Select Case gaudtSetting(mintNo).bytMeasureControl
            Case 0
                cboMeasureControl.SelectedIndex = 0
            Case 1
                cboMeasureControl.SelectedIndex = 1
            Case Else
                cboMeasureControl.SelectedIndex = 0
        End Select
        ' Index 4 is the one that enables nudAverageNumber, through
        ' cboAverageNumber_SelectedIndexChanged.
        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            Case 0, 1, 2, 3, 4
                cboAverageNumber.SelectedIndex = gaudtSetting(mintNo).bytAverageNumberIndex
            Case Else
                cboAverageNumber.SelectedIndex = 0
        End Select
        ' The user count is accepted only from 1 to 500; otherwise it is shown as 50.
        If (gaudtSetting(mintNo).shtAverageNumberUser >= 1 AndAlso gaudtSetting(mintNo).shtAverageNumberUser <= 500) Then
            nudAverageNumber.Value = gaudtSetting(mintNo).shtAverageNumberUser
        Else
            nudAverageNumber.Value = 50
        End If
        ' A value of -1 marks the filament-1 sensitivity as absent, so its controls are hidden.
        ' Otherwise the track bar holds the value times 100; for example, 1.25 becomes 125.
        If (gaudtSetting(mintNo).dblUserSensitivityFil1 = -1) Then
            tbUserSensitivityFil1.Visible = False
            lblUSersensitivityFilValue1.Visible = False
            lblUSersensitivityFil1Value.Visible = False
            lblUSersensitivityFil1Title.Visible = False
        Else
            tbUserSensitivityFil1.Visible = True
            lblUSersensitivityFilValue1.Visible = True
            lblUSersensitivityFil1Value.Visible = True
            lblUSersensitivityFil1Title.Visible = True
            tbUserSensitivityFil1.Value = gaudtSetting(mintNo).dblUserSensitivityFil1 * 100
            lblUSersensitivityFilValue1.Text = "Fil.1：" & Format(gaudtSetting(mintNo).dblUserSensitivityFil1, "0.00")
            lblUSersensitivityFil1Value.Text = Format(gaudtSetting(mintNo).dblUserSensitivityFil1, "0.00")
        End If
        ' Same -1 rule and times-100 scaling for the filament-2 sensitivity.
        If (gaudtSetting(mintNo).dblUserSensitivityFil2 = -1) Then
            tbUserSensitivityFil2.Visible = False
            lblUSersensitivityFilValue2.Visible = False
            lblUSersensitivityFil2Value.Visible = False
            lblUSersensitivityFil2Title.Visible = False
        Else
            tbUserSensitivityFil2.Visible = True
            lblUSersensitivityFilValue2.Visible = True
            lblUSersensitivityFil2Value.Visible = True
            lblUSersensitivityFil2Title.Visible = True
            tbUserSensitivityFil2.Value = gaudtSetting(mintNo).dblUserSensitivityFil2 * 100
            lblUSersensitivityFilValue2.Text = "Fil.2：" & Format(gaudtSetting(mintNo).dblUserSensitivityFil2, "0.00")
            lblUSersensitivityFil2Value.Text = Format(gaudtSetting(mintNo).dblUserSensitivityFil2, "0.00")
        End If

        ' The shared sensitivity titles are hidden only when both filaments are -1.
        If (gaudtSetting(mintNo).dblUserSensitivityFil1 = -1 And gaudtSetting(mintNo).dblUserSensitivityFil2 = -1) Then
            lblUSersensitivityFilTitle.Visible = False
            lblUSersensitivityFilTitle2.Visible = False
            lblUSersensitivityFilTitle3.Visible = False
        Else
            lblUSersensitivityFilTitle.Visible = True
            lblUSersensitivityFilTitle2.Visible = True
            lblUSersensitivityFilTitle3.Visible = True
        End If

        ' A value of 9 marks the filament selection as absent. Any other value is used directly as
        ' the combo index.
        If (gaudtSetting(mintNo).bytFilamentSP1 = 9) Then
            lblFilamentSP1Title.Visible = False
            cboFilamentSP1Value.Visible = False
        Else
            lblFilamentSP1Title.Visible = True
            cboFilamentSP1Value.Visible = True
            cboFilamentSP1Value.SelectedIndex = gaudtSetting(mintNo).bytFilamentSP1
        End If
        ' Same rule for the SP2 filament selection.
        If (gaudtSetting(mintNo).bytFilamentSP2 = 9) Then
            lblFilamentSP2Title.Visible = False
            cboFilamentSP2Value.Visible = False
        Else
            lblFilamentSP2Title.Visible = True
            cboFilamentSP2Value.Visible = True
            cboFilamentSP2Value.SelectedIndex = gaudtSetting(mintNo).bytFilamentSP2
        End If

        ' The shared filament title is hidden only when both selections are 9.
        If (gaudtSetting(mintNo).bytFilamentSP1 = 9 And gaudtSetting(mintNo).bytFilamentSP2 = 9) Then
            lblFilamentTitle.Visible = False
        Else
            lblFilamentTitle.Visible = True
        End If


    End Sub
    ''' <summary>
    ''' 圧力単位によってAR点の最大最小幅を変える
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetARPointMinMax()
        ' Exponent limits per unit: Pa allows -7 to +1, Torr and mBar allow -9 to -1. Changing a
        ' NumericUpDown's Minimum or Maximum moves its Value into range, so a shown exponent can
        ' be clamped by this call. Indexes outside 0 to 2 leave the limits unchanged.
        Select Case cboUnit.SelectedIndex
            Case 0 'Pa
                nudSP1AE.Maximum = +1
                nudSP1AE.Minimum = -7
                nudSP1RE.Maximum = +1
                nudSP1RE.Minimum = -7
                nudSP2AE.Maximum = +1
                nudSP2AE.Minimum = -7
                nudSP2RE.Maximum = +1
                nudSP2RE.Minimum = -7
            Case 1 'Torr
                nudSP1AE.Maximum = -1
                nudSP1AE.Minimum = -9
                nudSP1RE.Maximum = -1
                nudSP1RE.Minimum = -9
                nudSP2AE.Maximum = -1
                nudSP2AE.Minimum = -9
                nudSP2RE.Maximum = -1
                nudSP2RE.Minimum = -9
            Case 2 'mBar
                nudSP1AE.Maximum = -1
                nudSP1AE.Minimum = -9
                nudSP1RE.Maximum = -1
                nudSP1RE.Minimum = -9
                nudSP2AE.Maximum = -1
                nudSP2AE.Minimum = -9
                nudSP2RE.Maximum = -1
                nudSP2RE.Minimum = -9
        End Select
    End Sub
    ''' <summary>
    ''' 設定値保存
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveSetting()
        ' The unit is saved as its combo index, so the combo entry order must match the codes that
        ' LoadSetting reads.
        gaudtSetting(mintNo).bytUnit = CByte(cboUnit.SelectedIndex)
        ' Temperature is taken from the combo text, not its index. Non-numeric text stores 0,
        ' which LoadSetting maps back to index 0.
        If (IsNumeric(cboToughModeTemp.Text) = False) Then
            gaudtSetting(mintNo).shtToughModeTemp = CShort(0)
        Else
            gaudtSetting(mintNo).shtToughModeTemp = CShort(cboToughModeTemp.Text)
        End If

        ' Rebuilds each point from the mantissa and exponent text. For example, 1.50 and -3 become
        ' "1.50E-3", which is 0.0015.
        gaudtSetting(mintNo).dblSP1ReleasePoint = CDbl(nudSP1RM.Value & "E" & nudSP1RE.Value)
        gaudtSetting(mintNo).dblSP1AtackPoint = CDbl(nudSP1AM.Value & "E" & nudSP1AE.Value)
        gaudtSetting(mintNo).dblSP2ReleasePoint = CDbl(nudSP2RM.Value & "E" & nudSP2RE.Value)
        gaudtSetting(mintNo).dblSP2AtackPoint = CDbl(nudSP2AM.Value & "E" & nudSP2AE.Value)

        gaudtSetting(mintNo).bytGas = CByte(cboGAS.SelectedIndex)
        gaudtSetting(mintNo).dblIon = Convert.ToDouble(nudIon.Value)
        gaudtSetting(mintNo).dblPirani = Convert.ToDouble(nudPirani.Value)
        gaudtSetting(mintNo).strName = txtName.Text

        ' Emission is taken from the combo text. "AUTO" is stored as 0, and any other entry must
        ' be numeric text or the conversion fails.
        If cboEmission.Text = "AUTO" Then
            gaudtSetting(mintNo).shtEmission = CShort(0)
        Else
            gaudtSetting(mintNo).shtEmission = CShort(cboEmission.Text)
        End If

        ' Any index outside 0 to 3, such as -1 when nothing is selected, saves the default code 2.
        Select Case cboAnalog.SelectedIndex
            Case 0
                gaudtSetting(mintNo).bytAnalog = 0
            Case 1
                gaudtSetting(mintNo).bytAnalog = 1
            Case 2
                gaudtSetting(mintNo).bytAnalog = 2
            Case 3
                gaudtSetting(mintNo).bytAnalog = 3
            Case Else
                gaudtSetting(mintNo).bytAnalog = 2
        End Select

        gaudtSetting(mintNo).bytSensor = CByte(cboSensor.SelectedIndex)
        gaudtSetting(mintNo).bytMeasureControl = CByte(cboMeasureControl.SelectedIndex)

        ' Both average values are saved regardless of which index is selected. The user count is
        ' saved even while its input is disabled.
        gaudtSetting(mintNo).bytAverageNumberIndex = cboAverageNumber.SelectedIndex
        gaudtSetting(mintNo).shtAverageNumberUser = Convert.ToInt32(nudAverageNumber.Value)

        ' The -1 sentinel is preserved; only a present sensitivity is replaced by the track bar
        ' value divided by 100, for example 125 becomes 1.25.
        If gaudtSetting(mintNo).dblUserSensitivityFil1 <> -1 Then
            gaudtSetting(mintNo).dblUserSensitivityFil1 = tbUserSensitivityFil1.Value / 100
        End If
        If gaudtSetting(mintNo).dblUserSensitivityFil2 <> -1 Then
            gaudtSetting(mintNo).dblUserSensitivityFil2 = tbUserSensitivityFil2.Value / 100
        End If
        ' The 9 sentinel is preserved; only a present filament selection is replaced by the combo
        ' index.
        If gaudtSetting(mintNo).bytFilamentSP1 <> 9 Then
            gaudtSetting(mintNo).bytFilamentSP1 = cboFilamentSP1Value.SelectedIndex
        End If
        If gaudtSetting(mintNo).bytFilamentSP2 <> 9 Then
            gaudtSetting(mintNo).bytFilamentSP2 = cboFilamentSP2Value.SelectedIndex
        End If
    End Sub

    Private Sub frmSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Only this path writes the controls back into gaudtSetting. The old copies, however, were
    ''' already written by LoadSetting and by any unit change, whichever button closes the form.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        '設定値保存
        SaveSetting()
        'ダイアログの戻り値をOKにする
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without SaveSetting, so the entry keeps its stored values apart from the old copies
    ''' noted at cmdOK_Click.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rows 0 and 1 hold SP1 and SP2; columns 0 and 1 hold attack and release. Row 2 is passed
    ''' through ConvertARPoints but never loaded back into the controls.
    ''' </summary>
    Private Sub cboUnit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUnit.SelectedIndexChanged
        Dim aadblARPoint(2, 1) As Double

        '別の単位が選択された場合
        If mintSelectedIndex <> cboUnit.SelectedIndex Then
            ' The values are read before SetARPointMinMax changes the limits, because the new
            ' limits could otherwise clamp them before conversion. After that, the converted
            ' values are loaded into controls that already have the new unit's range.
            SaveARPoints(aadblARPoint)
            SetARPointMinMax()
            ConvertARPoints(aadblARPoint, mintSelectedIndex, cboUnit.SelectedIndex)
            LoadARPoints(aadblARPoint)

            ' Records the new unit so the next change converts from it.
            mintSelectedIndex = cboUnit.SelectedIndex
        End If
    End Sub
    ''' <summary>
    ''' Reads each mantissa and exponent pair in the same row and column layout that LoadARPoints
    ''' writes back.
    ''' </summary>
    Private Sub SaveARPoints(ByRef aadblARPoints As Double(,))
        aadblARPoints(0, 0) = SaveARPoint(nudSP1AM, nudSP1AE)
        aadblARPoints(0, 1) = SaveARPoint(nudSP1RM, nudSP1RE)
        aadblARPoints(1, 0) = SaveARPoint(nudSP2AM, nudSP2AE)
        aadblARPoints(1, 1) = SaveARPoint(nudSP2RM, nudSP2RE)

    End Sub
    ''' <summary>
    ''' Although the array is passed ByVal, it is a reference, so the element writes here are
    ''' visible to the caller. Each call packs the old unit into the upper 16 bits and the new unit
    ''' into the lower 16 bits. For example, old 1 and new 2 give &amp;H10002.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)
        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 0) = ConvertARPoint(aadblARPoints(2, 0), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 1) = ConvertARPoint(aadblARPoints(2, 1), (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        ' The entry's old copies are converted as well, so they stay in the unit currently shown.
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1ReleasePoint, (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP1AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1AtackPoint, (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2ReleasePoint, (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2AtackPoint, (intOldUnit And &HFFFF) * &H10000 And &HFFFF0000 Or intNewUnit And &HFFFF)

    End Sub
    ''' <summary>
    ''' Writes each converted value back into its mantissa and exponent pair, using the same layout
    ''' as SaveARPoints.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
        LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))

    End Sub

    ''' <summary>
    ''' Only gas index 3 allows the ion and Pirani factors to be edited. The stored values are still
    ''' loaded and saved for every gas.
    ''' </summary>
    Private Sub cboGAS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGAS.SelectedIndexChanged
        If cboGAS.SelectedIndex = 3 Then
            nudIon.Enabled = True
            nudPirani.Enabled = True
        Else
            nudIon.Enabled = False
            nudPirani.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only index 4 allows editing the user-defined average count.
    ''' </summary>
    Private Sub cboAverageNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAverageNumber.SelectedIndexChanged
        If cboAverageNumber.SelectedIndex = 4 Then
            nudAverageNumber.Enabled = True
        Else
            nudAverageNumber.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The track bar holds the sensitivity times 100, so the label divides it back; for example,
    ''' 125 shows as "1.25".
    ''' </summary>
    Private Sub tbUserSensitivityFil1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUserSensitivityFil1.ValueChanged
        lblUSersensitivityFil1Value.Text = Format(tbUserSensitivityFil1.Value / 100, "0.00")
    End Sub

    ''' <summary>
    ''' Same times-100 scaling as filament 1; for example, 80 shows as "0.80".
    ''' </summary>
    Private Sub tbUserSensitivityFil2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUserSensitivityFil2.ValueChanged
        lblUSersensitivityFil2Value.Text = Format(tbUserSensitivityFil2.Value / 100, "0.00")
    End Sub
End Class
