' Shows one entry of the shared gaudtSetting array in a dialog, lets the user edit it, and writes
' it back when OK is pressed. LoadSetting must run first: it fixes which entry mintNo points at
' and fills every control, clamping stored values to the control ranges. Each set point is split
' into a mantissa control and an exponent control. When the unit changes, the points are read out,
' converted and loaded again so the pressure they stand for stays the same. SaveSetting rebuilds
' each point from its control pair, and cmdOK calls it before closing.
Option Strict Off
Option Explicit On
Public Class frmSettingTG300P
    ''' <summary>
    ''' Zero-based index into gaudtSetting of the entry being edited, set by LoadSetting and used by
    ''' every later read and write.
    ''' </summary>
    Private mintNo As Integer
    ''' <summary>
    ''' The unit index that the set-point controls currently hold, so the unit handler can tell an
    ''' actual change and knows which unit to convert from.
    ''' </summary>
    Private mintSelectedIndex As Integer

    ''' <summary>
    ''' Fills the controls from gaudtSetting(intNo); out-of-range stored values fall back to fixed
    ''' defaults instead of raising errors.
    ''' </summary>
    Public Sub LoadSetting(ByVal intNo As Integer)
        mintNo = intNo

        Dim strTitle As String
        ' The index is zero-based, so entry 0 shows as No.1.
        strTitle = "ToughGauge 300P Setting No." & CStr(mintNo + 1)
        Me.Text = strTitle
        Me.lblTitle.Text = CStr(mintNo + 1)

        ' The sensor choice can only be edited when the entry's emission flag is off.
        If Not gaudtSetting(mintNo).blnIsEmission Then
            Me.cboSensor.Enabled = True
        Else
            Me.cboSensor.Enabled = False
        End If

        Select Case gaudtSetting(mintNo).bytUnit
            Case 0 'Pa
                cboUnit.SelectedIndex = 0
            Case 1 'Torr
                cboUnit.SelectedIndex = 1
            Case 2 'Mbar
                cboUnit.SelectedIndex = 2
            Case Else 'Pa
                cboUnit.SelectedIndex = 0
        End Select

        'for toushgauge
        SetARPointMinMax()

        ' Recorded after the unit is chosen so that later unit changes compare against the unit
        ' the loaded points are expressed in.
        mintSelectedIndex = cboUnit.SelectedIndex

        Select Case gaudtSetting(mintNo).bytDegas
            Case 0
                Me.cboDegas.SelectedIndex = 0
            Case 1
                Me.cboDegas.SelectedIndex = 1
            Case Else
                Me.cboDegas.SelectedIndex = 0
        End Select

        ' Stored temperatures map to list positions; any value not listed selects position 2, the
        ' one used for 500.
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
                Me.cboToughModeTemp.SelectedIndex = 2
        End Select

        Dim strARPoint As String
        Dim aryARPoint() As String
        ' The value is written in scientific form and split at the E, e.g. 0.0015 gives 1.50E-03,
        ' then 1.50 and -03, which become mantissa 1.50 and exponent -3. Each part is clamped to
        ' its control's range. If the split does not give exactly two parts, the defaults of
        ' mantissa 1 and the lowest exponent are kept.
        strARPoint = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        aryARPoint = Split(strARPoint, "E")
        nudSP1RM.Value = 1
        nudSP1RE.Value = nudSP1RE.Minimum
        If UBound(aryARPoint) = 1 Then
            If CDec(aryARPoint(0)) > nudSP1RM.Maximum Or _
               CDec(aryARPoint(0)) < nudSP1RM.Minimum Then
                If CDec(aryARPoint(0)) > nudSP1RM.Maximum Then
                    nudSP1RM.Value = nudSP1RM.Maximum
                Else
                    nudSP1RM.Value = nudSP1RM.Minimum
                End If
            Else
                nudSP1RM.Value = CDec(aryARPoint(0))
            End If
            If CDec(aryARPoint(1)) > nudSP1RE.Maximum Or _
               CDec(aryARPoint(1)) < nudSP1RE.Minimum Then
                If CDec(aryARPoint(1)) > nudSP1RE.Maximum Then
                    nudSP1RE.Value = nudSP1RE.Maximum
                Else
                    nudSP1RE.Value = nudSP1RE.Minimum
                End If
            Else
                nudSP1RE.Value = CDec(aryARPoint(1))
            End If
        End If

        ' The same split and clamp as for the SP1 release point, applied to the SP1 attack point.
        strARPoint = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        aryARPoint = Split(strARPoint, "E")
        nudSP1AM.Value = 1
        nudSP1AE.Value = nudSP1AE.Minimum
        If UBound(aryARPoint) = 1 Then
            If CDec(aryARPoint(0)) > nudSP1AM.Maximum Or _
               CDec(aryARPoint(0)) < nudSP1AM.Minimum Then
                If CDec(aryARPoint(0)) > nudSP1AM.Maximum Then
                    nudSP1AM.Value = nudSP1AM.Maximum
                Else
                    nudSP1AM.Value = nudSP1AM.Minimum
                End If
            Else
                nudSP1AM.Value = CDec(aryARPoint(0))
            End If
            If CDec(aryARPoint(1)) > nudSP1AE.Maximum Or _
               CDec(aryARPoint(1)) < nudSP1AE.Minimum Then
                If CDec(aryARPoint(1)) > nudSP1AE.Maximum Then
                    nudSP1AE.Value = nudSP1AE.Maximum
                Else
                    nudSP1AE.Value = nudSP1AE.Minimum
                End If
            Else
                nudSP1AE.Value = CDec(aryARPoint(1))
            End If
        End If

        ' The same split and clamp, applied to the SP2 release point.
        strARPoint = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        aryARPoint = Split(strARPoint, "E")
        nudSP2RM.Value = 1
        nudSP2RE.Value = nudSP2RE.Minimum
        If UBound(aryARPoint) = 1 Then
            If CDec(aryARPoint(0)) > nudSP2RM.Maximum Or _
               CDec(aryARPoint(0)) < nudSP2RM.Minimum Then
                If CDec(aryARPoint(0)) > nudSP2RM.Maximum Then
                    nudSP2RM.Value = nudSP2RM.Maximum
                Else
                    nudSP2RM.Value = nudSP2RM.Minimum
                End If
            Else
                nudSP2RM.Value = CDec(aryARPoint(0))
            End If
            If CDec(aryARPoint(1)) > nudSP2RE.Maximum Or _
               CDec(aryARPoint(1)) < nudSP2RE.Minimum Then
                If CDec(aryARPoint(1)) > nudSP2RE.Maximum Then
                    nudSP2RE.Value = nudSP2RE.Maximum
                Else
                    nudSP2RE.Value = nudSP2RE.Minimum
                End If
            Else
                nudSP2RE.Value = CDec(aryARPoint(1))
            End If
        End If

        ' The same split and clamp, applied to the SP2 attack point.
        strARPoint = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        aryARPoint = Split(strARPoint, "E")
        nudSP2AM.Value = 1
        nudSP2AE.Value = nudSP2AE.Minimum
        If UBound(aryARPoint) = 1 Then
            If CDec(aryARPoint(0)) > nudSP2AM.Maximum Or _
               CDec(aryARPoint(0)) < nudSP2AM.Minimum Then
                If CDec(aryARPoint(0)) > nudSP2AM.Maximum Then
                    nudSP2AM.Value = nudSP2AM.Maximum
                Else
                    nudSP2AM.Value = nudSP2AM.Minimum
                End If
            Else
                nudSP2AM.Value = CDec(aryARPoint(0))
            End If
            If CDec(aryARPoint(1)) > nudSP2AE.Maximum Or _
               CDec(aryARPoint(1)) < nudSP2AE.Minimum Then
                If CDec(aryARPoint(1)) > nudSP2AE.Maximum Then
                    nudSP2AE.Value = nudSP2AE.Maximum
                Else
                    nudSP2AE.Value = nudSP2AE.Minimum
                End If
            Else
                nudSP2AE.Value = CDec(aryARPoint(1))
            End If
        End If

        ' Keeps the values as shown after clamping, rebuilt from the control pairs; e.g. mantissa
        ' 2.5 and exponent 3 give the text 2.5E3 and so 2500. ConvertARPoints keeps these copies
        ' in the current unit.
        gaudtSetting(mintNo).dbloldSP1ReleasePoint = CDbl(CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value))
        gaudtSetting(mintNo).dbloldSP1AtackPoint = CDbl(CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value))
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = CDbl(CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value))
        gaudtSetting(mintNo).dbloldSP2AtackPoint = CDbl(CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value))

        ' Gas codes 0 to 3 select the same list position; any other code falls back to position 3,
        ' which enables the ion and Pirani inputs.
        Select Case gaudtSetting(mintNo).bytGas
            Case 0, 1, 2, 3
                Me.cboGAS.SelectedIndex = gaudtSetting(mintNo).bytGas
            Case Else
                Me.cboGAS.SelectedIndex = 3
        End Select
        ' A stored factor outside the control's range would raise an error when assigned, so 0.01
        ' is used instead.
        If CDec(gaudtSetting(mintNo).dblIon) >= Me.nudIon.Minimum And CDec(gaudtSetting(mintNo).dblIon) <= Me.nudIon.Maximum Then
            nudIon.Value = CDec(gaudtSetting(mintNo).dblIon)
        Else
            nudIon.Value = CDec(0.01)
        End If
        If CDec(gaudtSetting(mintNo).dblPirani) >= Me.nudPirani.Minimum And CDec(gaudtSetting(mintNo).dblPirani) <= Me.nudPirani.Maximum Then
            nudPirani.Value = CDec(gaudtSetting(mintNo).dblPirani)
        Else
            nudPirani.Value = CDec(0.01)
        End If

        txtName.Text = gaudtSetting(mintNo).strName

        Select Case gaudtSetting(mintNo).shtEmission
            Case 0
                Me.cboEmission.SelectedIndex = 0
            Case 1
                Me.cboEmission.SelectedIndex = 1
            Case Else
                Me.cboEmission.SelectedIndex = 0
        End Select

        ' Codes 2 and 3 both select position 2, so a stored 3 is saved back as 2 by SaveSetting.
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 0
                Me.cboAnalog.SelectedIndex = 0
            Case 1
                Me.cboAnalog.SelectedIndex = 1
            Case 2
                Me.cboAnalog.SelectedIndex = 2
            Case 3
                Me.cboAnalog.SelectedIndex = 2
            Case Else
                Me.cboAnalog.SelectedIndex = 2
        End Select

        Select Case gaudtSetting(mintNo).bytSensor
            Case 0
                Me.cboSensor.SelectedIndex = 0
            Case 1
                Me.cboSensor.SelectedIndex = 1
            Case Else
                Me.cboSensor.SelectedIndex = 0
        End Select

        '20110713
        Select Case gaudtSetting(mintNo).bytMeasureControl
            Case 0
                Me.cboMeasureControl.SelectedIndex = 0
            Case 1
                Me.cboMeasureControl.SelectedIndex = 1
            Case Else
                Me.cboMeasureControl.SelectedIndex = 0
        End Select

        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            Case 0, 1, 2, 3, 4
                Me.cboAverageNumber.SelectedIndex = gaudtSetting(mintNo).bytAverageNumberIndex
            Case Else
                Me.cboAverageNumber.SelectedIndex = 0
        End Select

        ' A user average count outside 1 to 500 is replaced by 50.
        If gaudtSetting(mintNo).shtAverageNumberUser >= 1 And gaudtSetting(mintNo).shtAverageNumberUser <= 500 Then
            nudAverageNumber.Value = CDec(gaudtSetting(mintNo).shtAverageNumberUser)
        Else
            nudAverageNumber.Value = CDec(50)
        End If

        'bps
        Select Case gaudtSetting(mintNo).intBaudRate
            Case 38400
                Me.cboBps.SelectedIndex = 0
            Case 19200
                Me.cboBps.SelectedIndex = 1
            Case 9600
                Me.cboBps.SelectedIndex = 2
            Case Else
                Me.cboBps.SelectedIndex = 0
        End Select

    End Sub

    ''' <summary>
    ''' Sets the exponent ranges of all three set points from the unit list position: 0 allows -1 to
    ''' 4, 1 allows -4 to 2 and 2 allows -3 to 2. Any other position leaves the ranges as they were.
    ''' Narrowing a range clamps any exponent already outside it.
    ''' </summary>
    Private Sub SetARPointMinMax()
        Select Case cboUnit.SelectedIndex
            Case 0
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
            Case 1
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
            Case 2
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
    ''' Copies the controls back into gaudtSetting(mintNo). The unit, gas, degas, measure control
    ''' and average choice are stored as list positions.
    ''' </summary>
    Public Sub SaveSetting()
        gaudtSetting(mintNo).bytUnit = CByte(Me.cboUnit.SelectedIndex)

        ' The temperature is parsed from the shown text rather than from the list position; text
        ' that is not numeric is stored as 0.
        If Not IsNumeric(Me.cboToughModeTemp.Text) Then
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            gaudtSetting(mintNo).shtToughModeTemp = CShort(Me.cboToughModeTemp.Text)
        End If

        'for tougu gauge not need save
        gaudtSetting(mintNo).bytDegas = CByte(Me.cboDegas.SelectedIndex)

        ' Each point is built as text such as 2.5E3, which Option Strict Off converts implicitly
        ' to the Double 2500.
        gaudtSetting(mintNo).dblSP1ReleasePoint = nudSP1RM.Value & "E" & nudSP1RE.Value
        gaudtSetting(mintNo).dblSP1AtackPoint = nudSP1AM.Value & "E" & nudSP1AE.Value
        gaudtSetting(mintNo).dblSP2ReleasePoint = nudSP2RM.Value & "E" & nudSP2RE.Value
        gaudtSetting(mintNo).dblSP2AtackPoint = nudSP2AM.Value & "E" & nudSP2AE.Value
        gaudtSetting(mintNo).bytGas = CByte(Me.cboGAS.SelectedIndex)
        gaudtSetting(mintNo).dblIon = nudIon.Value
        gaudtSetting(mintNo).dblPirani = nudPirani.Value

        gaudtSetting(mintNo).strName = Me.txtName.Text
        'for touhgauge 300P unit emission always ON
        Select Case cboAnalog.SelectedIndex
            Case 0 '仮数
                gaudtSetting(mintNo).bytAnalog = 0
            Case 1 '指数
                gaudtSetting(mintNo).bytAnalog = 1
            Case 2 '対数
                gaudtSetting(mintNo).bytAnalog = 2
            Case Else
                gaudtSetting(mintNo).bytAnalog = 2
        End Select
        gaudtSetting(mintNo).bytMeasureControl = CByte(Me.cboMeasureControl.SelectedIndex)
        gaudtSetting(mintNo).bytAverageNumberIndex = CByte(Me.cboAverageNumber.SelectedIndex)
        gaudtSetting(mintNo).shtAverageNumberUser = nudAverageNumber.Value

        'baudRate
        gaudtSetting(mintNo).intBaudRate = CInt(Me.cboBps.Text)

    End Sub

    Private Sub frmSetting_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Writes the controls back before closing with OK; Cancel closes without calling SaveSetting.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        SaveSetting()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub


    'for ToughGauge 300P only
    Private Sub cboUnit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        ' Rows 0 to 2 hold SP1 to SP3; column 0 holds the attack point and column 1 the release
        ' point.
        Dim aadblARPoints(2, 1) As Double '0 SP1 ,1 SP2 ,2 SP3, 0 attack, 1 release

        ' Assigning the same index again fires this event without a real change, and the check
        ' skips the conversion in that case.
        If mintSelectedIndex <> cboUnit.SelectedIndex Then
            '単位が変わっているので新しい単位では読み込めないセットポイントを
            '先に読み込んでおく必要がある。保存会場にて新しい単位に対応した設定に
            '裏的に変換する。

            SaveARPoints(aadblARPoints)
            'check nudMin and nudMax
            SetARPointMinMax()
            ' The old unit is still in mintSelectedIndex here, so it is updated only after
            ' conversion and reload.
            ConvertARPoints(aadblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)
            LoadARPoints(aadblARPoints)

            mintSelectedIndex = cboUnit.SelectedIndex
        End If

    End Sub

    ''' <summary>
    ''' Reads each mantissa and exponent pair into the array before the exponent limits change, so
    ''' no value is lost to clamping.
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
    ''' The array is a reference, so writes to its elements reach the caller even though it is
    ''' passed ByVal. The second argument packs the old unit into the high 16 bits and the new one
    ''' into the low 16 bits; e.g. old 1 and new 0 give 65536, and old 0 and new 2 give 2. The
    ''' stored old copies are converted too, so they stay in the same unit as the controls.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)
        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 0) = ConvertARPoint(aadblARPoints(2, 0), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        aadblARPoints(2, 1) = ConvertARPoint(aadblARPoints(2, 1), ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)

        gaudtSetting(mintNo).dbloldSP1ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1ReleasePoint, ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP1AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP1AtackPoint, ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2ReleasePoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2ReleasePoint, ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
        gaudtSetting(mintNo).dbloldSP2AtackPoint = ConvertARPoint(gaudtSetting(mintNo).dbloldSP2AtackPoint, ((intOldUnit And &HFFFF) * 65536) And &HFFFF0000 Or intNewUnit And &HFFFF)
    End Sub

    ''' <summary>
    ''' Writes the converted points back into the controls, which by now carry the exponent ranges
    ''' of the new unit.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
        LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))
        LoadARPoint(nudSP3AM, nudSP3AE, aadblARPoints(2, 0))
        LoadARPoint(nudSP3RM, nudSP3RE, aadblARPoints(2, 1))

    End Sub

    ''' <summary>
    ''' Only position 3 allows editing the ion and Pirani factors; LoadSetting maps unknown gas
    ''' codes to that position.
    ''' </summary>
    Private Sub cboGAS_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboGAS.SelectedIndexChanged
        'gas
        If Me.cboGAS.SelectedIndex = 3 Then 'USER
            nudIon.Enabled = True
            nudPirani.Enabled = True
        Else
            nudIon.Enabled = False
            nudPirani.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only position 4 allows editing the user average count.
    ''' </summary>
    Private Sub cboAverageNumber_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboAverageNumber.SelectedIndexChanged
        'average number
        If Me.cboAverageNumber.SelectedIndex = 4 Then 'USER
            nudAverageNumber.Enabled = True
        Else
            nudAverageNumber.Enabled = False
        End If

    End Sub

    Private Sub tbUserSensitivity_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
End Class
