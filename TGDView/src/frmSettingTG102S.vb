''' <summary>
''' Edits one entry of the shared gaudtSetting array in a dialog: LoadSetting copies the entry's
''' fields into the form's controls, and SaveSetting, run only from the OK button, writes them back.
''' Each set point is shown as a mantissa control and a base-10 exponent control. The allowed
''' exponent range depends on the pressure unit, so changing the unit first reads the four set
''' points, then resets the ranges, converts the values through modPublic, and reloads them.
''' LoadSetting must be called before the dialog is shown, because it sets the index that every
''' later read and write uses.
''' </summary>
Public Class frmSettingTG102S
    ''' <summary>
    ''' Zero-based index into gaudtSetting, set by LoadSetting and reused by SaveSetting.
    ''' </summary>
    Private mintNo As Integer
    ''' <summary>
    ''' Unit index the set-point controls currently hold, used as the "from" unit when cboUnit
    ''' changes.
    ''' </summary>
    Private mintSelectedIndex As Integer
    Public Sub LoadSetting(ByVal intNo As Integer)
        Dim strARPoint() As String
        Dim strValue As String

        mintNo = intNo

        ' The index is zero-based and the user sees it one-based, so intNo 0 shows as "Setting
        ' No.1".
        Me.Text = "ToughGauge 102S Setting No." & (mintNo + 1)
        lblTitle.Text = mintNo + 1

        ' Unit codes 0 to 2 map straight to combo indexes, and any other stored byte falls back to
        ' index 0.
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
        'ARPointのMinMax値セット
        SetARPointMinMax()
        ' Setting cboUnit.SelectedIndex above raises cboUnit_SelectedIndexChanged, which compares
        ' against this field. Recording the loaded unit here makes later user changes convert from
        ' that unit, and the set points below overwrite anything that handler converted.
        mintSelectedIndex = cboUnit.SelectedIndex

        Select Case gaudtSetting(mintNo).bytDegas
            Case 0
                cboDegas.SelectedIndex = 0
            Case 1
                cboDegas.SelectedIndex = 1
            Case Else
                cboDegas.SelectedIndex = 0
        End Select

        ' Only the temperatures 0, 300, 500, 700 and 900 are recognised, and any other stored
        ' value selects index 2.
        Select Case gaudtSetting(mintNo).shtToughModeTemp
            Case 0
                cboToughModeTemp.SelectedIndex = 0 ' Disable
            Case 300
                cboToughModeTemp.SelectedIndex = 1 ' 300℃
            Case 500
                cboToughModeTemp.SelectedIndex = 2 ' 500℃
            Case 700
                cboToughModeTemp.SelectedIndex = 3 ' 700℃
            Case 900
                cboToughModeTemp.SelectedIndex = 4 ' 900℃
            Case Else
                cboToughModeTemp.SelectedIndex = 2 ' 500℃
        End Select

        ' ----- SP1RE / SP1RM -----
        strValue = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        ' The fixed format always gives a two-decimal mantissa and a signed exponent: 0.0015
        ' becomes "1.50E-03", which splits into "1.50" and "-03", and CDec turns these into 1.50
        ' and -3. The UBound check skips parsing when the text has no single "E", which leaves the
        ' defaults set just below.
        strARPoint = Split(strValue, "E")
        nudSP1RM.Value = 1              'Default Set
        nudSP1RE.Value = nudSP1RE.Minimum   'Default Set
        If UBound(strARPoint) = 1 Then
            ' ----- Inside check -----
            If CDec(strARPoint(0)) > nudSP1RM.Maximum Or CDec(strARPoint(0)) < nudSP1RM.Minimum Then
                If CDec(strARPoint(0)) > nudSP1RM.Maximum Then
                    nudSP1RM.Value = nudSP1RM.Maximum
                Else
                    nudSP1RM.Value = nudSP1RM.Minimum
                End If
            Else
                nudSP1RM.Value = CDec(strARPoint(0))
            End If

            ' The exponent is clamped to the range that SetARPointMinMax chose for the unit. For
            ' Pa that range is -7 to 1, so a stored 5E-09 is shown as 5.00 with exponent -7.
            If CDec(strARPoint(1)) > nudSP1RE.Maximum Or CDec(strARPoint(1)) < nudSP1RE.Minimum Then
                If CDec(strARPoint(1)) > nudSP1RE.Maximum Then
                    nudSP1RE.Value = nudSP1RE.Maximum
                Else
                    nudSP1RE.Value = nudSP1RE.Minimum
                End If
            Else
                nudSP1RE.Value = CDec(strARPoint(1))
            End If
        End If
        '----- SP1AE / SP1AM ---
        strValue = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        strARPoint = Split(strValue, "E")
        nudSP1AM.Value = 1              'Default Set
        nudSP1AE.Value = nudSP1AE.Minimum	'Default Set
        If UBound(strARPoint) = 1 Then
            ' ----- Inside check -----
            If CDec(strARPoint(0)) > nudSP1AM.Maximum Or CDec(strARPoint(0)) < nudSP1AM.Minimum Then
                If CDec(strARPoint(0)) > nudSP1AM.Maximum Then
                    nudSP1AM.Value = nudSP1AM.Maximum
                Else
                    nudSP1AM.Value = nudSP1AM.Minimum
                End If
            Else
                nudSP1AM.Value = CDec(strARPoint(0))
            End If
            If CDec(strARPoint(1)) > nudSP1AE.Maximum Or CDec(strARPoint(1)) < nudSP1AE.Minimum Then
                If CDec(strARPoint(1)) > nudSP1AE.Maximum Then
                    nudSP1AE.Value = nudSP1AE.Maximum
                Else
                    nudSP1AE.Value = nudSP1AE.Minimum
                End If
            Else
                nudSP1AE.Value = CDec(strARPoint(1))
            End If
        End If
        '-------------------

        ' ----- SP2RE / SP2RM -----
        strValue = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        strARPoint = Split(strValue, "E")
        nudSP2RM.Value = 1              'Default Set
        nudSP2RE.Value = nudSP2RE.Minimum   'Default Set
        If UBound(strARPoint) = 1 Then
            ' ----- Inside check -----
            If CDec(strARPoint(0)) > nudSP2RM.Maximum Or CDec(strARPoint(0)) < nudSP2RM.Minimum Then
                If CDec(strARPoint(0)) > nudSP2RM.Maximum Then
                    nudSP2RM.Value = nudSP2RM.Maximum
                Else
                    nudSP2RM.Value = nudSP2RM.Minimum
                End If
            Else
                nudSP2RM.Value = CDec(strARPoint(0))
            End If
            If CDec(strARPoint(1)) > nudSP2RE.Maximum Or CDec(strARPoint(1)) < nudSP2RE.Minimum Then
                If CDec(strARPoint(1)) > nudSP2RE.Maximum Then
                    nudSP2RE.Value = nudSP2RE.Maximum
                Else
                    nudSP2RE.Value = nudSP2RE.Minimum
                End If
            Else
                nudSP2RE.Value = CDec(strARPoint(1))
            End If
        End If
        '----- SP2AE / SP2AM ---
        strValue = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        strARPoint = Split(strValue, "E")
        nudSP2AM.Value = 1              'Default Set
        nudSP2AE.Value = nudSP2AE.Minimum   'Default Set
        If UBound(strARPoint) = 1 Then
            ' ----- Inside check -----
            If CDec(strARPoint(0)) > nudSP2AM.Maximum Or CDec(strARPoint(0)) < nudSP2AM.Minimum Then
                If CDec(strARPoint(0)) > nudSP2AM.Maximum Then
                    nudSP2AM.Value = nudSP2AM.Maximum
                Else
                    nudSP2AM.Value = nudSP2AM.Minimum
                End If
            Else
                nudSP2AM.Value = CDec(strARPoint(0))
            End If
            If CDec(strARPoint(1)) > nudSP2AE.Maximum Or CDec(strARPoint(1)) < nudSP2AE.Minimum Then
                If CDec(strARPoint(1)) > nudSP2AE.Maximum Then
                    nudSP2AE.Value = nudSP2AE.Maximum
                Else
                    nudSP2AE.Value = nudSP2AE.Minimum
                End If
            Else
                nudSP2AE.Value = CDec(strARPoint(1))
            End If
        End If
        '-------------------

        Select Case gaudtSetting(mintNo).bytGas
            ' Gas codes 0 to 3 are used directly as the combo index, and anything else becomes 3.
            ' Selecting 3 raises cboGAS_SelectedIndexChanged, which enables the Ion and Pirani
            ' inputs.
            Case 0, 1, 2, 3
                cboGAS.SelectedIndex = gaudtSetting(mintNo).bytGas
            Case Else
                cboGAS.SelectedIndex = 3
        End Select

        ' Out-of-range values are replaced with 0.01 rather than clamped, unlike the set points.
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

        txtName.Text = gaudtSetting(mintNo).strName

        ' Only 28 and 5000 have their own entries, and any other stored value selects index 2.
        Select Case gaudtSetting(mintNo).shtEmission
            Case 28
                cboEmission.SelectedIndex = 0
            Case 5000
                cboEmission.SelectedIndex = 1
            Case Else
                cboEmission.SelectedIndex = 2
        End Select

        ' Only a stored 3 selects index 0, and every other value, including 0 and 1, selects index
        ' 1.
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 2
                cboAnalog.SelectedIndex = 1
            Case 3  '102Sでは存在しないがmodPrivate-PortCommのLoadSetにてDefaultが3である為
                cboAnalog.SelectedIndex = 0
            Case 0
                cboAnalog.SelectedIndex = 1
            Case 1
                cboAnalog.SelectedIndex = 1
            Case Else
                cboAnalog.SelectedIndex = 1
        End Select

        ' Indexes 0 to 3 are used directly, and anything else falls back to 0.
        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            Case 0, 1, 2, 3
                cboAverageNumber.SelectedIndex = gaudtSetting(mintNo).bytAverageNumberIndex
            Case Else
                cboAverageNumber.SelectedIndex = 0
        End Select
    End Sub
    ''' <summary>
    ''' Sets the exponent limits of all four set points for the selected unit: -7 to 1 for Pa, and
    ''' -9 to -1 for both Torr and mbar. A SelectedIndex outside 0 to 2 leaves the limits unchanged.
    ''' Changing Minimum or Maximum on a NumericUpDown pulls its Value into the new range, which is
    ''' why callers read the values first.
    ''' </summary>
    Private Sub SetARPointMinMax()
        Select Case cboUnit.SelectedIndex
            Case 0  'Pa
                nudSP1AE.Maximum = 1
                nudSP1AE.Minimum = -7
                nudSP1RE.Maximum = 1
                nudSP1RE.Minimum = -7
                nudSP2AE.Maximum = 1
                nudSP2AE.Minimum = -7
                nudSP2RE.Maximum = 1
                nudSP2RE.Minimum = -7

            Case 1  'Torr
                nudSP1AE.Maximum = -1
                nudSP1AE.Minimum = -9
                nudSP1RE.Maximum = -1
                nudSP1RE.Minimum = -9
                nudSP2AE.Maximum = -1
                nudSP2AE.Minimum = -9
                nudSP2RE.Maximum = -1
                nudSP2RE.Minimum = -9

            Case 2  'mbar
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
    ''' Writes every control back into gaudtSetting(mintNo), so it relies on LoadSetting having set
    ''' mintNo.
    ''' </summary>
    Public Sub SaveSetting()
        gaudtSetting(mintNo).bytUnit = CByte(cboUnit.SelectedIndex)
        ' The stored temperature is the number in the combo text, and a non-numeric entry stores
        ' 0, which LoadSetting maps back to index 0.
        If Not IsNumeric(cboToughModeTemp.Text) Then
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            gaudtSetting(mintNo).shtToughModeTemp = CShort(cboToughModeTemp.Text)
        End If
        gaudtSetting(mintNo).bytDegas = CByte(cboDegas.SelectedIndex)
        ' The mantissa and exponent are joined as text and parsed, so 1.5 and -3 become "1.5E-3",
        ' which is 0.0015.
        gaudtSetting(mintNo).dblSP1ReleasePoint = CDbl(nudSP1RM.Value & "E" & nudSP1RE.Value)
        gaudtSetting(mintNo).dblSP1AtackPoint = CDbl(nudSP1AM.Value & "E" & nudSP1AE.Value)
        gaudtSetting(mintNo).dblSP2ReleasePoint = CDbl(nudSP2RM.Value & "E" & nudSP2RE.Value)
        gaudtSetting(mintNo).dblSP2AtackPoint = CDbl(nudSP2AM.Value & "E" & nudSP2AE.Value)
        gaudtSetting(mintNo).bytGas = CByte(cboGAS.SelectedIndex)
        gaudtSetting(mintNo).dblIon = CDbl(nudIon.Value)
        gaudtSetting(mintNo).strName = txtName.Text
        ' Stores the combo text parsed as a Short, or 0 when the text is not numeric.
        If Not IsNumeric(cboEmission.Text) Then
            gaudtSetting(mintNo).shtEmission = 0
        Else
            gaudtSetting(mintNo).shtEmission = CShort(cboEmission.Text)
        End If

        ' Reverses the mapping in LoadSetting: index 0 stores 3, index 1 stores 2, and any other
        ' index stores 0.
        Select Case cboAnalog.SelectedIndex
            Case 0
                gaudtSetting(mintNo).bytAnalog = 3  '102Sでは存在しないがmodPrivate-PortCommのLoadSetにてDefaultが3である為
            Case 1
                gaudtSetting(mintNo).bytAnalog = 2
            Case Else
                gaudtSetting(mintNo).bytAnalog = 0
        End Select

        gaudtSetting(mintNo).bytAverageNumberIndex = CByte(cboAverageNumber.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Does nothing, because all control values come from LoadSetting.
    ''' </summary>
    Private Sub frmSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Only this path writes to gaudtSetting. Cancel closes without saving, so unit conversions
    ''' made in the dialog are discarded.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        SaveSetting()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        ' Row 0 holds SP1 and row 1 holds SP2, while column 0 is the attack point and column 1 is
        ' the release point. Row 2 is allocated but not used.
        Dim aadblARPoints(2, 1) As Double

        ' The order matters. The values are read before SetARPointMinMax because the new limits
        ' would clamp the old exponents. For example, going from Pa to Torr would pull an exponent
        ' of 0 down to -1 before it could be converted.
        If mintSelectedIndex <> cboUnit.SelectedIndex Then
            'NUDの値を保存
            SaveARPoints(aadblARPoints)
            ' ----- ARPointのMinMaxセットし直し -----
            SetARPointMinMax()
            ' ----- ARPointを変換 -----
            ConvertARPoints(aadblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)
            ' ----- NUDに再セット -----
            LoadARPoints(aadblARPoints)

            mintSelectedIndex = cboUnit.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Each helper call combines one mantissa control and one exponent control into a single
    ''' Double, filling the layout described in cboUnit_SelectedIndexChanged.
    ''' </summary>
    Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)
        aadblARPoints(0, 0) = modPublic.SaveARPoint(nudSP1AM, nudSP1AE)
        aadblARPoints(0, 1) = modPublic.SaveARPoint(nudSP1RM, nudSP1RE)
        aadblARPoints(1, 0) = modPublic.SaveARPoint(nudSP2AM, nudSP2AE)
        aadblARPoints(1, 1) = modPublic.SaveARPoint(nudSP2RM, nudSP2RE)
    End Sub

    ''' <summary>
    ''' Although the array is passed ByVal, it is a reference type, so the element assignments here
    ''' are seen by the caller. Each conversion code packs the old unit into the high 16 bits and
    ''' the new unit into the low 16 bits. For example, old 1 (Torr) and new 2 (mbar) give 65536 Or
    ''' 2 = 65538.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)
        aadblARPoints(0, 0) = modPublic.ConvertARPoint(aadblARPoints(0, 0), ((intOldUnit And 65535) * 65536 And &HFFFF0000) Or (intNewUnit And 65535))
        aadblARPoints(0, 1) = modPublic.ConvertARPoint(aadblARPoints(0, 1), ((intOldUnit And 65535) * 65536 And &HFFFF0000) Or (intNewUnit And 65535))
        aadblARPoints(1, 0) = modPublic.ConvertARPoint(aadblARPoints(1, 0), ((intOldUnit And 65535) * 65536 And &HFFFF0000) Or (intNewUnit And 65535))
        aadblARPoints(1, 1) = modPublic.ConvertARPoint(aadblARPoints(1, 1), ((intOldUnit And 65535) * 65536 And &HFFFF0000) Or (intNewUnit And 65535))
    End Sub

    ''' <summary>
    ''' Splits each converted value back into its mantissa and exponent controls. It runs after
    ''' SetARPointMinMax, so the new unit's limits already apply.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
        modPublic.LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        modPublic.LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        modPublic.LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        modPublic.LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))
    End Sub

    ''' <summary>
    ''' Index 3 is the user gas, and only for it can the Ion and Pirani values be edited. The other
    ''' gases leave both controls disabled.
    ''' </summary>
    Private Sub cboGAS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGAS.SelectedIndexChanged
        If cboGAS.SelectedIndex = 3 Then    ' USER
            '利用できるようにする
            nudIon.Enabled = True
            nudPirani.Enabled = True
        Else
            '利用できないようにする
            nudIon.Enabled = False
            nudPirani.Enabled = False
        End If
    End Sub
End Class
