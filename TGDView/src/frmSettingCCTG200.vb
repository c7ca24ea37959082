''' <summary>
''' Edits one entry of the shared gaudtSetting array in a modal dialog. LoadSetting must run first
''' with the entry index: it copies stored values into combo boxes, NumericUpDown pairs and a track
''' bar, and clamps or defaults values that are out of range. The OK button calls SaveSetting, which
''' writes the control state back into the same entry; Cancel closes without writing. Each setpoint
''' is edited as a mantissa and exponent pair, and a unit change converts all four setpoints through
''' modPublic, using mintSelectedIndex as the unit they were shown in.
''' </summary>
Public Class frmSettingCCTG200

    ''' <summary>
    ''' Zero-based index into gaudtSetting, set by LoadSetting and reused by SaveSetting, so both
    ''' read and write the same entry; the title shows it plus one.
    ''' </summary>
    Private mintNo As Integer
    ''' <summary>
    ''' Unit index the setpoint controls currently express; cboUnit_SelectedIndexChanged uses it to
    ''' spot a real change and as the source unit for conversion.
    ''' </summary>
    Private mintSelectedIndex As Integer
    '===========================================================================
    '　機能：フォームの初期表示
    '　戻値：なし
    '　備考：
    Public Sub LoadSetting(ByVal intNo As Integer)

        ' Must be set before any gaudtSetting access below. Setting cboUnit.SelectedIndex further
        ' down can raise cboUnit_SelectedIndexChanged; any conversion it makes is overwritten,
        ' because the setpoints are reloaded from storage afterwards.
        mintNo = intNo
        Me.Text = "CCTG 200 Setting No." & CStr(mintNo + 1)
        lblTitle.Text = CStr(mintNo + 1)

        ' The Combination combo can be changed only when blnIsEmission is False.
        If gaudtSetting(mintNo).blnIsEmission = False Then
            cboCombination.Enabled = True
        Else
            cboCombination.Enabled = False
        End If

        Select Case gaudtSetting(mintNo).bytUnit 'Show unit
            Case 0
                cboUnit.SelectedIndex = 0
            Case 1
                cboUnit.SelectedIndex = 1
            Case 2
                cboUnit.SelectedIndex = 2
            ' Any stored unit other than 0 to 2 falls back to index 0, which SetARPointMinMax
            ' treats as Pa.
            Case Else
                cboUnit.SelectedIndex = 0
        End Select
        ' Called again in case the unit index did not change and the handler skipped it; the
        ' exponent limits must match the unit before the stored exponents are clamped below.
        SetARPointMinMax()
        mintSelectedIndex = cboUnit.SelectedIndex

        'ToughMode gauge temperature
        Select Case gaudtSetting(mintNo).shtToughModeTemp
            ' SaveSetting stores the combo's text parsed as a number, not this index, so item
            ' texts must match these values for a round trip.
            Case 0
                cboToughModeTemp.SelectedIndex = 0
            Case 300
                cboToughModeTemp.SelectedIndex = 1
            Case 500
                cboToughModeTemp.SelectedIndex = 2
            Case 600
                cboToughModeTemp.SelectedIndex = 3
            Case 700
                cboToughModeTemp.SelectedIndex = 4
            Case Else
                ' An unknown temperature selects index 2, the 500 entry.
                cboToughModeTemp.SelectedIndex = 2 '500
        End Select

        Dim strValue As String
        Dim strs() As String
        'Release point for SP1
        strValue = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        ' The "0.00E+00" format splits a value into mantissa and signed exponent, e.g. 0.0000025
        ' gives "2.50E-06", so strs holds "2.50" and "-06".
        strs = Split(strValue, "E")
        ' Fallback of 1E-8, kept when the split does not give exactly two parts; -8 lies inside
        ' the exponent limits of all three units.
        nudSP1RM.Value = 1
        nudSP1RE.Value = -8
        If UBound(strs) = 1 Then
            ' NumericUpDown.Value throws when set outside Minimum..Maximum, so an out-of-range
            ' mantissa is clamped to the nearest limit.
            If CDec(strs(0)) > CDec(nudSP1RM.Maximum) Or
                CDec(strs(0)) < CDec(nudSP1RM.Minimum) Then
                If CDec(strs(0)) > CDec(nudSP1RM.Maximum) Then
                    nudSP1RM.Value = nudSP1RM.Maximum
                Else
                    nudSP1RM.Value = nudSP1RM.Minimum
                End If
            Else
                nudSP1RM.Value = CDec(strs(0))
            End If
            ' The exponent is clamped to the unit's limits, e.g. 1.00E+05 in Pa gives exponent 5,
            ' shown as 4, so the form displays 1E4.
            If CDec(strs(1)) > CDec(nudSP1RE.Maximum) Or
                CDec(strs(1)) < CDec(nudSP1RE.Minimum) Then
                If CDec(strs(1)) > CDec(nudSP1RE.Maximum) Then
                    nudSP1RE.Value = nudSP1RE.Maximum
                Else
                    nudSP1RE.Value = nudSP1RE.Minimum
                End If
            Else
                nudSP1RE.Value = CDec(strs(1))
            End If
        End If

        'Atack point for SP1
        strValue = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        ' Same split-and-clamp steps, applied to the SP1 attack point.
        strs = Split(strValue, "E")
        nudSP1AM.Value = 1
        nudSP1AE.Value = -8
        If UBound(strs) = 1 Then
            If CDec(strs(0)) > CDec(nudSP1AM.Maximum) Or
                CDec(strs(0)) < CDec(nudSP1AM.Minimum) Then
                If CDec(strs(0)) > CDec(nudSP1AM.Maximum) Then
                    nudSP1AM.Value = nudSP1AM.Maximum
                Else
                    nudSP1AM.Value = nudSP1AM.Minimum
                End If
            Else
                nudSP1AM.Value = CDec(strs(0))
            End If
            If CDec(strs(1)) > CDec(nudSP1AE.Maximum) Or
                CDec(strs(1)) < CDec(nudSP1AE.Minimum) Then
                If CDec(strs(1)) > CDec(nudSP1AE.Maximum) Then
                    nudSP1AE.Value = nudSP1AE.Maximum
                Else
                    nudSP1AE.Value = nudSP1AE.Minimum
                End If
            Else
                nudSP1AE.Value = CDec(strs(1))
            End If
        End If

        'Release point for SP2
        strValue = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        ' Same split-and-clamp steps, applied to the SP2 release point.
        strs = Split(strValue, "E")
        nudSP2RM.Value = 1
        nudSP2RE.Value = -8
        If UBound(strs) = 1 Then
            If CDec(strs(0)) > CDec(nudSP2RM.Maximum) Or
                CDec(strs(0)) < CDec(nudSP2RM.Minimum) Then
                If CDec(strs(0)) > CDec(nudSP2RM.Maximum) Then
                    nudSP2RM.Value = nudSP2RM.Maximum
                Else
                    nudSP2RM.Value = nudSP2RM.Minimum
                End If
            Else
                nudSP2RM.Value = CDec(strs(0))
            End If
            If CDec(strs(1)) > CDec(nudSP2RE.Maximum) Or
                CDec(strs(1)) < CDec(nudSP2RE.Minimum) Then
                If CDec(strs(1)) > CDec(nudSP2RE.Maximum) Then
                    nudSP2RE.Value = nudSP2RE.Maximum
                Else
                    nudSP2RE.Value = nudSP2RE.Minimum
                End If
            Else
                nudSP2RE.Value = CDec(strs(1))
            End If
        End If

        'Atack point for SP2
        strValue = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        ' Same split-and-clamp steps, applied to the SP2 attack point.
        strs = Split(strValue, "E")
        nudSP2AM.Value = 1
        nudSP2AE.Value = -8
        If UBound(strs) = 1 Then
            If CDec(strs(0)) > CDec(nudSP2AM.Maximum) Or
                CDec(strs(0)) < CDec(nudSP2AM.Minimum) Then
                If CDec(strs(0)) > CDec(nudSP2AM.Maximum) Then
                    nudSP2AM.Value = nudSP2AM.Maximum
                Else
                    nudSP2AM.Value = nudSP2AM.Minimum
                End If
            Else
                nudSP2AM.Value = CDec(strs(0))
            End If
            If CDec(strs(1)) > CDec(nudSP2AE.Maximum) Or
                CDec(strs(1)) < CDec(nudSP2AE.Minimum) Then
                If CDec(strs(1)) > CDec(nudSP2AE.Maximum) Then
                    nudSP2AE.Value = nudSP2AE.Maximum
                Else
                    nudSP2AE.Value = nudSP2AE.Minimum
                End If
            Else
                nudSP2AE.Value = CDec(strs(1))
            End If
        End If


        ' Records the setpoints as actually shown after clamping, as text in the form mantissa E
        ' exponent; SaveSetting builds the current setpoints the same way.
        gaudtSetting(mintNo).dbloldSP1ReleasePoint =
                                    CStr(nudSP1RM.Value) & "E" & nudSP1RE.Value
        gaudtSetting(mintNo).dbloldSP1AtackPoint =
                                    CStr(nudSP1AM.Value) & "E" & nudSP1AE.Value
        gaudtSetting(mintNo).dbloldSP2ReleasePoint =
                                    CStr(nudSP2RM.Value) & "E" & nudSP2RE.Value
        gaudtSetting(mintNo).dbloldSP2AtackPoint =
                                    CStr(nudSP2AM.Value) & "E" & nudSP2AE.Value

        Select Case gaudtSetting(mintNo).bytAnalog  'Analog 1
            Case 0
                cboAnalog.SelectedIndex = 0
            Case 1
                cboAnalog.SelectedIndex = 1
            Case 2
                cboAnalog.SelectedIndex = 2
            Case 3
                cboAnalog.SelectedIndex = 3
            Case 4
                cboAnalog.SelectedIndex = 4
            ' Analog codes outside 0 to 4 show index 2.
            Case Else
                cboAnalog.SelectedIndex = 2
        End Select

        Select Case gaudtSetting(mintNo).bytAnalog2  'Analog 2
            Case 0
                cboAnalog2.SelectedIndex = 0
            Case 1
                cboAnalog2.SelectedIndex = 1
            Case 2
                cboAnalog2.SelectedIndex = 2
            Case 3
                cboAnalog2.SelectedIndex = 3
            Case 4
                cboAnalog2.SelectedIndex = 4
            Case Else
                cboAnalog2.SelectedIndex = 2
        End Select

        'Combination
        Select Case gaudtSetting(mintNo).bytCombination
            Case 0
                cboCombination.SelectedIndex = 0
            Case 1
                cboCombination.SelectedIndex = 1
            Case Else
                ' Unknown combination codes show index 0.
                cboCombination.SelectedIndex = 0
        End Select


        'Combination calculation type
        Select Case gaudtSetting(mintNo).bytCombinationType
            ' Type 0 (linear) disables the log inputs and type 1 (log) disables the linear
            ' fullscale. Setting SelectedIndex can also raise
            ' cboCombinationType_SelectedIndexChanged, which sets all three Enabled flags when the
            ' index changes.
            Case 0
                cboCombinationType.SelectedIndex = 0
                nudCombiLogParameter.Enabled = False
                nudCombiLogMultiplier.Enabled = False
            Case 1
                cboCombinationType.SelectedIndex = 1
                nudCombiLinFullscale.Enabled = False
            Case Else
                cboCombinationType.SelectedIndex = 0
        End Select

        ' Stored values must lie within each control's Minimum..Maximum, or the assignment throws.
        nudCombiLinFullscale.Value =
                        gaudtSetting(mintNo).dblCombiLinFullscale
        nudCombiLogParameter.Value =
                        gaudtSetting(mintNo).dblCombiLogParameter
        nudCombiLogMultiplier.Value =
                        gaudtSetting(mintNo).dblCombiLogmultiplier

        'Discharge trigger
        Select Case gaudtSetting(mintNo).bytDischargeTrigger
            Case 0
                cboDischargeTrigger.SelectedIndex = 0
            Case 1
                cboDischargeTrigger.SelectedIndex = 1
            Case Else
                cboDischargeTrigger.SelectedIndex = 0
        End Select


        ' Sensitivity is held as hundredths, e.g. a stored 150 moves the track bar to 150 and the
        ' label shows "1.50".
        tbUserSensitivity.Value =
                CInt(gaudtSetting(mintNo).dblUserSensitivity)
        lblUserSensitivityValue.Text = Format((tbUserSensitivity.Value / 100), "0.00")

        'SP2 signal and logic
        cboSP2Signal.SelectedIndex = CInt(gaudtSetting(mintNo).bytSP2Signal)
        ' Stored SP2 codes are used directly as indices with no fallback, so they must fall within
        ' each combo's item count.
        cboSP2Logic.SelectedIndex = CInt(gaudtSetting(mintNo).bytSP2Logic)

    End Sub

    ''' <summary>
    ''' Only the exponent limits depend on the unit; mantissa limits are left alone. An index other
    ''' than 0 to 2 leaves the previous limits in place.
    ''' </summary>
    Private Sub SetARPointMinMax()
        Select Case cboUnit.SelectedIndex
            Case 0
                'Pa
                nudSP1AE.Maximum = 4
                nudSP1AE.Minimum = -8
                nudSP1RE.Maximum = 4
                nudSP1RE.Minimum = -8
                nudSP2AE.Maximum = 4
                nudSP2AE.Minimum = -8
                nudSP2RE.Maximum = 4
                nudSP2RE.Minimum = -8
            Case 1
                'Torr
                nudSP1AE.Maximum = 2
                nudSP1AE.Minimum = -11
                nudSP1RE.Maximum = 2
                nudSP1RE.Minimum = -11
                nudSP2AE.Maximum = 2
                nudSP2AE.Minimum = -11
                nudSP2RE.Maximum = 2
                nudSP2RE.Minimum = -11
            Case 2
                'mbar
                nudSP1AE.Maximum = 2
                nudSP1AE.Minimum = -10
                nudSP1RE.Maximum = 2
                nudSP1RE.Minimum = -10
                nudSP2AE.Maximum = 2
                nudSP2AE.Minimum = -10
                nudSP2RE.Maximum = 2
                nudSP2RE.Minimum = -10
        End Select

    End Sub

    '===========================================================================
    '　機能：フォーム設定の保存
    '　戻値：なし
    '　備考：
    Public Sub SaveSetting()

        'Save the setting
        gaudtSetting(mintNo).bytUnit = CByte(cboUnit.SelectedIndex)

        'ToughMode gauge temperature
        If IsNumeric(cboToughModeTemp.Text) Then
            ' Writes the text of the selected item, e.g. "500", not its index.
            gaudtSetting(mintNo).shtToughModeTemp = CShort(cboToughModeTemp.Text)
        Else
            ' Non-numeric text is saved as 0.
            gaudtSetting(mintNo).shtToughModeTemp = 0
        End If

        'Release point for SP1
        gaudtSetting(mintNo).dblSP1ReleasePoint =
                                    CStr(nudSP1RM.Value) & "E" & nudSP1RE.Value
        'Atack point for SP1
        gaudtSetting(mintNo).dblSP1AtackPoint =
                                CStr(nudSP1AM.Value) & "E" & nudSP1AE.Value
        'Release point for SP2
        gaudtSetting(mintNo).dblSP2ReleasePoint =
                                   CStr(nudSP2RM.Value) & "E" & nudSP2RE.Value
        'Atack point for SP2
        gaudtSetting(mintNo).dblSP2AtackPoint =
                                CStr(nudSP2AM.Value) & "E" & nudSP2AE.Value

        ' An index outside 0 to 4, such as -1 when nothing is selected, is saved as 2.
        Select Case cboAnalog.SelectedIndex 'Analog1
            Case 0
                gaudtSetting(mintNo).bytAnalog = 0
            Case 1
                gaudtSetting(mintNo).bytAnalog = 1
            Case 2
                gaudtSetting(mintNo).bytAnalog = 2
            Case 3
                gaudtSetting(mintNo).bytAnalog = 3
            Case 4
                gaudtSetting(mintNo).bytAnalog = 4
            Case Else
                gaudtSetting(mintNo).bytAnalog = 2
        End Select

        Select Case cboAnalog2.SelectedIndex  'Analog2
            Case 0
                gaudtSetting(mintNo).bytAnalog2 = 0
            Case 1
                gaudtSetting(mintNo).bytAnalog2 = 1
            Case 2
                gaudtSetting(mintNo).bytAnalog2 = 2
            Case 3
                gaudtSetting(mintNo).bytAnalog2 = 3
            Case 4
                gaudtSetting(mintNo).bytAnalog2 = 4
            Case Else
                gaudtSetting(mintNo).bytAnalog2 = 2
        End Select

        ' These direct conversions need a selection in each combo, because CByte(-1) raises an
        ' OverflowException.
        gaudtSetting(mintNo).bytCombination = CByte(cboCombination.SelectedIndex)
        gaudtSetting(mintNo).bytCombinationType =
                        CByte(cboCombinationType.SelectedIndex)
        gaudtSetting(mintNo).dblCombiLinFullscale =
                        CDbl(nudCombiLinFullscale.Value)
        gaudtSetting(mintNo).dblCombiLogParameter =
                        CDbl(nudCombiLogParameter.Value)
        gaudtSetting(mintNo).dblCombiLogmultiplier =
                        CDbl(nudCombiLogMultiplier.Value)
        ' The track bar's integer position is stored; LoadSetting divides it by 100 only for
        ' display.
        gaudtSetting(mintNo).dblUserSensitivity =
                        CInt(tbUserSensitivity.Value)
        gaudtSetting(mintNo).bytDischargeTrigger = CByte(cboDischargeTrigger.SelectedIndex) 'Discharge Trigger
        gaudtSetting(mintNo).bytSP2Signal = CByte(cboSP2Signal.SelectedIndex)
        gaudtSetting(mintNo).bytSP2Logic = CByte(cboSP2Logic.SelectedIndex)

    End Sub


    ''' <summary>
    ''' The caller's ShowDialog returns OK only along this path, after the entry has been written.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        'Save the setting
        SaveSetting()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' SaveSetting is not called, so edits made in the form do not reach gaudtSetting.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' The order matters: the values are read while the controls still express the old unit, the
    ''' limits are switched before the converted exponents are loaded, and mintSelectedIndex is
    ''' updated last so it stays the source unit until conversion is done.
    ''' </summary>
    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged

        ' Row 0 is SP1 and row 1 is SP2; column 0 is attack and column 1 is release. Only rows 0
        ' and 1 are used.
        Dim aadblARPoints(2, 1) As Double
        ' Skips work when the index is set to the unit already shown, e.g. during LoadSetting when
        ' the stored unit equals the previous one.
        If mintSelectedIndex <> cboUnit.SelectedIndex Then
            'Store AR point
            SaveARPoints(aadblARPoints)
            SetARPointMinMax()
            'Convert AR point to new unit
            ConvertARPoints(aadblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)
            LoadARPoints(aadblARPoints)
            mintSelectedIndex = cboUnit.SelectedIndex

        End If

    End Sub

    ''' <summary>
    ''' Fills the array with one combined value per mantissa and exponent pair, in the row and
    ''' column layout described above.
    ''' </summary>
    Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)
        'Read value of all numericUpDowns
        aadblARPoints(0, 0) = modPublic.SaveARPoint(nudSP1AM, nudSP1AE)
        aadblARPoints(0, 1) = modPublic.SaveARPoint(nudSP1RM, nudSP1RE)
        aadblARPoints(1, 0) = modPublic.SaveARPoint(nudSP2AM, nudSP2AE)
        aadblARPoints(1, 1) = modPublic.SaveARPoint(nudSP2RM, nudSP2RE)
    End Sub

    ''' <summary>
    ''' The array is passed ByVal, but arrays are reference types, so converting its elements in
    ''' place is visible to the caller's LoadARPoints call.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer,
                                ByVal intNewUnit As Integer)
        ' Packs the old unit into the upper 16 bits and the new unit into the lower 16, e.g. old 0
        ' and new 1 give 1, old 1 and new 2 give 65538, and old 2 and new 0 give 131072.
        aadblARPoints(0, 0) = modPublic.ConvertARPoint(aadblARPoints(0, 0), (((intOldUnit And 65535) * 65536) And -65536) Or (intNewUnit And 65535))
        aadblARPoints(0, 1) = modPublic.ConvertARPoint(aadblARPoints(0, 1), (((intOldUnit And 65535) * 65536) And -65536) Or (intNewUnit And 65535))
        aadblARPoints(1, 0) = modPublic.ConvertARPoint(aadblARPoints(1, 0), (((intOldUnit And 65535) * 65536) And -65536) Or (intNewUnit And 65535))
        aadblARPoints(1, 1) = modPublic.ConvertARPoint(aadblARPoints(1, 1), (((intOldUnit And 65535) * 65536) And -65536) Or (intNewUnit And 65535))

    End Sub

    ''' <summary>
    ''' Writes each converted value back into its mantissa and exponent pair, after the new limits
    ''' have been applied.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)

        'Load value to Numeric UpDown
        modPublic.LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        modPublic.LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        modPublic.LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        modPublic.LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))

    End Sub

    ''' <summary>
    ''' Uses the same scaling as LoadSetting, e.g. position 75 shows "0.75".
    ''' </summary>
    Private Sub tbUserSensitivity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbUserSensitivity.ValueChanged

        lblUserSensitivityValue.Text = Format((tbUserSensitivity.Value / 100), "0.00")

    End Sub

    ''' <summary>
    ''' Index 0 enables only the linear fullscale and any other index enables only the log parameter
    ''' and multiplier, so exactly one group can be edited.
    ''' </summary>
    Private Sub cboCombinationType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCombinationType.SelectedIndexChanged

        If cboCombinationType.SelectedIndex = 0 Then
            nudCombiLogParameter.Enabled = False
            nudCombiLogMultiplier.Enabled = False
            nudCombiLinFullscale.Enabled = True
        Else
            nudCombiLogParameter.Enabled = True
            nudCombiLogMultiplier.Enabled = True
            nudCombiLinFullscale.Enabled = False
        End If

    End Sub

End Class
