''' <summary>
''' Dialog that edits one entry of the shared gaudtSetting array. LoadSetting copies that entry's
''' codes and numbers into the controls, replacing unknown codes with fixed default positions and
''' clamping numbers to the control limits, and SaveSetting writes the control state back when OK is
''' pressed. LoadSetting must run before the dialog is used, since it sets mintNo, which every later
''' read and write of gaudtSetting goes through. Setpoints are edited as a mantissa control plus an
''' exponent control, and the allowed exponent range depends on the selected unit. Changing the unit
''' reads all setpoint pairs out as numbers, resets the exponent limits, converts the numbers with
''' ConvertARPoint and writes them back into the controls.
''' </summary>
Public Class frmSettingTG301C

    ''' <summary>
    ''' Index into gaudtSetting of the entry being edited; LoadSetting sets it, and every later read
    ''' and write of the setting uses it.
    ''' </summary>
    Private mintNo As Integer
    ''' <summary>
    ''' Unit position that the setpoint controls currently express; the unit change handler converts
    ''' from this position to the new one and then updates it.
    ''' </summary>
    Private mintSelectedIndex As Integer

    Public Sub LoadSetting(ByVal intNo As Integer)
        mintNo = intNo
        ' mintNo is zero-based, so entry 0 is titled and labelled as number 1.
        Text = "ToughGauge 301CD Setting No." & CStr(mintNo + 1)
        lblTitle.Text = CStr(mintNo + 1)

        ' The sensor choice can be edited only when blnIsEmission is False.
        If gaudtSetting(mintNo).blnIsEmission = False Then
            cboSensor.Enabled = True
        Else
            cboSensor.Enabled = False
        End If

        ' Each Select below maps a stored code to a combo position, and any code outside the known
        ' set falls back to a fixed position instead of failing; here an unknown unit shows
        ' position 0.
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
        ' Exponent limits must match the unit before the setpoint values below are clamped against
        ' them: unit 0 allows exponents -8 to 4, and units 1 and 2 allow -10 to 2.
        SetARPointMinMax()
        ' Recorded after the unit combo is set, so the change handler compares later selections
        ' against the loaded unit.
        mintSelectedIndex = cboUnit.SelectedIndex

        Select Case gaudtSetting(mintNo).bytDegas
            Case 0
                cboDegas.SelectedIndex = 0
            Case 1
                cboDegas.SelectedIndex = 1
            Case Else
                cboDegas.SelectedIndex = 0
        End Select

        ' Stored temperatures 0, 300, 500, 700 and 900 map to positions 0 to 4; any other value
        ' shows position 2, the 500 entry.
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

        Dim Data() As String
        Dim SetData As String
        ' Formatting in scientific form splits the value into mantissa and exponent text: 0.0015
        ' becomes "1.50E-03", so Split gives "1.50" and "-03".
        SetData = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        Data = Split(SetData, "E")
        ' Defaults for when the split does not give exactly two parts: mantissa 1 and the lowest
        ' exponent the current unit allows.
        nudSP1RM.Value = 1
        nudSP1RE.Value = nudSP1RE.Minimum
        If UBound(Data) = 1 Then
            ' Each part is compared numerically with the control's Decimal limits through implicit
            ' conversion and clamped, because assigning an out-of-range Value to a NumericUpDown
            ' throws; with unit 0, an exponent of "-09" is below -8 and shows as -8.
            If Data(0) > nudSP1RM.Maximum Or Data(0) < nudSP1RM.Minimum Then
                If Data(0) > nudSP1RM.Maximum Then
                    nudSP1RM.Value = nudSP1RM.Maximum
                Else
                    nudSP1RM.Value = nudSP1RM.Minimum
                End If
            Else
                nudSP1RM.Value = Data(0)
            End If
            If Data(1) > nudSP1RE.Maximum Or Data(1) < nudSP1RE.Minimum Then
                If Data(1) > nudSP1RE.Maximum Then
                    nudSP1RE.Value = nudSP1RE.Maximum
                Else
                    nudSP1RE.Value = nudSP1RE.Minimum
                End If
            Else
                nudSP1RE.Value = Data(1)
            End If
        End If

        ' The SP1 attack point and both SP2 points go through the same split, default and clamp
        ' steps.
        SetData = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        Data = Split(SetData, "E")
        nudSP1AM.Value = 1
        nudSP1AE.Value = nudSP1AE.Minimum
        If UBound(Data) = 1 Then
            If Data(0) > nudSP1AM.Maximum Or Data(0) < nudSP1AM.Minimum Then
                If Data(0) > nudSP1AM.Maximum Then
                    nudSP1AM.Value = nudSP1AM.Maximum
                Else
                    nudSP1AM.Value = nudSP1AM.Minimum
                End If
            Else
                nudSP1AM.Value = Data(0)
            End If

            If Data(1) > nudSP1AE.Maximum Or Data(1) < nudSP1AE.Minimum Then
                If Data(1) > nudSP1AE.Maximum Then
                    nudSP1AE.Value = nudSP1AE.Maximum
                Else
                    nudSP1AE.Value = nudSP1AE.Minimum
                End If
            Else
                nudSP1AE.Value = Data(1)
            End If
        End If

        SetData = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        Data = Split(SetData, "E")
        nudSP2RM.Value = 1
        nudSP2RE.Value = nudSP2RE.Minimum
        If UBound(Data) = 1 Then
            If Data(0) > nudSP2RM.Maximum Or Data(0) < nudSP2RM.Minimum Then
                If Data(0) > nudSP2RM.Maximum Then
                    nudSP2RM.Value = nudSP2RM.Maximum
                Else
                    nudSP2RM.Value = nudSP2RM.Minimum
                End If
            Else
                nudSP2RM.Value = Data(0)
            End If

            If Data(1) > nudSP2RE.Maximum Or Data(1) < nudSP2RE.Minimum Then
                If Data(1) > nudSP2RE.Maximum Then
                    nudSP2RE.Value = nudSP2RE.Maximum
                Else
                    nudSP2RE.Value = nudSP2RE.Minimum
                End If
            Else
                nudSP2RE.Value = Data(1)
            End If
        End If

        SetData = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        Data = Split(SetData, "E")
        nudSP2AM.Value = 1
        nudSP2AE.Value = nudSP2AE.Minimum
        If UBound(Data) = 1 Then
            If Data(0) > nudSP2AM.Maximum Or Data(0) < nudSP2AM.Minimum Then
                If Data(0) > nudSP2AM.Maximum Then
                    nudSP2AM.Value = nudSP2AM.Maximum
                Else
                    nudSP2AM.Value = nudSP2AM.Minimum
                End If
            Else
                nudSP2AM.Value = Data(0)
            End If
            If Data(1) > nudSP2AE.Maximum Or Data(1) < nudSP2AE.Minimum Then
                If Data(1) > nudSP2AE.Maximum Then
                    nudSP2AE.Value = nudSP2AE.Maximum
                Else
                    nudSP2AE.Value = nudSP2AE.Minimum
                End If
            Else
                nudSP2AE.Value = Data(1)
            End If
        End If

        ' Snapshots of the four setpoints as shown after clamping, in the same mantissa-E-exponent
        ' text form that SaveSetting writes; ConvertARPoints keeps them in step when the unit
        ' changes.
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value)
        gaudtSetting(mintNo).dbloldSP1AtackPoint = CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value)
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value)
        gaudtSetting(mintNo).dbloldSP2AtackPoint = CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value)

        ' Codes 0 to 3 select directly, and anything else selects 3, the only position that
        ' enables the ion and Pirani fields through cboGAS_SelectedIndexChanged.
        Select Case gaudtSetting(mintNo).bytGas
            Case 0, 1, 2, 3
                cboGAS.SelectedIndex = gaudtSetting(mintNo).bytGas
            Case Else
                cboGAS.SelectedIndex = 3
        End Select

        ' A value outside the control's limits falls back to 0.01 rather than being clamped to the
        ' nearer limit.
        If CDec(gaudtSetting(mintNo).dblIon) >= nudIon.Minimum And CDec(gaudtSetting(mintNo).dblIon) <= nudIon.Maximum Then
            nudIon.Value = CDec(gaudtSetting(mintNo).dblIon)
        Else
            nudIon.Value = 0.01D
        End If
        If CDec(gaudtSetting(mintNo).dblPirani) >= nudPirani.Minimum And CDec(gaudtSetting(mintNo).dblPirani) <= nudPirani.Maximum Then
            nudPirani.Value = CDec(gaudtSetting(mintNo).dblPirani)
        Else
            nudPirani.Value = 0.01D
        End If

        Select Case gaudtSetting(mintNo).shtEmission
            Case 0
                cboEmission.SelectedIndex = 0
            Case 1
                cboEmission.SelectedIndex = 1
            Case Else
                cboEmission.SelectedIndex = 0
        End Select

        ' 不明なコードは対数(2)を表示する
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 0, 1, 2, 3
                cboAnalog.SelectedIndex = gaudtSetting(mintNo).bytAnalog
            Case Else
                cboAnalog.SelectedIndex = 2
        End Select

        '測定開始・停止制御
        Select Case gaudtSetting(mintNo).bytMeasureControl
            Case 0, 1
                cboMeasureControl.SelectedIndex = gaudtSetting(mintNo).bytMeasureControl
            Case Else
                cboMeasureControl.SelectedIndex = 0
        End Select

        ' Codes 0 and 1 select directly; any other code shows position 0, as for the measurement
        ' control and MeasON combos.
        Select Case gaudtSetting(mintNo).bytSensor
            Case 0
                cboSensor.SelectedIndex = 0
            Case 1
                cboSensor.SelectedIndex = 1
            Case Else
                cboSensor.SelectedIndex = 0
        End Select

        ' The stored value is in hundredths and is clamped to the TrackBar's 10–300 range. For
        ' example, 200 shows as "2.00".
        tbUserSensitivity.Value = CInt(Math.Max(tbUserSensitivity.Minimum, Math.Min(tbUserSensitivity.Maximum, gaudtSetting(mintNo).dblUserSensitivity)))
        lblUserSensitivityValue.Text = Format(tbUserSensitivity.Value / 100, "0.00")

        Select Case gaudtSetting(mintNo).bytMeasON
            Case 0
                CboMeasOn.SelectedIndex = 0
            Case 1
                CboMeasOn.SelectedIndex = 1
            Case Else
                CboMeasOn.SelectedIndex = 0
        End Select
    End Sub

    ''' <summary>
    ''' Sets the exponent limits of all three setpoint pairs from the unit position, and an index
    ''' other than 0 to 2 leaves them unchanged. A NumericUpDown moves its Value inside new limits,
    ''' so running this on filled controls can change exponents, which is why the unit handler reads
    ''' the values out first.
    ''' </summary>
    Private Sub SetARPointMinMax()
        Select Case cboUnit.SelectedIndex
            Case 0
                nudSP1AE.Maximum = 4
                nudSP1AE.Minimum = -8
                nudSP1RE.Maximum = 4
                nudSP1RE.Minimum = -8
                nudSP2AE.Maximum = 4
                nudSP2AE.Minimum = -8
                nudSP2RE.Maximum = 4
                nudSP2RE.Minimum = -8
                nudSP3AE.Maximum = 4
                nudSP3AE.Minimum = -8
                nudSP3RE.Maximum = 4
                nudSP3RE.Minimum = -8
            Case 1
                nudSP1AE.Maximum = 2
                nudSP1AE.Minimum = -10
                nudSP1RE.Maximum = 2
                nudSP1RE.Minimum = -10
                nudSP2AE.Maximum = 2
                nudSP2AE.Minimum = -10
                nudSP2RE.Maximum = 2
                nudSP2RE.Minimum = -10
                nudSP3AE.Maximum = 2
                nudSP3AE.Minimum = -10
                nudSP3RE.Maximum = 2
                nudSP3RE.Minimum = -10
            Case 2
                nudSP1AE.Maximum = 2
                nudSP1AE.Minimum = -10
                nudSP1RE.Maximum = 2
                nudSP1RE.Minimum = -10
                nudSP2AE.Maximum = 2
                nudSP2AE.Minimum = -10
                nudSP2RE.Maximum = 2
                nudSP2RE.Minimum = -10
                nudSP3AE.Maximum = 2
                nudSP3AE.Minimum = -10
                nudSP3RE.Maximum = 2
                nudSP3RE.Minimum = -10
        End Select

    End Sub

    ''' <summary>
    ''' Writes the control state back into gaudtSetting(mintNo); most combo positions are stored
    ''' directly as codes, matching the mappings LoadSetting reads.
    ''' </summary>
    Public Sub SaveSetting()

        gaudtSetting(mintNo).bytUnit = cboUnit.SelectedIndex

        ' Positions are turned back into temperatures, so position 2 stores 500.
        If cboToughModeTemp.SelectedIndex = 0 Then
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            Select Case cboToughModeTemp.SelectedIndex
                Case 0
                    gaudtSetting(mintNo).shtToughModeTemp = 0
                Case 1
                    gaudtSetting(mintNo).shtToughModeTemp = 300
                Case 2
                    gaudtSetting(mintNo).shtToughModeTemp = 500
                Case 3
                    gaudtSetting(mintNo).shtToughModeTemp = 700
            End Select
        End If

        ' Each setpoint is stored as mantissa and exponent joined by "E", for example 2.5 and -3
        ' give "2.5E-3", the same form as the snapshots LoadSetting takes.
        gaudtSetting(mintNo).dblSP1ReleasePoint = CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value)
        gaudtSetting(mintNo).dblSP1AtackPoint = CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value)
        gaudtSetting(mintNo).dblSP2ReleasePoint = CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value)
        gaudtSetting(mintNo).dblSP2AtackPoint = CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value)

        gaudtSetting(mintNo).bytGas = cboGAS.SelectedIndex

        ' Ion and Pirani values are stored whatever gas is selected, even when their controls are
        ' disabled.
        gaudtSetting(mintNo).dblIon = nudIon.Value
        gaudtSetting(mintNo).dblPirani = nudPirani.Value

        gaudtSetting(mintNo).shtEmission = cboEmission.SelectedIndex

        ' 選択位置がそのままコード(0:仮数 1:指数 2:対数 3:複合リニア)
        Select Case cboAnalog.SelectedIndex
            Case 0, 1, 2, 3
                gaudtSetting(mintNo).bytAnalog = cboAnalog.SelectedIndex
            Case Else
                gaudtSetting(mintNo).bytAnalog = 2
        End Select
        gaudtSetting(mintNo).bytMeasureControl = cboMeasureControl.SelectedIndex

        gaudtSetting(mintNo).bytSensor = cboSensor.SelectedIndex
        ' Stored as the raw TrackBar value in hundredths, the scale LoadSetting reads back.
        gaudtSetting(mintNo).dblUserSensitivity = tbUserSensitivity.Value
        gaudtSetting(mintNo).bytMeasON = CboMeasOn.SelectedIndex

    End Sub

    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Saves before closing; the Cancel path skips SaveSetting, so the edited controls are not
    ''' written to the setting.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        SaveSetting()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a real change of unit is processed, and the order matters: values are read while the
    ''' old limits still hold, limits are reset, numbers are converted from the old unit to the new
    ''' one, then written back into the reset controls.
    ''' </summary>
    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        ' Rows are the three setpoint pairs; column 0 holds the attack point and column 1 the
        ' release point.
        Dim audblARPoints(2, 1) As Double
        If mintSelectedIndex <> cboUnit.SelectedIndex Then
            SaveARPoints(audblARPoints)
            SetARPointMinMax()
            ConvertARPoints(audblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)
            LoadARPoints(audblARPoints)
            mintSelectedIndex = cboUnit.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Reads each mantissa and exponent pair into one element through SaveARPoint, in the row and
    ''' column layout that LoadARPoints uses.
    ''' </summary>
    Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)

        aadblARPoints(0, 0) = SaveARPoint(nudSP1AM, nudSP1AE)
        aadblARPoints(0, 1) = SaveARPoint(nudSP1RM, nudSP1RE)
        aadblARPoints(1, 0) = SaveARPoint(nudSP2AM, nudSP2AE)
        aadblARPoints(1, 1) = SaveARPoint(nudSP2RM, nudSP2RE)
        aadblARPoints(2, 0) = SaveARPoint(nudSP3AM, nudSP3AE)
        aadblARPoints(2, 1) = SaveARPoint(nudSP3RM, nudSP3RE)

    End Sub

    ''' <summary>
    ''' The array is passed ByVal, but an array is a reference, so the converted elements are
    ''' visible to the caller.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)
        ' The second argument packs both units into one Integer, the old unit in the high 16 bits
        ' and the new unit in the low 16: going from unit 2 to unit 1 gives 2 * 65536 Or 1 =
        ' 131073 (&H20001).
        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 0) = ConvertARPoint(aadblARPoints(2, 0), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 1) = ConvertARPoint(aadblARPoints(2, 1), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)

        ' The setpoint snapshots are converted too, so they stay in the newly selected unit.
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1ReleasePoint, ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP1AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1AtackPoint, ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2ReleasePoint, ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2AtackPoint, ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
    End Sub

    ''' <summary>
    ''' Writes each number back into its mantissa and exponent controls through LoadARPoint, after
    ''' the limits for the new unit are already set.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
        LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))
        LoadARPoint(nudSP3AM, nudSP3AE, aadblARPoints(2, 0))
        LoadARPoint(nudSP3RM, nudSP3RE, aadblARPoints(2, 1))
    End Sub

    Private Sub cboGAS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGAS.SelectedIndexChanged
        ' Only gas position 3 allows editing the ion and Pirani values; every other position
        ' disables both.
        If cboGAS.SelectedIndex = 3 Then
            nudIon.Enabled = True
            nudPirani.Enabled = True
        Else
            nudIon.Enabled = False
            nudPirani.Enabled = False
        End If
    End Sub

    Private Sub tbUserSensitivity_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUserSensitivity.ValueChanged
        ' Keeps the label in step with the TrackBar, which holds hundredths: 150 shows as "1.50".
        lblUserSensitivityValue.Text = Format(tbUserSensitivity.Value / 100, "0.00")
    End Sub
End Class
