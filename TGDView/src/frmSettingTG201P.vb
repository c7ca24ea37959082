''' <summary>
''' Edits one entry of the shared gaudtSetting array for a ToughGauge 201P. LoadSetting selects the
''' entry through mintNo and copies its fields into the controls, replacing out-of-range values with
''' defaults. SaveSetting, run from OK, writes the controls back to that same entry. Each set point
''' is shown as a mantissa control and an exponent control. When the unit changes,
''' cboUnit_SelectedIndexChanged reads those pairs, resets the exponent ranges, converts the values
''' from the old unit to the new one and writes them back.
''' </summary>
Public Class frmSettingTG201P

    ''' <summary>
    ''' Zero-based index of the gaudtSetting entry being edited, shown to the user as mintNo + 1.
    ''' SaveSetting writes to whatever entry the last LoadSetting call chose.
    ''' </summary>
    Private mintNo As Integer
    ''' <summary>
    ''' Unit index that the set point controls currently hold their values in. The unit-change
    ''' handler uses it to detect a real change and as the source unit for conversion.
    ''' </summary>
    Private mintSelectedIndex As Integer

    Public Sub LoadSetting(ByVal intNo As Integer)
        Dim strSplitDblPoint() As String
        Dim strSp1Atack As String
        Dim strSP2Atack As String
        Dim strSp1Release As String
        Dim strSp2Release As String
        Dim nValue As Integer

        mintNo = intNo
        Text = "ToughGauge 201P Setting No." & CStr(mintNo + 1)
        lblTitle.Text = CStr(mintNo + 1)

        ' The sensor choice is locked while the entry's emission flag is set.
        If gaudtSetting(mintNo).blnIsEmission = False Then
            cboSensor.Enabled = True
        Else
            cboSensor.Enabled = False
        End If

        'UNIT
        Select Case gaudtSetting(mintNo).bytUnit
            ' Codes 0 to 2 map straight to the list index, and any other stored code falls back to
            ' index 0.
            Case 0
                cboUnit.SelectedIndex = 0
            Case 1
                cboUnit.SelectedIndex = 1
            Case 2
                cboUnit.SelectedIndex = 2
            Case Else
                cboUnit.SelectedIndex = 0
        End Select
        
        ' Must run after cboUnit is set and before the exponents below are clamped, because the
        ' clamping reads each exponent control's Minimum and Maximum. Under Torr, for example, the
        ' exponent range is -4 to 2.
        Call SetARPointMinMax()

        'Temporary Update
        mintSelectedIndex = cboUnit.SelectedIndex

        'Degas
        Select Case gaudtSetting(mintNo).bytDegas
            Case 0
                cboDegas.SelectedIndex = 0
            Case 1
                cboDegas.SelectedIndex = 1
            Case Else
                cboDegas.SelectedIndex = 0
        End Select

        ' The temperature itself is stored, not an index; the list order is 0, 300, 500, 700 and
        ' 900, and an unknown value shows 500. SaveSetting parses cboToughModeTemp.Text back, so
        ' it relies on the list text.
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


        ' The "0.00E+00" format gives a two-decimal mantissa and a signed two-digit exponent. For
        ' example, 0.0025 becomes "2.50E-03", and splitting on "E" gives "2.50" and "-03" for the
        ' two controls.
        strSp1Release = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        
        'No.0 Release  
        strSplitDblPoint = Split(strSp1Release, "E")

        'Initialize
        nudSP1RM.Value = CDec(1)
        ' These defaults (mantissa 1, lowest exponent) remain only if the formatted text does not
        ' split into exactly two parts.
        nudSP1RE.Value = nudSP1RE.Minimum
      
        If UBound(strSplitDblPoint) = 1 Then
            ' Out-of-range parts are clamped rather than rejected, and each part is clamped on its
            ' own. Under Torr (exponent maximum 2), 3.00E+05 therefore loads as 3.00E+02.
            If CDec(strSplitDblPoint(0)) > nudSP1RM.Maximum Or CDec(strSplitDblPoint(0)) < nudSP1RM.Minimum Then
                If CDec(strSplitDblPoint(0)) > nudSP1RM.Maximum Then
                    nudSP1RM.Value = nudSP1RM.Maximum
                Else
                    nudSP1RM.Value = nudSP1RM.Minimum
                End If

            Else
                nudSP1RM.Value = CDec(strSplitDblPoint(0))
            End If

            If CDec(strSplitDblPoint(1)) > nudSP1RE.Maximum Or CDec(strSplitDblPoint(1)) < nudSP1RE.Minimum Then
                If CDec(strSplitDblPoint(1)) > nudSP1RE.Maximum Then
                    nudSP1RE.Value = nudSP1RE.Maximum
                Else
                    nudSP1RE.Value = nudSP1RE.Minimum
                End If
            Else
                nudSP1RE.Value = CDec(strSplitDblPoint(1))
            End If

        End If

        'No.0 Atack
        strSp1Atack = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")

        ' The attack point and the SP2 points below go through the same format, split and clamp as
        ' the SP1 release point.
        strSplitDblPoint = Split(strSp1Atack, "E")

        'Initialize
        nudSP1AM.Value = CDec(1)
        nudSP1AE.Value = nudSP1AE.Minimum

        If UBound(strSplitDblPoint) = 1 Then
            If CDec(strSplitDblPoint(0)) > nudSP1AM.Maximum Or CDec(strSplitDblPoint(0)) < nudSP1AM.Minimum Then
                If CDec(strSplitDblPoint(0)) > nudSP1AM.Maximum Then
                    nudSP1AM.Value = nudSP1AM.Maximum
                Else
                    nudSP1AM.Value = nudSP1AM.Minimum
                End If
            Else
                nudSP1AM.Value = CDec(strSplitDblPoint(0))
            End If

            If CDec(strSplitDblPoint(1)) > nudSP1AE.Maximum Or CDec(strSplitDblPoint(1)) < nudSP1AE.Minimum Then
                If CDec(strSplitDblPoint(1)) > nudSP1AE.Maximum Then
                    nudSP1AE.Value = nudSP1AE.Maximum
                Else
                    nudSP1AE.Value = nudSP1AE.Minimum
                End If
            Else
                nudSP1AE.Value = CDec(strSplitDblPoint(1))
            End If
        End If

        'No.1 Release  
        strSp2Release = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")

        'No.1 Release  
        strSplitDblPoint = Split(strSp2Release, "E")

        'Initialize
        nudSP2RM.Value = CDec(1)
        nudSP2RE.Value = nudSP2RE.Minimum

        If UBound(strSplitDblPoint) = 1 Then
            If CDec(strSplitDblPoint(0)) > nudSP2RM.Maximum Or CDec(strSplitDblPoint(0)) < nudSP2RM.Minimum Then
                If CDec(strSplitDblPoint(0)) > nudSP2RM.Maximum Then
                    nudSP2RM.Value = nudSP2RM.Maximum
                Else
                    nudSP2RM.Value = nudSP2RM.Minimum
                End If
            Else
                nudSP2RM.Value = CDec(strSplitDblPoint(0))
            End If

            If CDec(strSplitDblPoint(1)) > nudSP2RE.Maximum Or CDec(strSplitDblPoint(1)) < nudSP2RE.Minimum Then
                If CDec(strSplitDblPoint(1)) > nudSP2RE.Maximum Then
                    nudSP2RE.Value = nudSP2RE.Maximum
                Else
                    nudSP2RE.Value = nudSP2RE.Minimum
                End If
            Else
                nudSP2RE.Value = CDec(strSplitDblPoint(1))
            End If
        End If

        'No.1 Atack
        strSp2Atack = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")

        strSplitDblPoint = Split(strSp2Atack, "E")

        'Initialize
        nudSP2AM.Value = CDec(1)
        nudSP2AE.Value = nudSP2AE.Minimum

        If UBound(strSplitDblPoint) = 1 Then
            If CDec(strSplitDblPoint(0)) > nudSP2AM.Maximum Or CDec(strSplitDblPoint(0)) < nudSP2AM.Minimum Then
                If CDec(strSplitDblPoint(0)) > nudSP2AM.Maximum Then
                    nudSP2AM.Value = nudSP2AM.Maximum
                Else
                    nudSP2AM.Value = nudSP2AM.Minimum
                End If
            Else
                nudSP2AM.Value = CDec(strSplitDblPoint(0))
            End If

            If CDec(strSplitDblPoint(1)) > nudSP2AE.Maximum Or CDec(strSplitDblPoint(1)) < nudSP2AE.Minimum Then
                If CDec(strSplitDblPoint(1)) > nudSP2AE.Maximum Then
                    nudSP2AE.Value = nudSP2AE.Maximum
                Else
                    nudSP2AE.Value = nudSP2AE.Minimum
                End If
            Else
                nudSP2AE.Value = CDec(strSplitDblPoint(1))
            End If
        End If

        'For Temporary Save
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = CDbl(CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value))
        ' Like the SP1 release copy before it, these dbloldSP* copies are rebuilt from the clamped
        ' controls, not copied from the stored values, so they match what the form shows.
        ' ConvertARPoints later keeps them in the current unit.
        gaudtSetting(mintNo).dbloldSP1AtackPoint = CDbl(CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value))
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = CDbl(CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value))
        gaudtSetting(mintNo).dbloldSP2AtackPoint = CDbl(CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value))

        'Gass
        Select Case gaudtSetting(mintNo).bytGas
            ' Gas codes 0 to 3 map straight to the list index. Any other code selects 3, which is
            ' the choice that enables the Ion and Pirani controls in cboGAS_SelectedIndexChanged.
            Case 0, 1, 2, 3
                cboGAS.SelectedIndex = gaudtSetting(mintNo).bytGas
            Case Else
                cboGAS.SelectedIndex = 3
        End Select

        'ION
        If CDec(gaudtSetting(mintNo).dblIon) >= nudIon.Minimum And CDec(gaudtSetting(mintNo).dblIon) <= nudIon.Maximum Then
            nudIon.Value = CDec(gaudtSetting(mintNo).dblIon)
        Else
            ' New Decimal(1, 0, 0, False, 2) is 1 with a scale of 2, that is 0.01, and is used
            ' whenever the stored value lies outside the control's range.
            nudIon.Value = New Decimal(1, 0, 0, False, 2)
        End If

        'PIRANI
        If CDec(gaudtSetting(mintNo).dblPirani) >= nudPirani.Minimum And CDec(gaudtSetting(mintNo).dblPirani) <= nudPirani.Maximum Then
            nudPirani.Value = CDec(gaudtSetting(mintNo).dblPirani)
        Else
            ' Same 0.01 fallback as for Ion.
            nudPirani.Value = New Decimal(1, 0, 0, False, 2)
        End If

        'Name
        txtName.Text = gaudtSetting(mintNo).strName

        'Emission
        Select Case gaudtSetting(mintNo).shtEmission
            Case 0
                cboEmission.SelectedIndex = 0
            Case 1
                cboEmission.SelectedIndex = 1
            Case Else
                cboEmission.SelectedIndex = 0
        End Select

        ' Stored codes 2 and 3, and any unknown code, all show index 2. Because SaveSetting writes
        ' index 2 back as 2, a stored 3 becomes 2 after OK.
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 0
                cboAnalog.SelectedIndex = 0
            Case 1
                cboAnalog.SelectedIndex = 1
            Case 2
                cboAnalog.SelectedIndex = 2
            Case 3
                cboAnalog.SelectedIndex = 2
            Case Else
                cboAnalog.SelectedIndex = 2
        End Select

        'SensorType
        Select Case gaudtSetting(mintNo).bytSensor
            Case 0
                cboSensor.SelectedIndex = 0
            Case 1
                cboSensor.SelectedIndex = 1
            Case Else
                cboSensor.SelectedIndex = 0
        End Select

        'Measurement Control
        Select Case gaudtSetting(mintNo).bytMeasureControl
            Case 0
                cboMeasureControl.SelectedIndex = 0
            Case 1
                cboMeasureControl.SelectedIndex = 1
            Case Else
                cboMeasureControl.SelectedIndex = 0
        End Select

        'Average Number
        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            ' Indexes 0 to 4 map directly. Index 4 is the one that enables the user count in
            ' cboAverageNumber_SelectedIndexChanged.
            Case 0, 1, 2, 3, 4
                cboAverageNumber.SelectedIndex = gaudtSetting(mintNo).bytAverageNumberIndex
            Case Else
                cboAverageNumber.SelectedIndex = 0
        End Select

        'Average USER
        nValue = gaudtSetting(mintNo).shtAverageNumberUser
        ' A user count is accepted only between 1 and 500, and anything else loads as 50.
        If nValue >= 1 AndAlso nValue <= 500 Then
            nudAverageNumber.Value = gaudtSetting(mintNo).shtAverageNumberUser
        Else
            nudAverageNumber.Value = 50
        End If


        'BPS
        nValue = gaudtSetting(mintNo).intBaudRate
        ' The list order is 38400, 19200, 9600, and unknown rates show 38400. SaveSetting reads
        ' cboBps.Text back with CInt, so the list text must be the plain rate numbers.
        If nValue = 38400 Then
            cboBps.SelectedIndex = 0
        ElseIf nValue = 19200 Then
            cboBps.SelectedIndex = 1
        ElseIf nValue = 9600 Then
            cboBps.SelectedIndex = 2
        Else
            cboBps.SelectedIndex = 0
        End If
      

    End Sub

    ''' <summary>
    ''' Sets the exponent range for the attack and release controls of all three set points from the
    ''' unit index: Pa -1 to 4, Torr -4 to 2, mbar -3 to 2. Any other index leaves the ranges as
    ''' they are. Narrowing a NumericUpDown range pulls its current Value inside the range, which is
    ''' why callers read or load values around this call in a set order.
    ''' </summary>
    Private Sub SetARPointMinMax()
        Select Case cboUnit.SelectedIndex
            Case 0 'Pa
                nudSP1AE.Maximum = 4
                nudSP1AE.Minimum = -1
                nudSP1RE.Maximum = 4
                nudSP1RE.Minimum = -1
                nudSP2AE.Maximum = 4
                nudSP2AE.Minimum = -1
                nudSP2RE.Maximum = 4
                nudSP2RE.Minimum = -1
                nudSP3AE.Maximum = 4
                nudSP3AE.Minimum = -1
                nudSP3RE.Maximum = 4
                nudSP3RE.Minimum = -1
            Case 1 'Torr
                nudSP1AE.Maximum = 2
                nudSP1AE.Minimum = -4
                nudSP1RE.Maximum = 2
                nudSP1RE.Minimum = -4
                nudSP2AE.Maximum = 2
                nudSP2AE.Minimum = -4
                nudSP2RE.Maximum = 2
                nudSP2RE.Minimum = -4
                nudSP3AE.Maximum = 2
                nudSP3AE.Minimum = -4
                nudSP3RE.Maximum = 2
                nudSP3RE.Minimum = -4
            Case 2 'mbar
                nudSP1AE.Maximum = 2
                nudSP1AE.Minimum = -3
                nudSP1RE.Maximum = 2
                nudSP1RE.Minimum = -3
                nudSP2AE.Maximum = 2
                nudSP2AE.Minimum = -3
                nudSP2RE.Maximum = 2
                nudSP2RE.Minimum = -3
                nudSP3AE.Maximum = 2
                nudSP3AE.Minimum = -3
                nudSP3RE.Maximum = 2
                nudSP3RE.Minimum = -3
        End Select
    End Sub

    ''' <summary>
    ''' Copies the controls back into the entry chosen by LoadSetting. Most combo boxes store their
    ''' SelectedIndex directly as the code, mirroring the index mapping in LoadSetting.
    ''' </summary>
    Public Sub SaveSetting()

        'UNIT
        gaudtSetting(mintNo).bytUnit = cboUnit.SelectedIndex

        'TOUGH MODE
        If IsNumeric(cboToughModeTemp.Text) = False Then
            ' Non-numeric list text stores 0, which LoadSetting maps back to index 0.
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            gaudtSetting(mintNo).shtToughModeTemp = CShort(cboToughModeTemp.Text)
        End If

        gaudtSetting(mintNo).bytDegas = cboDegas.SelectedIndex

        '--- ARPOINT ---
        gaudtSetting(mintNo).dblSP1ReleasePoint = CDbl(CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value))
        ' Each point is rebuilt as text and parsed. For example, a mantissa of 2.5 and an exponent
        ' of -3 give "2.5E-3", which is 0.0025.
        gaudtSetting(mintNo).dblSP1AtackPoint = CDbl(CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value))
        gaudtSetting(mintNo).dblSP2ReleasePoint = CDbl(CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value))
        gaudtSetting(mintNo).dblSP2AtackPoint = CDbl(CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value))


        'GAS
        gaudtSetting(mintNo).bytGas = cboGAS.SelectedIndex

        'ION
        gaudtSetting(mintNo).dblIon = nudIon.Value

        'PIRANI
        gaudtSetting(mintNo).dblPirani = nudPirani.Value

        'NAME
        gaudtSetting(mintNo).strName = txtName.Text

        'Analog 
        Select Case cboAnalog.SelectedIndex
            Case 0
                gaudtSetting(mintNo).bytAnalog = 0
            Case 1
                gaudtSetting(mintNo).bytAnalog = 1
            Case 2
                gaudtSetting(mintNo).bytAnalog = 2
            Case Else
                gaudtSetting(mintNo).bytAnalog = 2
        End Select

        'MEASURE CONTROL
        gaudtSetting(mintNo).bytMeasureControl = cboMeasureControl.SelectedIndex
        gaudtSetting(mintNo).bytAverageNumberIndex = cboAverageNumber.SelectedIndex
        ' The decimal control value is narrowed into the short field. LoadSetting accepts only 1
        ' to 500 on the way back in.
        gaudtSetting(mintNo).shtAverageNumberUser = nudAverageNumber.Value

        'BPS
        gaudtSetting(mintNo).intBaudRate = CInt(cboBps.Text)

    End Sub

    Private Sub frmSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' The entry is saved before DialogResult is set, so a caller that reads gaudtSetting after
        ' an OK result sees the new values.
        Call SaveSetting()

        DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Cancel writes nothing back, but any unit change made on the form has already converted
        ' the entry's dbloldSP* copies.
        DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged

        ' One row per set point (1 to 3); column 0 holds the attack value and column 1 the release
        ' value.
        Dim adblARPoints(2, 1) As Double

        ' Skips the work when the index has not really changed, such as when LoadSetting selects
        ' the unit already remembered in mintSelectedIndex.
        If mintSelectedIndex <> cboUnit.SelectedIndex Then

            ' The values must be read before SetARPointMinMax narrows the ranges. Otherwise a Torr
            ' exponent of -4 would already be pulled to -3 by the mbar range before it is
            ' converted.
            Call SaveARPoints(adblARPoints)

            Call SetARPointMinMax()

            ' Conversion runs after the new ranges are set, and loading then places the converted
            ' values into controls limited to the new unit's ranges.
            Call ConvertARPoints(adblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)

            Call LoadARPoints(adblARPoints)

            ' Updated last so that the next change converts from this unit.
            mintSelectedIndex = cboUnit.SelectedIndex

        End If

    End Sub

    ''' <summary>
    ''' Fills the rows in set point order, taking column 0 from each attack mantissa/exponent pair
    ''' and column 1 from each release pair.
    ''' </summary>
    Private Sub SaveARPoints(ByRef aadblARPoints As Double(,))

        aadblARPoints(0, 0) = SaveARPoint(nudSP1AM, nudSP1AE)
        aadblARPoints(0, 1) = SaveARPoint(nudSP1RM, nudSP1RE)
        aadblARPoints(1, 0) = SaveARPoint(nudSP2AM, nudSP2AE)
        aadblARPoints(1, 1) = SaveARPoint(nudSP2RM, nudSP2RE)
        aadblARPoints(2, 0) = SaveARPoint(nudSP3AM, nudSP3AE)
        aadblARPoints(2, 1) = SaveARPoint(nudSP3RM, nudSP3RE)

    End Sub

    ''' <summary>
    ''' The second argument packs the old unit into the high 16 bits and the new unit into the low
    ''' 16 bits. For example, Pa to Torr gives &amp;H00000001, and mbar to Pa gives &amp;H00020000.
    ''' The array is passed ByVal, but because arrays are reference types, the writes reach the
    ''' caller's array. The entry's dbloldSP* copies are converted too, so they stay in the
    ''' displayed unit.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints As Double(,), ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)

        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))
        aadblARPoints(2, 0) = ConvertARPoint(aadblARPoints(2, 0), (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))
        aadblARPoints(2, 1) = ConvertARPoint(aadblARPoints(2, 1), (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))

        gaudtSetting(mintNo).dbloldSP1ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1ReleasePoint, (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))
        gaudtSetting(mintNo).dbloldSP1AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1AtackPoint, (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2ReleasePoint, (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))
        gaudtSetting(mintNo).dbloldSP2AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2AtackPoint, (((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000) Or (intNewUnit And &HFFFF))

    End Sub

    Private Sub LoadARPoints(ByRef aadblARPoints As Double(,))

        LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))
        LoadARPoint(nudSP3AM, nudSP3AE, aadblARPoints(2, 0))
        LoadARPoint(nudSP3RM, nudSP3RE, aadblARPoints(2, 1))

    End Sub

    ''' <summary>
    ''' Only gas index 3 lets the Ion and Pirani values be edited. For other gases the values are
    ''' kept but locked.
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
    ''' The user-defined average count can be edited only while index 4 is selected.
    ''' </summary>
    Private Sub cboAverageNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAverageNumber.SelectedIndexChanged

        If cboAverageNumber.SelectedIndex = 4 Then
            nudAverageNumber.Enabled = True
        Else
            nudAverageNumber.Enabled = False
        End If

    End Sub

    Private Sub tbUserSensitivity_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

End Class
