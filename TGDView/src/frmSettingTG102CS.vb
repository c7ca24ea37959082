''' <summary>
''' Edits one entry of the shared gaudtSetting array for a ToughGauge 102CS gauge through a dialog.
''' A caller runs LoadSetting with the entry index, which copies each stored field into the
''' controls. Unknown codes fall back to a default item, and set-point mantissas and exponents are
''' clamped to the spin-box limits. Each of the four set points is shown as a mantissa box and an
''' exponent box, and a unit change reconverts them by reading the boxes, changing their limits,
''' converting, then reloading. OK writes the controls back with SaveSetting and closes with an OK
''' result, while Cancel closes without touching gaudtSetting.
''' </summary>
Public Class frmSettingTG102CS
    'ToughGauge102 Setting 
    Dim mintNo As Integer
    ''' <summary>
    ''' Unit index the set-point boxes are currently expressed in; the unit change handler converts
    ''' from this unit to the newly selected one and then updates it.
    ''' </summary>
    Dim mintSelectedIndex As Integer

    Public Sub LoadSetting(ByVal intNo As Integer)
        mintNo = intNo

        Me.Text = "ToughGauge 102CS Setting No." & mintNo + 1
        lblTitle.Text = mintNo + 1
        If gaudtSetting(mintNo).blnIsEmission = False Then
            cboSensor.Enabled = True
        Else    '放電中は変更不能（変更すると放電が落ちる。）
            cboSensor.Enabled = False
        End If

        '単位
        Select Case gaudtSetting(mintNo).bytUnit
            ' Codes 0 to 2 map to the same combo index; any other stored code shows index 0.
            Case 0 : cboUnit.SelectedIndex = 0  'PA
            Case 1 : cboUnit.SelectedIndex = 1  'TORR
            Case 2 : cboUnit.SelectedIndex = 2  'mbar
            Case Else : cboUnit.SelectedIndex = 0 'PA
        End Select
        ' The exponent limits must match the loaded unit before the set points below are clamped
        ' against them: Pa allows -7 to 4, and Torr and mbar allow -9 to 2.
        SetARPointMinMax()
        ' Recorded only after the range is set, so a later unit change converts from the unit
        ' actually displayed.
        mintSelectedIndex = cboUnit.SelectedIndex  '単位の値を退避

        'デガス
        Select Case gaudtSetting(mintNo).bytDegas
            Case 0 : cboDegas.SelectedIndex = 0 '加熱
            Case 1 : cboDegas.SelectedIndex = 1 '加熱+電子衝撃
            Case Else : cboDegas.SelectedIndex = 0
        End Select

        'タフモード温度
        Select Case gaudtSetting(mintNo).shtToughModeTemp
            ' Stored temperatures 0, 300, 500, 700 and 900 map to items 0 to 4; any other value
            ' selects item 2, the 500 entry.
            Case 0 : cboToughModeTemp.SelectedIndex = 0
            Case 300 : cboToughModeTemp.SelectedIndex = 1
            Case 500 : cboToughModeTemp.SelectedIndex = 2
            Case 700 : cboToughModeTemp.SelectedIndex = 3
            Case 900 : cboToughModeTemp.SelectedIndex = 4
            Case Else : cboToughModeTemp.SelectedIndex = 2
        End Select

            Dim strRe As String
            Dim aryRe() As String

        '一旦指数指標に変換し、仮数部（小数点第2位）と指数部に分けて格納。
        strRe = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")

            ' The format gives one E, so 1.5E-3 becomes "1.50E-03" and splits into "1.50" and
            ' "-03". If the split does not give exactly two parts, the defaults set just below
            ' stay: mantissa 1 and the lowest allowed exponent.
            aryRe = Split(strRe, "E")
            'Sp1リリースポイントデータを表示
        nudSP1RM.Value = 1     '仮数部

        'リリースの双曲線表示例外処理　Start
        '常に最下段10^-7.5 Torr書き換え表示
        nudSP1RE.Value = nudSP1RE.Minimum
            ' The string parts are compared with the decimal limits by late-bound conversion, and
            ' an out-of-range part is clamped to the nearest limit rather than rejected. With the
            ' Pa limits, 2.50E-09 keeps mantissa 2.5, but its exponent -9 is raised to -7, so the
            ' point shows as 2.5E-07.
            If UBound(aryRe) = 1 Then
                If aryRe(0) > nudSP1RM.Maximum Or aryRe(0) < nudSP1RM.Minimum Then     '仮数部

                    If aryRe(0) > nudSP1RM.Maximum Then
                        nudSP1RM.Value = nudSP1RM.Maximum
                    Else
                        nudSP1RM.Value = nudSP1RM.Minimum
                    End If
                Else
                    nudSP1RM.Value = CDec(aryRe(0))
                End If

                If aryRe(1) > nudSP1RE.Maximum Or aryRe(1) < nudSP1RE.Minimum Then          '指数部

                    If aryRe(1) > nudSP1RE.Maximum Then
                        nudSP1RE.Value = nudSP1RE.Maximum
                    Else
                        nudSP1RE.Value = nudSP1RE.Minimum
                    End If
                Else
                    nudSP1RE.Value = CDec(aryRe(1))
                End If

            End If
            'リリースの双曲線表示例外処理　End

        '一旦指数指標に変換し、仮数部（小数点第2位）と指数部に分けて格納。
        strRe = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        ' The attack point goes through the same split-and-clamp steps as the release point above,
        ' using its own box pair.
        aryRe = Split(strRe, "E")

        '常に最下段10^-7.5 Torr書き換え表示
        nudSP1AM.Value = 1 '仮数部
        nudSP1AE.Value = nudSP1AE.Minimum
        'アタックの双曲線表示例外処理　Start
            If UBound(aryRe) = 1 Then
                If aryRe(0) > nudSP1AM.Maximum Or aryRe(0) < nudSP1AM.Minimum Then     '仮数部

                    If aryRe(0) > nudSP1AM.Maximum Then
                        nudSP1AM.Value = nudSP1AM.Maximum
                    Else
                        nudSP1AM.Value = nudSP1AM.Minimum
                    End If
                Else
                    nudSP1AM.Value = CDec(aryRe(0))
                End If

                If aryRe(1) > nudSP1AE.Maximum Or aryRe(1) < nudSP1AE.Minimum Then       '指数部

                    If aryRe(1) > nudSP1AE.Maximum Then
                        nudSP1AE.Value = nudSP1AE.Maximum
                    Else
                        nudSP1AE.Value = nudSP1AE.Minimum
                    End If
                Else
                    nudSP1AE.Value = CDec(aryRe(1))
                End If

            End If
            'アタックの双曲線表示例外処理　End

        '一旦指数指標に変換し、仮数部（小数点第2位）と指数部に分けて格納。
        strRe = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
            ' SP2 repeats the SP1 steps with the SP2 boxes, so its exponents follow the same unit
            ' limits.
            aryRe = Split(strRe, "E")
            'Sp2リリースポイントデータを表示
        nudSP2RM.Value = 1     '仮数部

        'リリースの双曲線表示例外処理　Start
        '常に最下段10^-7.5 Torr書き換え表示
        nudSP2RE.Value = nudSP2RE.Minimum
            If UBound(aryRe) = 1 Then
                If aryRe(0) > nudSP2RM.Maximum Or aryRe(0) < nudSP2RM.Minimum Then     '仮数部

                    If aryRe(0) > nudSP2RM.Maximum Then
                        nudSP2RM.Value = nudSP2RM.Maximum
                    Else
                        nudSP2RM.Value = nudSP2RM.Minimum
                    End If
                Else
                    nudSP2RM.Value = CDec(aryRe(0))
                End If

                If aryRe(1) > nudSP2RE.Maximum Or aryRe(1) < nudSP2RE.Minimum Then          '指数部

                    If aryRe(1) > nudSP2RE.Maximum Then
                        nudSP2RE.Value = nudSP2RE.Maximum
                    Else
                        nudSP2RE.Value = nudSP2RE.Minimum
                    End If
                Else
                    nudSP2RE.Value = CDec(aryRe(1))
                End If

            End If
            'リリースの双曲線表示例外処理　End

        '一旦指数指標に変換し、仮数部（小数点第2位）と指数部に分けて格納。
        strRe = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        aryRe = Split(strRe, "E")

        '常に最下段10^-7.5 Torr書き換え表示
        nudSP2AM.Value = 1 '仮数部
        nudSP2AE.Value = nudSP2AE.Minimum
        'アタックの双曲線表示例外処理　Start
            If UBound(aryRe) = 1 Then
                If aryRe(0) > nudSP2AM.Maximum Or aryRe(0) < nudSP2AM.Minimum Then     '仮数部

                    If aryRe(0) > nudSP2AM.Maximum Then
                        nudSP2AM.Value = nudSP2AM.Maximum
                    Else
                        nudSP2AM.Value = nudSP2AM.Minimum
                    End If
                Else
                    nudSP2AM.Value = CDec(aryRe(0))
                End If

                If aryRe(1) > nudSP2AE.Maximum Or aryRe(1) < nudSP2AE.Minimum Then       '指数部

                    If aryRe(1) > nudSP2AE.Maximum Then
                        nudSP2AE.Value = nudSP2AE.Maximum
                    Else
                        nudSP2AE.Value = nudSP2AE.Minimum
                    End If
                Else
                    nudSP2AE.Value = CDec(aryRe(1))
                End If

            End If
            'アタックの双曲線表示例外処理　End

        'ガス種
        Select Case gaudtSetting(mintNo).bytGas
            ' Codes 0 to 3 are used directly as the index, and others fall back to 3. Item 3 is
            ' the one that enables the Ion and Pirani correction boxes through
            ' cboGAS_SelectedIndexChanged.
            Case 0, 1, 2, 3 : cboGAS.SelectedIndex = gaudtSetting(mintNo).bytGas
            Case Else : cboGAS.SelectedIndex = 3
        End Select

        'TG101イオンガウジング補正値
        If CDec(gaudtSetting(mintNo).dblIon) >= nudIon.Minimum And CDec(gaudtSetting(mintNo).dblIon) <= nudIon.Maximum Then _
        nudIon.Value = CDec(gaudtSetting(mintNo).dblIon) Else nudIon.Value = 0.01D
        'TG101ピラニガウジング補正値
        If CDec(gaudtSetting(mintNo).dblPirani) >= nudPirani.Minimum And CDec(gaudtSetting(mintNo).dblPirani) <= nudPirani.Maximum Then _
        nudPirani.Value = CDec(gaudtSetting(mintNo).dblPirani) Else nudPirani.Value = 0.01D
        '名前
        txtName.Text = gaudtSetting(mintNo).strName

        '放射
        Select Case gaudtSetting(mintNo).shtEmission
            Case 0 : cboEmission.SelectedIndex = 0
            Case 1 : cboEmission.SelectedIndex = 1
            Case Else : cboEmission.SelectedIndex = 0
        End Select

        'アナログ出力
        Select Case gaudtSetting(mintNo).bytAnalog
            ' Only stored code 3 selects item 0; codes 0, 1, 2 and any other value select item 1.
            ' SaveSetting writes item 1 back as 2, so a stored 0 or 1 becomes 2 after OK.
            Case 2 : cboAnalog.SelectedIndex = 1
            Case 3 : cboAnalog.SelectedIndex = 0
            Case 0 : cboAnalog.SelectedIndex = 1

            Case 1 : cboAnalog.SelectedIndex = 1
            Case Else : cboAnalog.SelectedIndex = 1
        End Select

        'センサー
        Select Case gaudtSetting(mintNo).bytSensor
            ' Codes 0 and 1 map directly; anything else shows item 0.
            Case 0 : cboSensor.SelectedIndex = 0 'COMBI
            Case 1 : cboSensor.SelectedIndex = 1 'SINGLE
            Case Else : cboSensor.SelectedIndex = 0 'COMBI
        End Select

        '平均化個数
        Select Case gaudtSetting(mintNo).bytAverageNumberIndex
            ' Indexes 0 to 4 are used as they are; any other value resets to item 0.
            Case 0, 1, 2, 3, 4 : cboAverageNumber.SelectedIndex = gaudtSetting(mintNo).bytAverageNumberIndex
            Case Else : cboAverageNumber.SelectedIndex = 0 '初期値
        End Select

    End Sub

    ''' <summary>
    ''' Sets the limits of all four exponent boxes from the selected unit. An index other than 0, 1
    ''' or 2 leaves the previous limits in place.
    ''' </summary>
    Private Sub SetARPointMinMax()
        Select Case cboUnit.SelectedIndex
            Case 0  'Pa
                nudSP1AE.Maximum = 4
                nudSP1AE.Minimum = -7
                nudSP1RE.Maximum = 4
                nudSP1RE.Minimum = -7
                nudSP2AE.Maximum = 4
                nudSP2AE.Minimum = -7
                nudSP2RE.Maximum = 4
                nudSP2RE.Minimum = -7
            Case 1, 2  'TORR mbar
                nudSP1AE.Maximum = 2
                nudSP1AE.Minimum = -9
                nudSP1RE.Maximum = 2
                nudSP1RE.Minimum = -9
                nudSP2AE.Maximum = 2
                nudSP2AE.Minimum = -9
                nudSP2RE.Maximum = 2
                nudSP2RE.Minimum = -9
        End Select

    End Sub

    ''' <summary>
    ''' Copies every control back into gaudtSetting(mintNo), storing combo indexes as codes, so item
    ''' order must match the codes LoadSetting maps. Each set point is rebuilt as text such as
    ''' "2.5E-7" from its mantissa and exponent boxes and converted to a number when assigned.
    ''' </summary>
    Public Sub SaveSetting()
        '単位
        gaudtSetting(mintNo).bytUnit = cboUnit.SelectedIndex    '数値に変換されて保存@ヘルプ参照
        'タフモード温度
        If IsNumeric(cboToughModeTemp.Text) = False Then
            ' The temperature is taken from the item text rather than its index; text that is not
            ' numeric stores 0.
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            gaudtSetting(mintNo).shtToughModeTemp = CShort(cboToughModeTemp.Text)
        End If
        'デガス
        gaudtSetting(mintNo).bytDegas = cboDegas.SelectedIndex
        'SP1リリースポイント
        gaudtSetting(mintNo).dblSP1ReleasePoint = CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value)
        'SP1アタックポイント(数値を変換して保存する)
        gaudtSetting(mintNo).dblSP1AtackPoint = CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value)
        'SP2リリースポイント
        gaudtSetting(mintNo).dblSP2ReleasePoint = CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value)
        'SP2アタックポイント(数値を変換して保存する)
        gaudtSetting(mintNo).dblSP2AtackPoint = CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value)
        'ガス種
        gaudtSetting(mintNo).bytGas = cboGAS.SelectedIndex
        'TG101イオンガウジング補正値
        gaudtSetting(mintNo).dblIon = CDbl(nudIon.Value)
        'TG101ピラニガウジング補正値
        gaudtSetting(mintNo).dblPirani = CDbl(nudPirani.Value)
        '名前
        gaudtSetting(mintNo).strName = txtName.Text
        '放射
        gaudtSetting(mintNo).shtEmission = cboEmission.SelectedIndex
        'アナログ出力
        Select Case cboAnalog.SelectedIndex
            ' This is the inverse of the load mapping: item 0 stores 3, item 1 stores 2, and no
            ' selection (-1) stores 0.
            Case 0 : gaudtSetting(mintNo).bytAnalog = 3
            Case 1 : gaudtSetting(mintNo).bytAnalog = 2
            Case Else : gaudtSetting(mintNo).bytAnalog = 0
        End Select
        'センサー
        gaudtSetting(mintNo).bytSensor = cboSensor.SelectedIndex
        '平均化個数
        gaudtSetting(mintNo).bytAverageNumberIndex = cboAverageNumber.SelectedIndex

    End Sub

    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Saving before closing means the caller sees an edited entry only when the result is OK.
        SaveSetting()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' gaudtSetting is left unchanged, because controls are copied back only in SaveSetting.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged

        ' Row 0 holds SP1 and row 1 holds SP2; column 0 is the attack point and column 1 the
        ' release point.
        Dim aadblARPoints(2, 1) As Double

        '単位が変わった時に値を変換する
        If mintSelectedIndex <> cboUnit.SelectedIndex Then
            ' The values are read before SetARPointMinMax changes the limits, because a
            ' NumericUpDown clamps its Value to new limits. Otherwise an exponent such as -8 in
            ' Torr would become -7 before conversion to Pa.
            SaveARPoints(aadblARPoints)     'アタック/リリースポイント        '仮数部×10^指数部にして格納
            SetARPointMinMax()
            ' Converts from the previous unit to the new one; LoadARPoints then splits the results
            ' back into the re-ranged boxes.
            ConvertARPoints(aadblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)
            LoadARPoints(aadblARPoints)     'アタック/リリースポイント
            ' Updated last so the next change converts from this unit. Reselecting the same unit
            ' fails the check above and leaves the values untouched.
            mintSelectedIndex = cboUnit.SelectedIndex
        End If

    End Sub

    '''<summary>アタック/リリースポイント取得  
    ''' 仮数部×10^指数部にして格納 </summary>
    Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)

        '仮数部×10^指数部にして格納
        aadblARPoints(0, 0) = SaveARPoint(nudSP1AM, nudSP1AE)
        ' SaveARPoint gets each mantissa box with its exponent box, and the results fill the array
        ' in the layout ConvertARPoints and LoadARPoints expect.
        aadblARPoints(0, 1) = SaveARPoint(nudSP1RM, nudSP1RE)
        aadblARPoints(1, 0) = SaveARPoint(nudSP2AM, nudSP2AE)
        aadblARPoints(1, 1) = SaveARPoint(nudSP2RM, nudSP2RE)

    End Sub

    '''<summary>SP1,2A/Rポイントを変換する</summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)

        ' The old unit goes in the upper 16 bits and the new unit in the lower 16: Pa (0) to Torr
        ' (1) gives &H00000001, and Torr (1) to mbar (2) gives &H00010002. The array is passed
        ' ByVal, but it is a reference type, so the caller sees the converted elements.
        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or (intNewUnit And &HFFFF))

    End Sub

    '''<summary>アタック/リリースポイント設定  
    ''' 仮数部と指数部に分けて格納</summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)

        ' Each number is split back into the same mantissa and exponent box pair that SaveARPoints
        ' read it from.
        LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))
        LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))

    End Sub

    Private Sub cboGAS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGAS.SelectedIndexChanged
        ' Only gas item 3 lets the user edit the Ion and Pirani correction factors. For other
        ' items the boxes are disabled, but SaveSetting still stores their values.
        If cboGAS.SelectedIndex = 3 Then
            nudIon.Enabled = True
            nudPirani.Enabled = True
        Else
            nudIon.Enabled = False
            nudPirani.Enabled = False
        End If
    End Sub

    Private Sub nudSP2RE_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudSP2RE.ValueChanged

    End Sub
End Class
