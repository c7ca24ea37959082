' Lets the user adjust a selected gauge's temperature sensor, full-scale and zero-offset settings,
' and switch auto emission, by sending text commands through frmNonoView.PublicSendCommand and
' checking the replies. SetNo fills the channel list from a bit mask. Choosing a channel runs
' LoadSetting, which reads gaudtSetting for that channel and, on newer models, asks the device for
' its current pressure. The zero-offset pressure is kept in Pa in _dblPaPressure and shown as a
' mantissa and exponent pair in the selected unit; SetZeroOffsetLimit, ShowZeroOffsetValue,
' SetPaPressure and GetUnitChangeValue convert between the two forms. Behaviour and command syntax
' branch on the model constant in intTGVer, and TG301C uses its own commands.
Imports System.Globalization
Imports System.Runtime.InteropServices

Public Class frmAdjustTG102CS

    ''' <summary>
    ''' These values double as cboUnit indices: LoadSetting assigns _unit to SelectedIndex and the
    ''' unit combo handler assigns the index back, so the order Pa, Torr, mbar must match the
    ''' combo's items.
    ''' </summary>
    Private Enum UnitNo
        Pa
        Torr
        mbar
    End Enum

    ''' <summary>
    ''' Selects the direction for GetUnitChangeValue. Only conversions to or from Pa exist, so going
    ''' from Torr to mbar passes through Pa.
    ''' </summary>
    Private Enum UnitChange
        PatoTorr
        PatoMbar
        TorrtoPa
        Mbartopa
    End Enum

    ''' <summary>
    ''' Zero-based index into gaudtSetting for the loaded channel, set by LoadSetting; the channel
    ''' combo shows it one-based.
    ''' </summary>
    Private _intNo As Integer
    ''' <summary>
    ''' Holds the zero-offset pressure in Pa whatever unit is displayed. SetPaPressure writes it
    ''' from the spin boxes and ShowZeroOffsetValue reads it back.
    ''' </summary>
    Private _dblPaPressure As Double    'Pa圧力
    ''' <summary>
    ''' Unit currently displayed in the zero-offset spin boxes.
    ''' </summary>
    Private _unit As UnitNo
    ''' <summary>
    ''' Pa per Torr, used by GetUnitChangeValue in both directions.
    ''' </summary>
    Private Const ConstTorr As Double = 133.3333333
    ''' <summary>
    ''' Pa per mbar, so 1 mbar is 100 Pa.
    ''' </summary>
    Private Const ConstMbar As Integer = 100
    ' ゼロ調整時の最小圧力
    Private Const PaMin As Double = 0.0000001
    ' ゼロ調整時の最大圧力
    Private Const PaMax As Double = 99990

    ''' <summary>
    ''' Pa value above which the spin box handlers disable the zero-offset send button.
    ''' </summary>
    Private Const PaSelectMax As Double = 10

    ''' <summary>
    ''' Adds one channel entry for each set bit of intEnabled, numbered one-based from the low bit;
    ''' for example 5 (binary 101) gives "1" and "3". The loop runs once per bit of an Integer (32
    ''' passes) and halves the mask each pass. Selecting index 0 afterwards raises the channel
    ''' combo's change event, which loads that channel's settings.
    ''' </summary>
    Public Sub SetNo(ByVal intEnabled As Integer)
        Dim i As Integer

        ' Clearing resets the selection, so the later SelectedIndex = 0 counts as a change and
        ' fires the load.
        cboNo.Items.Clear()
        With cboNo
            For i = 0 To Marshal.SizeOf(i) * 8 - 1
                If (intEnabled And 1) <> 0 Then
                    cboNo.Items.Add(CStr(i + 1))
                End If
                intEnabled = Int(intEnabled / 2)
            Next
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
        End With

    End Sub

    ''' <summary>
    ''' Fills the form from gaudtSetting(intNo) and, for newer models, asks the device for its
    ''' current pressure. It returns False only when the stored temperature adjustment is outside
    ''' the temperature spin box range; the channel handler uses that result to warn the user. It
    ''' must run before the form loads so that _intNo points at the right entry.
    ''' </summary>
    Public Function LoadSetting(ByVal intNo As Integer) As Boolean
        Dim strStrings() As String
        Dim strComArray() As String
        Dim strValue As String
        Dim strResult As String

        LoadSetting = True

        _intNo = intNo
        ' TG301C has only automatic full-scale and zero adjustment, so the manual options are
        ' locked and the adjust-value label is hidden.
        If gaudtSetting(intNo).intTGVer = cintVersionTG301C Then
            optFullScaleManual.Enabled = False
            optZeroOffsetManual.Enabled = False
            optFullScaleAuto.Checked = True
            optZeroOffsetAuto.Checked = True
            lblZeroOffsetValue.Visible = False
        Else
            optFullScaleManual.Enabled = True
            optZeroOffsetManual.Enabled = True
            optFullScaleManual.Checked = True
            optZeroOffsetManual.Checked = True
        End If

        ' Defaults are set before the range check, so an out-of-range index leaves the controls in
        ' a known state.
        nudTempSensor.Value = 0
        nudFullScale.Value = 1
        nudZeroOffsetA.Value = 1
        nudZeroOffsetE.Value = -7

        If (intNo < LBound(gaudtSetting)) Or (intNo > UBound(gaudtSetting)) Then
            Exit Function
        End If

        'オートエミッション表示設定
        If _
        gaudtSetting(intNo).intTGVer = cintVersionTG200C Or gaudtSetting(intNo).intTGVer = cintVersionTG201C Or gaudtSetting(intNo).intTGVer = cintVersionTG102C Or _
        gaudtSetting(intNo).intTGVer = cintVersionTG301C _
        Then
            btnAEMSetting.Visible = True
            ' The button text names the command the next click will send: stored state 1 offers
            ' OFF, and 0 or any other value offers ON.
            Select Case gaudtSetting(intNo).shtEmission
                Case 0 : btnAEMSetting.Text = "オートエミッションON"
                Case 1 : btnAEMSetting.Text = "オートエミッションOFF"
                Case Else : btnAEMSetting.Text = "オートエミッションON"
            End Select
        Else
            btnAEMSetting.Visible = False
        End If

        If gaudtSetting(intNo).intTGVer = cintVersionTG201C Or gaudtSetting(intNo).intTGVer = cintVersionTG201P Or gaudtSetting(intNo).intTGVer = cintVersionTG300C _
            Or gaudtSetting(intNo).intTGVer = cintVersionTG301C Or gaudtSetting(intNo).intTGVer = cintVersionTG300P Then
            ' 新 PRS 圧力値取得

            _dblPaPressure = 0
            _unit = UnitNo.Pa

            ' Asks for the current pressure. The reply is split on spaces and must have exactly
            ' four tokens: "PRS", two tokens that join into a number, and the unit.
            strResult = frmNonoView.PublicSendCommand(intNo, "PRS")
            strComArray = Split(strResult, " ")
            If Len(strResult) > 0 AndAlso (UBound(strComArray) = 3) Then
                If UCase(strComArray(0)) = "PRS" Then
                    If IsNumeric(strComArray(1) & strComArray(2)) Then
                        ' [数値] + [数値] で数なら受信値
                        _unit = GetUnitNo(strComArray(3))
                        ' Whatever unit the device reports, the stored pressure is converted to
                        ' Pa. For example, tokens "1.23" and "E-05" join to "1.23E-05" before
                        ' conversion.
                        If _unit = UnitNo.Pa Then
                            _dblPaPressure = CDbl(strComArray(1) & strComArray(2))
                        ElseIf _unit = UnitNo.Torr Then
                            _dblPaPressure = GetUnitChangeValue(CDbl(strComArray(1) & strComArray(2)), UnitChange.TorrtoPa)
                        ElseIf _unit = UnitNo.mbar Then
                            _dblPaPressure = GetUnitChangeValue(CDbl(strComArray(1) & strComArray(2)), UnitChange.Mbartopa)
                        End If
                    Else
                        ' "OP"やERROR,NG,SENS ERR の場合は0 + [単位]
                        _unit = GetUnitNo(strComArray(3))
                    End If
                Else
                    'エラー
                End If
            End If
            ' Limits must be set before ShowZeroOffsetValue runs, because it writes the spin boxes
            ' and clamps to their minimums, and the ranges differ by unit.
            SetZeroOffsetLimit()
            ShowZeroOffsetValue()
            ' Setting the index can raise the unit combo's change event, which reads the spin
            ' boxes back into _dblPaPressure and redraws them in the same unit.
            cboUnit.SelectedIndex = _unit
            If gaudtSetting(intNo).intTGVer <> cintVersionTG301C Then
                lblZeroOffsetValue.Text = "(調整値:" & Format(gaudtSetting(intNo).dblZeroOffsetAdjust, "0.00E00") & ")" & Chr(13) & Chr(10) & "※設定した圧力とは異なります。"
                lblZeroOffsetValue.Visible = True
            End If
        Else
            ' 以前のプロトコル
            strValue = Format(gaudtSetting(intNo).dblZeroOffsetAdjust, "0.00E00")
            strStrings = Split(strValue, "E")
            nudZeroOffsetA.Value = CDec(strStrings(0))
            nudZeroOffsetE.Value = CDec(strStrings(1))
            lblZeroOffsetValue.Text = ""
            lblZeroOffsetValue.Visible = False
        End If

        ' A value outside the spin box range would throw on assignment, so it is replaced by 0 and
        ' reported through the False return.
        If gaudtSetting(intNo).dblTempSensorAdjust < CType(nudTempSensor.Minimum, Double) Or gaudtSetting(intNo).dblTempSensorAdjust > CType(nudTempSensor.Maximum, Double) Then
            nudTempSensor.Value = 0
            LoadSetting = False
        Else
            nudTempSensor.Value = gaudtSetting(intNo).dblTempSensorAdjust
        End If

        If gaudtSetting(intNo).intTGVer <> cintVersionTG301C Then
            ' Checked against the spin box limits set for the model; an out-of-range value falls
            ' back to 1 with a message instead of throwing.
            If CDec(gaudtSetting(intNo).dblFullScaleAdjust) < nudFullScale.Minimum Or CDec(gaudtSetting(intNo).dblFullScaleAdjust) > nudFullScale.Maximum Then
                MsgBox("FullScale調整値が範囲外の設定のため、1を表示します。")
                nudFullScale.Value = 1
            Else
                nudFullScale.Value = gaudtSetting(intNo).dblFullScaleAdjust
            End If
        End If

    End Function

    ''' <summary>
    ''' Shows _dblPaPressure in the spin boxes as mantissa and exponent in the current unit. It
    ''' relies on SetZeroOffsetLimit having already set the ranges for that unit.
    ''' </summary>
    Private Sub ShowZeroOffsetValue()
        ' Zero means no pressure was read, because LoadSetting resets it to 0 and keeps 0 on a
        ' non-numeric reply. The lowest selectable pair is shown, and the pressure is then taken
        ' from that same pair.
        If _dblPaPressure = 0 Then
            nudZeroOffsetA.Value = nudZeroOffsetA.Minimum
            nudZeroOffsetE.Value = nudZeroOffsetE.Minimum
            _dblPaPressure = CDec(Format(nudZeroOffsetA.Minimum, "0.00E" & Format(nudZeroOffsetE.Minimum, "0")))
            Exit Sub
        End If
        ' Clamping to PaMin..PaMax keeps the converted pair inside the exponent ranges set by
        ' SetZeroOffsetLimit.
        If _dblPaPressure < PaMin Then _dblPaPressure = PaMin
        If _dblPaPressure > PaMax Then _dblPaPressure = PaMax
        Dim strStrings() As String
        Select Case _unit
            Case UnitNo.Pa
                Dim strValue As String
                strValue = Format(_dblPaPressure, "0.00E+00")
                strStrings = Split(strValue, "E")
                nudZeroOffsetA.Value = CDec(strStrings(0))
                nudZeroOffsetE.Value = CDec(strStrings(1))
            ' For example, 1 Pa becomes 0.0075 Torr through GetUnitChangeValue, formats as
            ' "7.50E-03" and shows as 7.50 and -3.
            Case UnitNo.Torr
                Dim strValue As String
                strValue = Format(GetUnitChangeValue(_dblPaPressure, UnitChange.PatoTorr), "0.00E+00")
                strStrings = Split(strValue, "E")
                nudZeroOffsetA.Value = CDec(strStrings(0))
                nudZeroOffsetE.Value = CDec(strStrings(1))
            Case UnitNo.mbar
                Dim strValue As String
                strValue = Format(GetUnitChangeValue(_dblPaPressure, UnitChange.PatoMbar), "0.00E+00")
                strStrings = Split(strValue, "E")
                nudZeroOffsetA.Value = CDec(strStrings(0))
                nudZeroOffsetE.Value = CDec(strStrings(1))
        End Select
    End Sub

    ''' <summary>
    ''' Maps the unit token of a device reply. The match is case-sensitive, and any unrecognised
    ''' token is treated as Pa.
    ''' </summary>
    Private Function GetUnitNo(unit As String) As UnitNo
        Select Case unit
            Case "Pa"
                GetUnitNo = UnitNo.Pa
            Case "Torr"
                GetUnitNo = UnitNo.Torr
            Case "mbar"
                GetUnitNo = UnitNo.mbar
            Case Else
                GetUnitNo = UnitNo.Pa
        End Select
    End Function

    ''' <summary>
    ''' Converts by scaling only the mantissa and keeping the exponent. The value is formatted with
    ''' three mantissa decimals, the mantissa is multiplied or divided and rounded to 5 decimals,
    ''' and the parts are joined back as text. For example, 100 Pa to mbar: "1.000E+02" gives 1.000
    ''' / 100 = 0.01, and "0.01E2" reads back as 1. The input is therefore limited to four
    ''' significant digits.
    ''' </summary>
    Private Function GetUnitChangeValue(ByVal val As Double, change As UnitChange) As Double
        Dim strStrings() As String
        Dim intValue As Decimal
        Dim intExponent As Decimal
        Dim strValue As String
        strValue = Format(val, "0.000E+00")
        strStrings = Split(strValue, "E")
        intValue = CDec(strStrings(0))
        intExponent = CDec(strStrings(1))
        Select Case change
            Case UnitChange.PatoTorr
                intValue = Math.Round(CType(intValue, Double) / ConstTorr, 5)
            Case UnitChange.PatoMbar
                intValue = intValue / ConstMbar
                intValue = Math.Round(intValue, 5)
            Case UnitChange.TorrtoPa
                intValue = Math.Round(CType(intValue, Double) * ConstTorr, 5)
            Case UnitChange.Mbartopa
                intValue = intValue * ConstMbar
                intValue = Math.Round(intValue, 5)
        End Select
        ' The result need not be normalised; a mantissa such as 0.01333 with exponent 2 still
        ' reads back as the right number.
        Return CDbl(CStr(intValue) & "E" & CStr(intExponent))
    End Function

    ''' <summary>
    ''' Returns a two-element array of the mantissa (four decimals) and the exponent; for example
    ''' 7.5E-10 gives 7.5 and -10.
    ''' </summary>
    Private Function GetExponent(ByVal val As Double) As Decimal()
        Dim strStrings() As String
        Dim strValue As String
        strValue = Format(val, "0.0000E+00")
        strStrings = Split(strValue, "E")
        GetExponent = New Decimal() {CDec(strStrings(0)), CDec(strStrings(1))}
    End Function

    ''' <summary>
    ''' Sets spin box formats and ranges for the loaded model and, on newer models, for the current
    ''' unit. Newer models enter a pressure with a mantissa from 1.00 to 9.99, while older models
    ''' enter the adjustment value itself.
    ''' </summary>
    Private Sub SetZeroOffsetLimit()

        If _
        gaudtSetting(_intNo).intTGVer = cintVersionTG201C Or gaudtSetting(_intNo).intTGVer = cintVersionTG201P Or gaudtSetting(_intNo).intTGVer = cintVersionTG300C Or _
        gaudtSetting(_intNo).intTGVer = cintVersionTG301C Or _
        gaudtSetting(_intNo).intTGVer = cintVersionTG300P _
        Then
            optZeroOffsetManual.Text = "手動(圧力指定)"
            nudFullScale.DecimalPlaces = 4
            nudFullScale.Increment = New Decimal(0.0001)
            nudZeroOffsetA.DecimalPlaces = 2
            nudZeroOffsetA.Increment = New Decimal(0.01)
            ' Each unit's exponent range spans PaMin to PaMax. 1E-7 Pa is about 7.5E-10 Torr or
            ' 1E-9 mbar, and 99990 Pa is about 7.5E+02 Torr or 1.0E+03 mbar. In Pa the spin boxes
            ' allow up to 9.99E+05, which is above PaMax, and cmdZeroOffset rejects such values.
            Select Case _unit
                Case UnitNo.Pa
                    nudZeroOffsetA.Minimum = 1
                    nudZeroOffsetA.Maximum = 9.99
                    nudZeroOffsetE.Minimum = -7
                    nudZeroOffsetE.Maximum = 5
                Case UnitNo.Torr
                    Dim arrPa() As Decimal
                    Dim arrTorr() As Decimal
                    Dim dblVal As Double
                    dblVal = GetUnitChangeValue(PaMin, UnitChange.PatoTorr)
                    arrPa = GetExponent(dblVal)
                    dblVal = GetUnitChangeValue(99900, UnitChange.PatoTorr)
                    arrTorr = GetExponent(dblVal)
                    nudZeroOffsetA.Minimum = 1
                    nudZeroOffsetA.Maximum = 9.99
                    nudZeroOffsetE.Minimum = -10
                    nudZeroOffsetE.Maximum = 2
                Case UnitNo.mbar
                    Dim arrPa() As Decimal
                    Dim arrMbar() As Decimal
                    Dim dblVal As Double
                    dblVal = GetUnitChangeValue(PaMin, UnitChange.PatoMbar)
                    arrPa = GetExponent(dblVal)
                    dblVal = GetUnitChangeValue(99900, UnitChange.PatoMbar)
                    arrMbar = GetExponent(dblVal)
                    nudZeroOffsetA.Minimum = 1
                    nudZeroOffsetA.Maximum = 9.99
                    nudZeroOffsetE.Minimum = -9
                    nudZeroOffsetE.Maximum = 4
            End Select
        Else
            ' Older models take an adjustment value from 1.00E-07 to 9.99E-04 and a full-scale
            ' factor from 0.7 to 2.
            optZeroOffsetManual.Text = "手動(調整値指定)"
            nudFullScale.DecimalPlaces = 3
            nudFullScale.Increment = New Decimal(0.001)
            nudFullScale.Maximum = New Decimal(2)
            nudFullScale.Minimum = New Decimal(0.7)
            nudZeroOffsetA.DecimalPlaces = 2
            nudZeroOffsetA.Increment = New Decimal(0.01)
            nudZeroOffsetA.Maximum = New Decimal(9.99)
            nudZeroOffsetA.Minimum = 1
            nudZeroOffsetE.Maximum = -4
            nudZeroOffsetE.Minimum = -7
        End If

    End Sub

    ''' <summary>
    ''' Reads the spin boxes back into _dblPaPressure in Pa. The pair is built as text, so 2.47 and
    ''' -6 give "2.470E-6", and then converted from the current unit. Any caller that switches units
    ''' must call this before changing _unit.
    ''' </summary>
    Private Sub SetPaPressure()
        If _unit = UnitNo.Pa Then
            Dim ldec As Decimal
            ldec = CDec(Format(nudZeroOffsetA.Value, "0.000E" & Format(nudZeroOffsetE.Value, "0")))
            _dblPaPressure = ldec
        ElseIf _unit = UnitNo.Torr Then
            Dim ldec As Decimal
            ldec = CDec(Format(nudZeroOffsetA.Value, "0.000E" & Format(nudZeroOffsetE.Value, "0")))
            _dblPaPressure = GetUnitChangeValue(ldec, UnitChange.TorrtoPa)
        ElseIf _unit = UnitNo.mbar Then
            Dim ldec As Decimal
            ldec = CDec(Format(nudZeroOffsetA.Value, "0.000E" & Format(nudZeroOffsetE.Value, "0")))
            _dblPaPressure = GetUnitChangeValue(ldec, UnitChange.Mbartopa)
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Manual full scale needs the spin box; automatic mode sends no value, so the spin box is
    ''' disabled.
    ''' </summary>
    Private Sub optFullScale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFullScaleManual.CheckedChanged, optFullScaleAuto.CheckedChanged
        If optFullScaleManual.Checked = False Then
            nudFullScale.Enabled = False
        Else
            nudFullScale.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Zero offset follows the same pattern: both spin boxes are editable only in manual mode.
    ''' </summary>
    Private Sub optZeroOffset_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optZeroOffsetManual.CheckedChanged, optZeroOffsetAuto.CheckedChanged
        If optZeroOffsetManual.Checked = False Then
            nudZeroOffsetA.Enabled = False
            nudZeroOffsetE.Enabled = False
        Else
            nudZeroOffsetA.Enabled = True
            nudZeroOffsetE.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Sends the temperature adjustment to the selected channel, which is one-based in the combo
    ''' and zero-based for the send call. The model check uses _intNo, which LoadSetting keeps in
    ''' step with the combo. The value goes out with a period as the decimal point whatever the
    ''' system locale.
    ''' </summary>
    Private Sub cmdTempSensor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTempSensor.Click
        Dim strResult As String
        If IsNumeric(cboNo.Text) = True Then

            If gaudtSetting(_intNo).intTGVer = cintVersionTG301C Then
                strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "tempset " & nudTempSensor.Value.ToString("0.0", CultureInfo.InvariantCulture))
            Else
                strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "PRN TEMP SET " & nudTempSensor.Value.ToString("0.0", CultureInfo.InvariantCulture))
            End If

            ' TG301C replies mark failure with "NG:", and other models with "ERROR"; an empty
            ' reply counts as failure for both.
            If gaudtSetting(_intNo).intTGVer = cintVersionTG301C Then
                If (InStr(UCase(strResult), "NG:") > 0) Or Len(strResult) = 0 Then
                    MsgBox("調整ができませんでした。")
                Else
                    MsgBox("調整を行いました。")
                End If
            Else
                If InStr(UCase(strResult), "ERROR") > 0 Or Len(strResult) = 0 Then
                    MsgBox("温度設定ができませんでした。")
                Else
                    MsgBox("温度設定:" & Format(nudTempSensor.Value, "0.0") & "℃")
                End If

            End If
        Else
            MsgBox("送信先が不明です。")
        End If
    End Sub

    Private Sub cmdFullScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFullScale.Click
        Dim strResult As String
        ' Adjustment is allowed only while the channel is measuring (blnIsEmission True). This
        ' check is skipped when no numeric channel is selected, and the next test then reports
        ' that case.
        If IsNumeric(cboNo.Text) AndAlso gaudtSetting(Integer.Parse(cboNo.Text) - 1).blnIsEmission = False Then
            MsgBox("測定停止中は調整を行うことができません。" & vbNewLine & "測定開始ボタンを押した後、圧力取得停止ボタンを押して" & vbNewLine & "測定（圧力取得停止）状態にしてから行って下さい")
            Exit Sub
        End If

        If IsNumeric(cboNo.Text) = True Then

            ' Automatic mode asks the device to set full scale by itself. TG301C always takes this
            ' path because its manual option is disabled.
            If optFullScaleManual.Checked = False Then

                If gaudtSetting(_intNo).intTGVer = cintVersionTG301C Then
                    strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "fullset")
                Else
                    strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "PRN FULL SET AUTO")
                End If

            Else
                ' Newer models take four decimals and older ones three, matching the DecimalPlaces
                ' set by SetZeroOffsetLimit.
                If gaudtSetting(_intNo).intTGVer = cintVersionTG201C Or gaudtSetting(_intNo).intTGVer = cintVersionTG201P Or gaudtSetting(_intNo).intTGVer = cintVersionTG300C _
                     Or gaudtSetting(_intNo).intTGVer = cintVersionTG301C Or gaudtSetting(_intNo).intTGVer = cintVersionTG300P Then
                    strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "PRN FULL SET " & nudFullScale.Value.ToString("0.0000", CultureInfo.InvariantCulture))
                Else
                    strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "PRN FULL SET " & nudFullScale.Value.ToString("0.000", CultureInfo.InvariantCulture))
                End If
            End If

            If gaudtSetting(_intNo).intTGVer = cintVersionTG301C Then
                If (InStr(UCase(strResult), "NG:") > 0) Or Len(strResult) = 0 Then
                    MsgBox("調整ができませんでした。")
                Else
                    MsgBox("調整を行いました。")
                End If
            Else

                If (InStr(UCase(strResult), "ERROR") > 0) Or Len(strResult) = 0 Then
                    MsgBox("調整ができませんでした。")
                Else
                    MsgBox("調整を行いました。")
                End If
            End If

        Else
            MsgBox("送信先が不明です。")
        End If

    End Sub

    ''' <summary>
    ''' Sends a zero-offset adjustment: automatic, or in manual mode a pressure in Pa (newer models)
    ''' or an adjustment value (older models). It requires a numeric channel and an active
    ''' measurement. On newer models it also requires a pressure within PaMin..PaMax after
    ''' conversion from the spin boxes.
    ''' </summary>
    Private Sub cmdZeroOffset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZeroOffset.Click
        Dim strComArray() As String
        Dim strResult As String
        If IsNumeric(cboNo.Text) = False Then
            MsgBox("送信先が不明です。")
            Exit Sub
        End If
        If gaudtSetting(Integer.Parse(cboNo.Text) - 1).blnIsEmission = False Then
            MsgBox("測定停止中は調整を行うことができません。" & vbNewLine & "測定開始ボタンを押した後、圧力取得停止ボタンを押して" & vbNewLine & "測定（圧力取得停止）状態にしてから行って下さい")
            Exit Sub
        End If
        ' Refreshes _dblPaPressure from the spin boxes, so the range check and the command both
        ' use the values shown.
        SetPaPressure()
        SetPaPressure()
        If _
        gaudtSetting(_intNo).intTGVer = cintVersionTG201C Or gaudtSetting(_intNo).intTGVer = cintVersionTG201P Or gaudtSetting(_intNo).intTGVer = cintVersionTG300C Or _
        gaudtSetting(_intNo).intTGVer = cintVersionTG301C Or _
        gaudtSetting(_intNo).intTGVer = cintVersionTG300P _
        Then
            If _dblPaPressure < PaMin Then
                MsgBox("圧力が最小値以下です。圧力を確認して下さい。")
                Exit Sub
            ElseIf _dblPaPressure > PaMax Then
                MsgBox("圧力が最大値を超えています。圧力を確認して下さい。")
                Exit Sub
            End If
        End If
        ' TG301C takes a bare command with no value.
        If gaudtSetting(_intNo).intTGVer = cintVersionTG301C Then
            strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "zeroset")
            strComArray = Split(strResult, " ")
            If (InStr(UCase(strResult), "NG:") > 0) Or Len(strResult) = 0 Then
                MsgBox("調整ができませんでした。")
            Else
                MsgBox("調整を行いました。")
            End If
        Else
            If IsNumeric(cboNo.Text) = True Then

                If optZeroOffsetManual.Checked = False Then
                    strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "PRN ZERO SET AUTO")
                Else

                    If _
                    gaudtSetting(_intNo).intTGVer = cintVersionTG201C Or gaudtSetting(_intNo).intTGVer = cintVersionTG201P Or gaudtSetting(_intNo).intTGVer = cintVersionTG300C Or _
                    gaudtSetting(_intNo).intTGVer = cintVersionTG301C Or _
                    gaudtSetting(_intNo).intTGVer = cintVersionTG300P _
                    Then
                        ' The Pa value is sent as mantissa, space and exponent; for example
                        ' 2.47E-06 Pa goes out as "2.47 E-6".
                        strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "PRN ZERO PSET " & _dblPaPressure.ToString("0.00 E0", CultureInfo.InvariantCulture))
                    Else
                        ' Older models send the spin box pair directly, for example "PRN ZERO SET
                        ' 2.47 E-6".
                        strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "PRN ZERO SET " & nudZeroOffsetA.Value.ToString("0.00", CultureInfo.InvariantCulture) & " E" & Format(nudZeroOffsetE.Value, "0"))
                    End If
                End If

                If (InStr(UCase(strResult), "ERROR") > 0) Or Len(strResult) = 0 Then
                    MsgBox("調整ができませんでした。")
                Else
                    MsgBox("調整を行いました。")
                    ' After a successful pressure-based adjustment, the device is asked for the
                    ' resulting adjustment value so the label can show it.
                    If _
                    gaudtSetting(_intNo).intTGVer = cintVersionTG201C Or gaudtSetting(_intNo).intTGVer = cintVersionTG201P Or gaudtSetting(_intNo).intTGVer = cintVersionTG300C Or _
                    gaudtSetting(_intNo).intTGVer = cintVersionTG300P _
                    Then
                        strResult = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "PRN ZERO")
                        strComArray = Split(strResult, " ")
                        ' Expects four tokens starting with "PRN", where tokens 2 and 3 join into
                        ' the number. Any other reply leaves the label showing "-".
                        If Len(strResult) > 0 AndAlso (UBound(strComArray) = 3) Then
                            If UCase(strComArray(0)) = "PRN" Then
                                If IsNumeric(strComArray(2) & strComArray(3)) Then
                                    ' [数値] + [数値] で数なら受信値
                                    ' (調整値:2.47E-06 )
                                    lblZeroOffsetValue.Text = "(調整値:" & Format(CDbl(strComArray(2) & strComArray(3)), "0.00E00") & ")" & Chr(13) & Chr(10) & "※設定した圧力とは異なります。"
                                    Exit Sub
                                End If
                            Else
                                ' NG
                            End If
                        End If
                        ' NG
                        lblZeroOffsetValue.Text = "(調整値:-" & ")" & Chr(13) & Chr(10) & "※設定した圧力とは異なります。"
                    End If
                End If
            Else
                MsgBox("送信先が不明です。")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the temperature controls, then loads the chosen channel. A False result means the
    ''' stored temperature adjustment was out of range; answering No keeps temperature adjustment
    ''' disabled for this channel.
    ''' </summary>
    Private Sub cboNo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboNo.SelectedIndexChanged
        Dim intNo As Integer

        nudTempSensor.Enabled = True
        cmdTempSensor.Enabled = True
        If IsNumeric(cboNo.Text) = False Then Exit Sub
        intNo = CInt(cboNo.Text)
        If intNo > 0 Then
            If LoadSetting(intNo - 1) = False Then
                If MsgBox("センサーが繋がっていないか高温になっている可能性があります。無視しますか？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    nudTempSensor.Enabled = False
                    cmdTempSensor.Enabled = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adjusts labels, frame size and temperature instructions by model. It uses _intNo, so
    ''' LoadSetting (through SetNo) must have run before the form is shown; otherwise entry 0 is
    ''' used.
    ''' </summary>
    Private Sub frmAdjustTG102CS_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        '機種により表示変更 ただし同じデータ型
        If _
        gaudtSetting(_intNo).intTGVer = cintVersionTG201C Or gaudtSetting(_intNo).intTGVer = cintVersionTG201P Or gaudtSetting(_intNo).intTGVer = cintVersionTG300C Or _
        gaudtSetting(_intNo).intTGVer = cintVersionTG300P _
        Then
            Label1.Visible = True
            cboUnit.Visible = True
            optZeroOffsetManual.Text = "手動(圧力指定)"
            fraZeroOffset.Size = New Size(534, 159)
            lblTempSensorLabel.Text = "温度調整を行う場合は下記手順で行ってください。" & Chr(13) & Chr(10) & "　１．大気圧で測定を開始する" & Chr(13) & Chr(10) & _
                                        "　２．大気圧で３０分以上放置する" & Chr(13) & Chr(10) & "　３．現在のゲージ温度（または室温）を設定する"
        ElseIf gaudtSetting(_intNo).intTGVer = cintVersionTG301C Then
            cboUnit.Visible = False
            Label1.Visible = False
            optZeroOffsetManual.Enabled = False
            fraZeroOffset.Size = New Size(534, 159)
            lblTempSensorLabel.Text = "温度調整を行う場合は下記手順で行ってください。" & Chr(13) & Chr(10) & "　１．大気圧で測定を開始する" & Chr(13) & Chr(10) & _
                                        "　２．大気圧で３０分以上放置する" & Chr(13) & Chr(10) & "　３．現在のゲージ温度（または室温）を設定する"
        Else
            ' Older models have no unit choice and a shorter frame, and their temperature
            ' procedure starts by stopping measurement.
            Label1.Visible = False
            cboUnit.Visible = False
            optZeroOffsetManual.Text = "手動"
            fraZeroOffset.Size = New Size(534, 119)
            lblTempSensorLabel.Text = "温度調整を行う場合は下記手順で行ってください。" & Chr(13) & Chr(10) & "　１．測定を停止する" & Chr(13) & Chr(10) & _
                              "　２．大気圧で３０分以上放置する" & Chr(13) & Chr(10) & "　３．現在のゲージ温度（または室温）を設定する"
        End If

    End Sub

    ''' <summary>
    ''' The order matters: SetPaPressure converts the shown pair to Pa using the old unit, then the
    ''' new unit is stored, the limits are reset and the pressure is redrawn. For example, 1.00E+00
    ''' Torr becomes 133.33333 Pa and then shows as 1.33E+00 mbar.
    ''' </summary>
    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        SetPaPressure()
        _unit = cboUnit.SelectedIndex
        SetZeroOffsetLimit()
        ShowZeroOffsetValue()
    End Sub

    ''' <summary>
    ''' Converts the pair to Pa and disables the send button above 10 Pa, whether auto or manual is
    ''' chosen. For example, 1.00E+01 Pa leaves the button enabled, while 1.00E-01 Torr (about 13.3
    ''' Pa) disables it.
    ''' </summary>
    Private Sub nudZeroOffsetA_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudZeroOffsetA.ValueChanged
        Dim ldbl As Double
        ldbl = 0
        If _unit = UnitNo.Pa Then
            Dim ldec As Decimal
            ldec = CDec(Format(nudZeroOffsetA.Value, "0.000E" & Format(nudZeroOffsetE.Value, "0")))
            ldbl = ldec
        ElseIf _unit = UnitNo.Torr Then
            Dim ldec As Decimal
            ldec = CDec(Format(nudZeroOffsetA.Value, "0.000E" & Format(nudZeroOffsetE.Value, "0")))
            ldbl = GetUnitChangeValue(ldec, UnitChange.TorrtoPa)
        ElseIf _unit = UnitNo.mbar Then
            Dim ldec As Decimal
            ldec = CDec(Format(nudZeroOffsetA.Value, "0.000E" & Format(nudZeroOffsetE.Value, "0")))
            ldbl = GetUnitChangeValue(ldec, UnitChange.Mbartopa)
        End If
        If ldbl > PaSelectMax Then
            cmdZeroOffset.Enabled = False
        Else
            cmdZeroOffset.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Runs the same check as the mantissa handler when the exponent changes.
    ''' </summary>
    Private Sub nudZeroOffsetE_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudZeroOffsetE.ValueChanged
        Dim ldbl As Double
        ldbl = 0
        If _unit = UnitNo.Pa Then
            Dim ldec As Decimal
            ldec = CDec(Format(nudZeroOffsetA.Value, "0.000E" & Format(nudZeroOffsetE.Value, "0")))
            ldbl = ldec
        ElseIf _unit = UnitNo.Torr Then
            Dim ldec As Decimal
            ldec = CDec(Format(nudZeroOffsetA.Value, "0.000E" & Format(nudZeroOffsetE.Value, "0")))
            ldbl = GetUnitChangeValue(ldec, UnitChange.TorrtoPa)
        ElseIf _unit = UnitNo.mbar Then
            Dim ldec As Decimal
            ldec = CDec(Format(nudZeroOffsetA.Value, "0.000E" & Format(nudZeroOffsetE.Value, "0")))
            ldbl = GetUnitChangeValue(ldec, UnitChange.Mbartopa)
        End If
        If ldbl > PaSelectMax Then
            cmdZeroOffset.Enabled = False
        Else
            cmdZeroOffset.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Switches auto emission on or off. The button text decides which command is sent, and each
    ''' reply is accepted if it contains the command keyword.
    ''' </summary>
    Private Sub btnAEMSetting_Click(sender As Object, e As EventArgs) Handles btnAEMSetting.Click
        'オートエミッション設定ボタン

        Dim result As String = "ERROR"

        ' Turning it off also cycles the mode to standby and back to measuring. The button text
        ' flips as soon as the AEM reply is accepted, so a later mode failure leaves the button
        ' offering ON.
        If btnAEMSetting.Text = "オートエミッションOFF" Then
            'OFF送信
            result = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "AEM OFF")
            If Not result.Contains("AEM") Then
                MsgBox("設定に失敗しました。")
                Exit Sub
            End If
            btnAEMSetting.Text = "オートエミッションON"

            'ST送信
            result = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "MOD STANDBY")
            If Not result.Contains("STANDBY") Then
                MsgBox("測定の停止に失敗しました。")
                Exit Sub
            End If


            'MS送信
            result = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "MOD MEAS")
            If Not result.Contains("MEAS") Then
                MsgBox("測定の開始に失敗しました。")
                Exit Sub
            End If

        Else
            'ON送信
            result = frmNonoView.PublicSendCommand(CInt(cboNo.Text) - 1, "AEM ON")
            ' Turning it on sends only the AEM command, with no mode change.
            If Not result.Contains("AEM") Then
                MsgBox("設定に失敗しました。")
                Exit Sub
            End If
            btnAEMSetting.Text = "オートエミッションOFF"
        End If

        ' Reached only when every command in the chosen branch got its expected reply.
        MsgBox("設定しました。")

    End Sub
End Class
