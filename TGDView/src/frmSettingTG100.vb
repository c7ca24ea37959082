''' <summary>
''' Edits one entry of the shared gaudtSetting array in a dialog. LoadSetting copies the entry into
''' combo boxes, a text box and numeric mantissa/exponent pairs, and SaveSetting writes them back.
''' LoadSetting has to run first, since it sets the entry index that SaveSetting and the unit
''' handler rely on. OK saves and closes with DialogResult.OK, while Cancel closes without touching
''' the entry. Changing the unit reads the four set points as numbers, resets the exponent ranges
''' for the new unit, converts the values and shows them again.
''' </summary>
Public Class frmSettingTG100
  ''' <summary>
  ''' Index into gaudtSetting of the entry being edited; the title shows it plus one.
  ''' </summary>
  Private mintNo As Integer
  ''' <summary>
  ''' Unit index that the set-point controls currently express; the unit change handler compares
  ''' against it to tell a real change from a repeat.
  ''' </summary>
  Private mintSelectedIndex As Integer


  ''' <summary>
  ''' Unknown stored codes fall back to a default list index in each Select Case, so an out-of-range
  ''' value still leaves each combo box set here with a selection.
  ''' </summary>
  Sub LoadSetting(ByVal intNo As Integer)
    Dim strS As String
    Dim astrS() As String

    mintNo = intNo
    Me.Text = "ToughGauge 100 Setting No." & mintNo + 1
    Me.lblTitle.Text = mintNo + 1
    Select Case gaudtSetting(mintNo).bytUnit
        Case 0
            cboUnit.SelectedIndex = 0
        Case 1
            cboUnit.SelectedIndex = 1
        Case Else
            cboUnit.SelectedIndex = 0
    End Select

    ' Exponent ranges are set for the unit before the points below are loaded, so the clamping and
    ' the default exponent (the range minimum) belong to the loaded unit.
    SetARPointMinMax()

    ' Setting cboUnit.SelectedIndex above can raise SelectedIndexChanged; recording the unit here
    ' makes later handler calls compare against the loaded unit.
    mintSelectedIndex = cboUnit.SelectedIndex

    Select Case gaudtSetting(mintNo).shtToughModeTemp
      Case 300
        cboToughModeTemp.SelectedIndex = 0
      Case 500
        cboToughModeTemp.SelectedIndex = 1
      Case 700
        cboToughModeTemp.SelectedIndex = 2
      Case 900
        cboToughModeTemp.SelectedIndex = 3
      Case Else
        cboToughModeTemp.SelectedIndex = 1
    End Select

    ' Each point is split into mantissa and exponent through scientific formatting, e.g. 3.5E-9
    ' gives "3.50E-09", split into "3.50" and "-09". Each part is clamped to its control's range,
    ' so with unit 0 (exponents -8 to 0) the exponent -9 becomes -8 and the pair shows 3.50E-08.
    strS = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
    astrS = Split(strS, "E")
    ' Mantissa 1 and the lowest exponent stay as defaults if the formatted text does not split
    ' into exactly two parts.
    nudSP1RM.Value = 1
    nudSP1RE.Value = nudSP1RE.Minimum
    If UBound(astrS) = 1 Then
        If CDec(astrS(0)) > nudSP1RM.Maximum Or CDec(astrS(0)) < nudSP1RM.Minimum Then
            If CDec(astrS(0)) > nudSP1RM.Maximum Then
                nudSP1RM.Value = nudSP1RM.Maximum
            Else
                nudSP1RM.Value = nudSP1RM.Minimum
            End If
        Else
            nudSP1RM.Value = CDec(astrS(0))
        End If

        If CDec(astrS(1)) > nudSP1RE.Maximum Or CDec(astrS(1)) < nudSP1RE.Minimum Then
            If CDec(astrS(1)) > nudSP1RE.Maximum Then
                nudSP1RE.Value = nudSP1RE.Maximum
            Else
                nudSP1RE.Value = nudSP1RE.Minimum
            End If
        Else
            nudSP1RE.Value = CDec(astrS(1))
        End If

    End If

    strS = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
    astrS = Split(strS, "E")
    nudSP1AM.Value = 1
    nudSP1AE.Value = nudSP1AE.Minimum
    If UBound(astrS) = 1 Then
        If CDec(astrS(0)) > nudSP1AM.Maximum Or CDec(astrS(0)) < nudSP1AM.Minimum Then
            If CDec(astrS(0)) > nudSP1AM.Maximum Then
                nudSP1AM.Value = nudSP1AM.Maximum
            Else
                nudSP1AM.Value = nudSP1AM.Minimum
            End If
        Else
            nudSP1AM.Value = CDec(astrS(0))
        End If

        If CDec(astrS(1)) > nudSP1AE.Maximum Or CDec(astrS(1)) < nudSP1AE.Minimum Then
            If CDec(astrS(1)) > nudSP1AE.Maximum Then
                nudSP1AE.Value = nudSP1AE.Maximum
            Else
                nudSP1AE.Value = nudSP1AE.Minimum
            End If
        Else
            nudSP1AE.Value = CDec(astrS(1))
        End If
    End If

    strS = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
    astrS = Split(strS, "E")
    nudSP2RM.Value = 1
    nudSP2RE.Value = nudSP2RE.Minimum
    If UBound(astrS) = 1 Then
        If CDec(astrS(0)) > nudSP2RM.Maximum Or CDec(astrS(0)) < nudSP2RM.Minimum Then
            If CDec(astrS(0)) > nudSP2RM.Maximum Then
                nudSP2RM.Value = nudSP2RM.Maximum
            Else
                nudSP2RM.Value = nudSP2RM.Minimum
            End If
        Else
            nudSP2RM.Value = CDec(astrS(0))
        End If

        If CDec(astrS(1)) > nudSP2RE.Maximum Or CDec(astrS(1)) < nudSP2RE.Minimum Then
            If CDec(astrS(1)) > nudSP2RE.Maximum Then
                nudSP2RE.Value = nudSP2RE.Maximum
            Else
                nudSP2RE.Value = nudSP2RE.Minimum
            End If
        Else
            nudSP2RE.Value = CDec(astrS(1))
        End If
    End If

    strS = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
    astrS = Split(strS, "E")
    nudSP2AM.Value = 1
    nudSP2AE.Value = nudSP2AE.Minimum
    If UBound(astrS) = 1 Then
        If CDec(astrS(0)) > nudSP2AM.Maximum Or CDec(astrS(0)) < nudSP2AM.Minimum Then
            If CDec(astrS(0)) > nudSP2AM.Maximum Then
                nudSP2AM.Value = nudSP2AM.Maximum
            Else
                nudSP2AM.Value = nudSP2AM.Minimum
            End If
        Else
            nudSP2AM.Value = astrS(0)
        End If

        If CDec(astrS(1)) > nudSP2AE.Maximum Or CDec(astrS(1)) < nudSP2AE.Minimum Then
            If CDec(astrS(1)) > nudSP2AE.Maximum Then
                nudSP2AE.Value = nudSP2AE.Maximum
            Else
                nudSP2AE.Value = nudSP2AE.Minimum
            End If
        Else
            nudSP2AE.Value = astrS(1)
        End If
    End If

    txtName.Text = gaudtSetting(mintNo).strName

    Select Case gaudtSetting(mintNo).shtEmission
      Case 50
        cboEmission.SelectedIndex = 0
      Case 1000
        cboEmission.SelectedIndex = 1
      Case Else
        cboEmission.SelectedIndex = 0
    End Select

    Select Case gaudtSetting(mintNo).bytAnalog
      Case 0
        cboAnalog.SelectedIndex = 0
      Case 1
        cboAnalog.SelectedIndex = 1
      Case 2
        cboAnalog.SelectedIndex = 2
      Case Else
        cboAnalog.SelectedIndex = 2
    End Select

    Select Case gaudtSetting(mintNo).shtDispAngle
      Case 0
        cboDispAngle.SelectedIndex = 0
      Case 90
        cboDispAngle.SelectedIndex = 1
      Case 180
        cboDispAngle.SelectedIndex = 2
      Case 270
        cboDispAngle.SelectedIndex = 3
      Case Else
        cboDispAngle.SelectedIndex = 0
    End Select

  End Sub

  ''' <summary>
  ''' Only indexes 0 and 1 change the ranges; any other index leaves the previous ones. Unit 0
  ''' allows exponents -8 to 0 and unit 1 allows -10 to -2, the same for all four exponent controls.
  ''' Moving a bound past a control's current value pulls that value into the new range.
  ''' </summary>
  Private Sub SetARPointMinMax()
    Select Case cboUnit.SelectedIndex
      Case 0
        nudSP1AE.Maximum = 0
        nudSP1AE.Minimum = -8
        nudSP1RE.Maximum = 0
        nudSP1RE.Minimum = -8
        nudSP2AE.Maximum = 0
        nudSP2AE.Minimum = -8
        nudSP2RE.Maximum = 0
        nudSP2RE.Minimum = -8
      Case 1
        nudSP1AE.Maximum = -2
        nudSP1AE.Minimum = -10
        nudSP1RE.Maximum = -2
        nudSP1RE.Minimum = -10
        nudSP2AE.Maximum = -2
        nudSP2AE.Minimum = -10
        nudSP2RE.Maximum = -2
        nudSP2RE.Minimum = -10
    End Select

  End Sub

  ''' <summary>
  ''' Overwrites every field of the edited entry from the controls, with no checks beyond the
  ''' controls' own ranges.
  ''' </summary>
  Sub SaveSetting()
    gaudtSetting(mintNo).bytUnit = cboUnit.SelectedIndex
    ' Tough mode temperature, emission and display angle are taken from the combo text and
    ' converted to numbers, so they round-trip only when item text matches the values LoadSetting
    ' maps, while unit and analog store the list index.
    gaudtSetting(mintNo).shtToughModeTemp = cboToughModeTemp.Text

    ' Mantissa and exponent are joined as text and converted to Double, e.g. mantissa 3.5 and
    ' exponent -8 become text like "3.5E-8", read back as 0.000000035.
    gaudtSetting(mintNo).dblSP1ReleasePoint = nudSP1RM.Value & "E" & nudSP1RE.Value
    gaudtSetting(mintNo).dblSP1AtackPoint = nudSP1AM.Value & "E" & nudSP1AE.Value
    gaudtSetting(mintNo).dblSP2ReleasePoint = nudSP2RM.Value & "E" & nudSP2RE.Value
    gaudtSetting(mintNo).dblSP2AtackPoint = nudSP2AM.Value & "E" & nudSP2AE.Value

    gaudtSetting(mintNo).strName = txtName.Text

    gaudtSetting(mintNo).shtEmission = cboEmission.Text
    gaudtSetting(mintNo).bytAnalog = cboAnalog.SelectedIndex
    gaudtSetting(mintNo).shtDispAngle = cboDispAngle.Text
  End Sub

  Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

  End Sub

  ''' <summary>
  ''' Saving happens before DialogResult is set, so a caller that sees OK finds gaudtSetting already
  ''' updated.
  ''' </summary>
  Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    SaveSetting()
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  ''' <summary>
  ''' Closes without SaveSetting, so the entry keeps the values LoadSetting read.
  ''' </summary>
  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  ''' <summary>
  ''' Temporary matrix of the four points: row 0 is SP1 and row 1 is SP2, column 0 is attack and
  ''' column 1 is release.
  ''' </summary>
  Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
    Dim aadblARPoints(1, 1) As Double

    ' Also returns when LoadSetting's programmatic selection matches the unit already recorded.
    If mintSelectedIndex = cboUnit.SelectedIndex Then
      Exit Sub
    End If

    ' Values are read before SetARPointMinMax because the new bounds would clamp the old exponents
    ' and lose the real values.
    SaveARPoints(aadblARPoints)
    SetARPointMinMax()
    ConvertARPoints(aadblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)
    LoadARPoints(aadblARPoints)

    ' Recorded last so that ConvertARPoints above still receives the unit the values were in.
    mintSelectedIndex = cboUnit.SelectedIndex
  End Sub

  ''' <summary>
  ''' Fills the matrix through SaveARPoint, one mantissa/exponent control pair per cell, in the
  ''' layout used by the unit handler.
  ''' </summary>
  Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)
    aadblARPoints(0, 0) = SaveARPoint(nudSP1AM, nudSP1AE)
    aadblARPoints(0, 1) = SaveARPoint(nudSP1RM, nudSP1RE)
    aadblARPoints(1, 0) = SaveARPoint(nudSP2AM, nudSP2AE)
    aadblARPoints(1, 1) = SaveARPoint(nudSP2RM, nudSP2RE)
  End Sub

  ''' <summary>
  ''' The array is passed ByVal, but arrays are reference types, so writes to its elements reach the
  ''' caller's matrix.
  ''' </summary>
  Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)
    ' The second argument packs the old unit into the high 16 bits and the new unit into the low
    ' 16 bits: old 0 to new 1 gives 1, and old 1 to new 0 gives &H10000 (65536).
    aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
    aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
    aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
    aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), ((intOldUnit And &HFFFF) * &H10000 And &HFFFF0000) Or (intNewUnit And &HFFFF))
  End Sub

  ''' <summary>
  ''' Writes each converted value back into its mantissa/exponent pair through LoadARPoint, using
  ''' the same cell layout as SaveARPoints.
  ''' </summary>
  Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
    LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
    LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
    LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
    LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))
  End Sub

End Class
