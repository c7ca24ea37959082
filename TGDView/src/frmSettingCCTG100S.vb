''' <summary>
''' Edits one entry of the shared gaudtSetting array in a dialog. LoadSetting copies the entry's
''' fields into the controls, and SaveSetting, called from the OK button, writes them back, while
''' Cancel closes without writing. Each of the four attack and release points is shown as a mantissa
''' box paired with a power-of-ten exponent box. The exponent range depends on the selected unit, so
''' SetARPointMinMax runs before values are placed in those boxes. When the unit changes, the
''' handler reads all four points, resets the ranges, converts the values to the new unit and writes
''' them back, with mintSelectedIndex recording which unit the displayed values are in.
''' </summary>
Public Class frmSettingCCTG100S
    ''' <summary>
    ''' Zero-based index into gaudtSetting of the entry being edited, set only by LoadSetting; the
    ''' title shows it plus one, so entry 0 appears as No.1.
    ''' </summary>
    Private mintNo As Integer
    ''' <summary>
    ''' Unit index the values in the attack and release boxes are currently expressed in;
    ''' cboUnit_SelectedIndexChanged compares it with the new selection to decide whether to
    ''' convert.
    ''' </summary>
    Private mintSelectedIndex As Integer
    Public Sub LoadSetting(ByVal intNo As Integer)
        Dim str() As String
        Dim str2 As String
        Dim shtCutOff As Short

        mintNo = intNo
        Me.Text = "CCTG 100S Setting No." & mintNo + 1
        lblTitle.Text = mintNo + 1
        ' Stored units 0 to 2 select the same list position, and any other value falls back to
        ' position 0. Setting SelectedIndex here can raise cboUnit_SelectedIndexChanged before
        ' mintSelectedIndex is updated below; the point boxes are rewritten from the stored values
        ' afterwards either way.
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
        ' Exponent limits must match the unit before the stored points are parsed, because the
        ' clamping below compares against these limits.
        Me.SetARPointMinMax()
        mintSelectedIndex = cboUnit.SelectedIndex
        'タフモード温度
        shtCutOff = gaudtSetting(mintNo).shtToughModeTemp
        ' Only 0, 300, 500, 700 and 900 have list positions, 0 to 4; any other stored temperature
        ' shows position 2.
        If shtCutOff = 0 Then
            cboToughModeTemp.SelectedIndex = 0
        ElseIf shtCutOff = 300 Then
            cboToughModeTemp.SelectedIndex = 1
        ElseIf shtCutOff = 500 Then
            cboToughModeTemp.SelectedIndex = 2
        ElseIf shtCutOff = 700 Then
            cboToughModeTemp.SelectedIndex = 3
        ElseIf shtCutOff = 900 Then
            cboToughModeTemp.SelectedIndex = 4
        Else
            cboToughModeTemp.SelectedIndex = 2
        End If

        'SP1 R point
        str2 = Format$(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        ' Scientific format with two decimals splits into mantissa and exponent: 1.5E-05 formats
        ' as 1.50E-05, giving 1.50 and -05, so the boxes get 1.5 and -5. The defaults of 1 and the
        ' exponent minimum stay if the split doesn't give two parts, and each part out of range is
        ' clamped to the nearer limit, e.g. exponent -12 under unit 0 becomes -8.
        str = Split(str2, "E")
        nudSP1RM.Value = 1
        nudSP1RE.Value = nudSP1RE.Minimum
        If UBound(str) = 1 Then
            If CDec(str(0)) > nudSP1RM.Maximum Or CDec(str(0)) < nudSP1RM.Minimum Then
                If CDec(str(0)) > nudSP1RM.Maximum Then
                    nudSP1RM.Value = nudSP1RM.Maximum
                Else
                    nudSP1RM.Value = nudSP1RM.Minimum
                End If
            Else
                nudSP1RM.Value = CDec(str(0))
            End If
            If CDec(str(1)) > nudSP1RE.Maximum Or CDec(str(1)) < nudSP1RE.Minimum Then
                If CDec(str(1)) > nudSP1RE.Maximum Then
                    nudSP1RE.Value = nudSP1RE.Maximum
                Else
                    nudSP1RE.Value = nudSP1RE.Minimum
                End If
            Else
                nudSP1RE.Value = CDec(str(1))
            End If
        End If

        'SP1 A point
        str2 = Format$(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        str = Split(str2, "E")
        nudSP1AM.Value = 1
        nudSP1AE.Value = nudSP1AE.Minimum
        If UBound(str) = 1 Then
            If CDec(str(0)) > nudSP1AM.Maximum Or CDec(str(0)) < nudSP1AM.Minimum Then
                If CDec(str(0)) > nudSP1AM.Maximum Then
                    nudSP1AM.Value = nudSP1AM.Maximum
                Else
                    nudSP1AM.Value = nudSP1AM.Minimum
                End If
            Else
                nudSP1AM.Value = CDec(str(0))
            End If
            If CDec(str(1)) > nudSP1AE.Maximum Or CDec(str(1)) < nudSP1AE.Minimum Then
                If CDec(str(1)) > nudSP1AE.Maximum Then
                    nudSP1AE.Value = nudSP1AE.Maximum
                Else
                    nudSP1AE.Value = nudSP1AE.Minimum
                End If
            Else
                nudSP1AE.Value = CDec(str(1))
            End If
        End If

        'SP2 R point
        str2 = Format$(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        str = Split(str2, "E")
        nudSP2RM.Value = 1
        nudSP2RE.Value = nudSP2RE.Minimum
        If UBound(str) = 1 Then
            If CDec(str(0)) > nudSP2RM.Maximum Or CDec(str(0)) < nudSP2RM.Minimum Then
                If CDec(str(0)) > nudSP2RM.Maximum Then
                    nudSP2RM.Value = nudSP2RM.Maximum
                Else
                    nudSP2RM.Value = nudSP2RM.Minimum
                End If
            Else
                nudSP2RM.Value = CDec(str(0))
            End If
            If CDec(str(1)) > nudSP2RE.Maximum Or CDec(str(1)) < nudSP2RE.Minimum Then
                If CDec(str(1)) > nudSP2RE.Maximum Then
                    nudSP2RE.Value = nudSP2RE.Maximum
                Else
                    nudSP2RE.Value = nudSP2RE.Minimum
                End If
            Else
                nudSP2RE.Value = CDec(str(1))
            End If
        End If

        'SP2 A  point
        str2 = Format$(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        str = Split(str2, "E")
        nudSP2AM.Value = 1
        nudSP2AE.Value = nudSP2AE.Minimum
        If UBound(str) = 1 Then
            If CDec(str(0)) > nudSP2AM.Maximum Or CDec(str(0)) < nudSP2AM.Minimum Then
                If CDec(str(0)) > nudSP2AM.Maximum Then
                    nudSP2AM.Value = nudSP2AM.Maximum
                Else
                    nudSP2AM.Value = nudSP2AM.Minimum
                End If
            Else
                nudSP2AM.Value = CDec(str(0))
            End If
            If CDec(str(1)) > nudSP2AE.Maximum Or CDec(str(1)) < nudSP2AE.Minimum Then
                If CDec(str(1)) > nudSP2AE.Maximum Then
                    nudSP2AE.Value = nudSP2AE.Maximum
                Else
                    nudSP2AE.Value = nudSP2AE.Minimum
                End If
            Else
                nudSP2AE.Value = CDec(str(1))
            End If
        End If

        txtName.Text = gaudtSetting(mintNo).strName

        ' Stored 3 shows position 0; every other value, including 0 and 1, shows position 1, which
        ' SaveSetting writes back as 2, so 0 or 1 become 2 after a save.
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 2
                cboAnalog.SelectedIndex = 1
            Case 3
                cboAnalog.SelectedIndex = 0
            Case 0
                cboAnalog.SelectedIndex = 1
            Case 1
                cboAnalog.SelectedIndex = 1
            Case Else
                cboAnalog.SelectedIndex = 1
        End Select

        ' Values other than 0 and 1 show position 0; SaveSetting stores the position itself.
        Select Case gaudtSetting(mintNo).bytMeasureControl
            Case 0
                cboMeasureControl.SelectedIndex = 0
            Case 1
                cboMeasureControl.SelectedIndex = 1
            Case Else
                cboMeasureControl.SelectedIndex = 0
        End Select

        ' Stored 1 to 3 maps to positions 0 to 2; anything else shows position 1, which saves as
        ' 2.
        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            Case 1
                cboAverageNumber.SelectedIndex = 0
            Case 2
                cboAverageNumber.SelectedIndex = 1
            Case 3
                cboAverageNumber.SelectedIndex = 2
            Case Else
                cboAverageNumber.SelectedIndex = 1
        End Select

        Select Case gaudtSetting(mintNo).bytDischargeTrigger
            Case 0
                cboDischargeTrigger.SelectedIndex = 0
            Case 1
                cboDischargeTrigger.SelectedIndex = 1
            Case Else
                cboDischargeTrigger.SelectedIndex = 0
        End Select

    End Sub
    ''' <summary>
    ''' Exponent limits are -8 to -1 for unit 0 and -10 to -3 for units 1 and 2; with any other
    ''' index the limits are left as they were.
    ''' </summary>
    Private Sub SetARPointMinMax()
        'atack and release point min max check
        Select Case cboUnit.SelectedIndex
            Case 0
                nudSP1AE.Maximum = -1
                nudSP1AE.Minimum = -8
                nudSP1RE.Maximum = -1
                nudSP1RE.Minimum = -8
                nudSP2AE.Maximum = -1
                nudSP2AE.Minimum = -8
                nudSP2RE.Maximum = -1
                nudSP2RE.Minimum = -8
            Case 1
                nudSP1AE.Maximum = -3
                nudSP1AE.Minimum = -10
                nudSP1RE.Maximum = -3
                nudSP1RE.Minimum = -10
                nudSP2AE.Maximum = -3
                nudSP2AE.Minimum = -10
                nudSP2RE.Maximum = -3
                nudSP2RE.Minimum = -10
            Case 2
                nudSP1AE.Maximum = -3
                nudSP1AE.Minimum = -10
                nudSP1RE.Maximum = -3
                nudSP1RE.Minimum = -10
                nudSP2AE.Maximum = -3
                nudSP2AE.Minimum = -10
                nudSP2RE.Maximum = -3
                nudSP2RE.Minimum = -10
        End Select
    End Sub
    ''' <summary>
    ''' Writes the controls back to gaudtSetting(mintNo), so mintNo must already have been set by
    ''' LoadSetting.
    ''' </summary>
    Public Sub SaveSetting()
        'Unit setting
        gaudtSetting(mintNo).bytUnit = cboUnit.SelectedIndex
        ' The selected text itself is stored as the temperature; non-numeric text stores 0, which
        ' LoadSetting maps back to position 0.
        If IsNumeric(cboToughModeTemp.Text) = False Then
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            gaudtSetting(mintNo).shtToughModeTemp = cboToughModeTemp.Text
        End If

        'ARPoint
        gaudtSetting(mintNo).dblSP1ReleasePoint = CDbl(CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value))
        ' Each point is rebuilt by joining mantissa and exponent as text and parsing it, e.g. 2.5
        ' and -7 give 2.5E-7, reversing the split in LoadSetting; the line above does the same for
        ' the SP1 release point.
        gaudtSetting(mintNo).dblSP1AtackPoint = CDbl(CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value))
        gaudtSetting(mintNo).dblSP2ReleasePoint = CDbl(CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value))
        gaudtSetting(mintNo).dblSP2AtackPoint = CDbl(CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value))

        'Name
        gaudtSetting(mintNo).strName = txtName.Text

        'Analog
        Select Case cboAnalog.SelectedIndex
            ' Reverses the LoadSetting mapping: position 0 stores 3 and any other position stores
            ' 2.
            Case 0
                gaudtSetting(mintNo).bytAnalog = 3
            Case 1
                gaudtSetting(mintNo).bytAnalog = 2
            Case Else
                gaudtSetting(mintNo).bytAnalog = 2
        End Select

        ' The list position is stored directly, as is the discharge trigger below.
        gaudtSetting(mintNo).bytMeasureControl = cboMeasureControl.SelectedIndex

        'Average Number Index
        Select Case cboAverageNumber.SelectedIndex
            ' Positions 0 to 2 store 1 to 3; no selection stores 2.
            Case 0
                gaudtSetting(mintNo).bytAverageNumberIndex = 1
            Case 1
                gaudtSetting(mintNo).bytAverageNumberIndex = 2
            Case 2
                gaudtSetting(mintNo).bytAverageNumberIndex = 3
            Case Else
                gaudtSetting(mintNo).bytAverageNumberIndex = 2
        End Select

        'Discharge Trigger
        gaudtSetting(mintNo).bytDischargeTrigger = cboDischargeTrigger.SelectedIndex
    End Sub
    Private Sub frmSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
    ''' <summary>
    ''' Within this form, gaudtSetting is written only on this path, before the dialog closes with
    ''' OK.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Call SaveSetting()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closes without calling SaveSetting, so edits, including unit conversions of the points,
        ' are discarded.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        ' Rows 0 and 1 hold SP1 and SP2; column 0 is the attack point and column 1 the release
        ' point.
        Dim aadblARPoints(2, 1) As Double

        ' Only an actual unit change converts. The current values are read before the exponent
        ' limits change, the limits are then reset for the new unit, and the converted values are
        ' loaded under the new limits. mintSelectedIndex is updated last so the next change
        ' converts from this unit.
        If mintSelectedIndex <> cboUnit.SelectedIndex Then
            Call SaveARPoints(aadblARPoints)
            Call SetARPointMinMax()
            Call ConvertARPoints(aadblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)
            Call LoadARPoints(aadblARPoints)
            mintSelectedIndex = cboUnit.SelectedIndex
        End If

    End Sub
    ''' <summary>
    ''' Reads each mantissa and exponent box pair through SaveARPoint into the caller's array.
    ''' </summary>
    Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)
        aadblARPoints(0, 0) = SaveARPoint(nudSP1AM, nudSP1AE)
        aadblARPoints(0, 1) = SaveARPoint(nudSP1RM, nudSP1RE)
        aadblARPoints(1, 0) = SaveARPoint(nudSP2AM, nudSP2AE)
        aadblARPoints(1, 1) = SaveARPoint(nudSP2RM, nudSP2RE)
    End Sub
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)
        ' Each value goes to ConvertARPoint with both units packed into one integer, the old unit
        ' in the upper 16 bits and the new one in the lower 16: old 1 to new 0 gives 65536, old 0
        ' to new 2 gives 2. The array is passed ByVal, but as a reference type its elements are
        ' still updated for the caller.
        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), ((intOldUnit And 65535) * 65536) And -65536 Or (intNewUnit And 65535))
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), ((intOldUnit And 65535) * 65536) And -65536 Or (intNewUnit And 65535))
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), ((intOldUnit And 65535) * 65536) And -65536 Or (intNewUnit And 65535))
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), ((intOldUnit And 65535) * 65536) And -65536 Or (intNewUnit And 65535))
    End Sub
    ''' <summary>
    ''' Writes each converted value back into its mantissa and exponent box pair through
    ''' LoadARPoint, after SetARPointMinMax has set the new exponent limits.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
        LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))
    End Sub
End Class
