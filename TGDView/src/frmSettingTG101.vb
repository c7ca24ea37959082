' Edits one entry of the shared gaudtSetting array in a dialog. LoadSetting copies the chosen
' entry into the combo boxes and splits each of the four set-point pressures into mantissa and
' exponent spinners. SaveSetting writes the controls back using the reverse mappings. The caller
' must run LoadSetting before showing the form, because mintNo picks the entry that SaveSetting
' overwrites. OK runs SaveSetting and closes with DialogResult.OK, while Cancel closes without
' writing. Changing the unit reads all four pressures, narrows the exponent limits for the new
' unit, converts the values and writes them back.
Imports System.Math
Public Class frmSettingTG101

    ''' <summary>
    ''' Index into gaudtSetting of the entry being edited. LoadSetting sets it, and every later read
    ''' and write of the entry uses it.
    ''' </summary>
    Private mintNo As Integer
    ''' <summary>
    ''' Unit index whose values the pressure spinners currently hold. The unit change handler
    ''' compares against it to detect a real change and passes it as the old unit when converting.
    ''' </summary>
    Private mintSelectedIndex As Integer

    '初期表示値をセットする
    Public Sub LoadSetting(ByVal intNo As Integer)
        Dim strTemp As String
        ' Separator between mantissa and exponent in the "0.00E+00" text produced below.
        Dim mark As Char = "E"
        Dim strElements() As String

        ' Display is one-based, so entry 0 shows as No.1.
        mintNo = intNo
        Me.Text = "ToughGauge 101 Setting No." & mintNo + 1
        lblTitle.Text = mintNo + 1

        '単位
        Select Case gaudtSetting(mintNo).bytUnit
            Case 0
                cboUnit.SelectedIndex = 0 'Pa
            Case 1
                cboUnit.SelectedIndex = 1 'torr
            Case 2
                cboUnit.SelectedIndex = 2 'mbar
            Case Else
                cboUnit.SelectedIndex = 0 'Pa
        End Select
        ' Exponent limits depend on the unit, so they are set before any exponent is loaded and
        ' clamped against them.
        SetARPointMinMax()
        '現在の設定された単位を保持する
        mintSelectedIndex = cboUnit.SelectedIndex

        Select Case gaudtSetting(mintNo).bytDegas
            Case 0
                cboDegas.SelectedIndex = 0 '加熱
            Case 1
                cboDegas.SelectedIndex = 1 '加熱＋電子衝撃
            Case Else
                cboDegas.SelectedIndex = 0 '加熱
        End Select

        Select Case gaudtSetting(mintNo).shtToughModeTemp
            Case 0
                cboToughModeTemp.SelectedIndex = 0 'Oｆｆ
            Case 300
                cboToughModeTemp.SelectedIndex = 1 '300
            Case 500
                cboToughModeTemp.SelectedIndex = 2 '500
            Case 700
                cboToughModeTemp.SelectedIndex = 3 '700
            Case 900
                cboToughModeTemp.SelectedIndex = 4 '900
            Case Else
                cboToughModeTemp.SelectedIndex = 2 '500
        End Select

        '--------------------------------------
        '  SP1リリースポイント
        '--------------------------------------
        strTemp = Format(gaudtSetting(mintNo).dblSP1ReleasePoint, "0.00E+00")
        ' For example 0.0015 formats as "1.50E-03" and splits into "1.50" and "-03", which CDec
        ' reads as 1.50 and -3.
        strElements = Split(strTemp, mark)

        '初期値
        nudSP1RM.Value = 1
        ' These defaults (mantissa 1, lowest allowed exponent) remain if the text does not split
        ' into exactly two parts.
        nudSP1RE.Value = nudSP1RE.Minimum

        If UBound(strElements) = 1 Then
            '仮数部
            If CDec(strElements(0)) > nudSP1RM.Maximum Or CDec(strElements(0)) < nudSP1RM.Minimum Then
                If CDec(strElements(0)) > nudSP1RM.Maximum Then
                    nudSP1RM.Value = nudSP1RM.Maximum
                Else
                    nudSP1RM.Value = nudSP1RM.Minimum
                End If
            Else
                nudSP1RM.Value = CDec(strElements(0))
            End If

            '指数部
            If CDec(strElements(1)) > nudSP1RE.Maximum Or CDec(strElements(1)) < nudSP1RE.Minimum Then
                If CDec(strElements(1)) > nudSP1RE.Maximum Then
                    nudSP1RE.Value = nudSP1RE.Maximum
                Else
                    nudSP1RE.Value = nudSP1RE.Minimum
                End If
            Else
                nudSP1RE.Value = CDec(strElements(1))
            End If
        End If

        '--------------------------------------
        '  SP1アタックポイント
        '--------------------------------------
        strTemp = Format(gaudtSetting(mintNo).dblSP1AtackPoint, "0.00E+00")
        ' Same split and clamp as the SP1 release point, applied to the SP1 attack point spinners.
        strElements = Split(strTemp, mark)

        '初期値
        nudSP1AM.Value = 1
        nudSP1AE.Value = nudSP1AE.Minimum

        If UBound(strElements) = 1 Then
            '仮数部
            If CDec(strElements(0)) > nudSP1AM.Maximum Or CDec(strElements(0)) < nudSP1AM.Minimum Then
                If CDec(strElements(0)) > nudSP1AM.Maximum Then
                    nudSP1AM.Value = nudSP1AM.Maximum
                Else
                    nudSP1AM.Value = nudSP1AM.Minimum
                End If
            Else
                nudSP1AM.Value = CDec(strElements(0))
            End If

            '指数部
            If CDec(strElements(1)) > nudSP1AE.Maximum Or CDec(strElements(1)) < nudSP1AE.Minimum Then
                If CDec(strElements(1)) > nudSP1AE.Maximum Then
                    nudSP1AE.Value = nudSP1AE.Maximum
                Else
                    nudSP1AE.Value = nudSP1AE.Minimum
                End If
            Else
                nudSP1AE.Value = CDec(strElements(1))
            End If
        End If

        '--------------------------------------
        '  SP2リリースポイント
        '--------------------------------------
        strTemp = Format(gaudtSetting(mintNo).dblSP2ReleasePoint, "0.00E+00")
        ' Same split and clamp, for the SP2 release point.
        strElements = Split(strTemp, mark)

        '初期値
        nudSP2RM.Value = 1
        nudSP2RE.Value = nudSP2RE.Minimum

        If UBound(strElements) = 1 Then
            '仮数部
            If CDec(strElements(0)) > nudSP2RM.Maximum Or CDec(strElements(0)) < nudSP2RM.Minimum Then
                If CDec(strElements(0)) > nudSP2RM.Maximum Then
                    nudSP2RM.Value = nudSP2RM.Maximum
                Else
                    nudSP2RM.Value = nudSP2RM.Minimum
                End If
            Else
                nudSP2RM.Value = CDec(strElements(0))
            End If

            '指数部
            If CDec(strElements(1)) > nudSP2RE.Maximum Or CDec(strElements(1)) < nudSP2RE.Minimum Then
                If CDec(strElements(1)) > nudSP2RE.Maximum Then
                    nudSP2RE.Value = nudSP2RE.Maximum
                Else
                    nudSP2RE.Value = nudSP2RE.Minimum
                End If
            Else
                nudSP2RE.Value = CDec(strElements(1))
            End If
        End If

        '--------------------------------------
        '  SP2アタックポイント
        '--------------------------------------
        strTemp = Format(gaudtSetting(mintNo).dblSP2AtackPoint, "0.00E+00")
        ' Same split and clamp, for the SP2 attack point.
        strElements = Split(strTemp, mark)

        '初期値
        nudSP2AM.Value = 1
        nudSP2AE.Value = nudSP2AE.Minimum

        If UBound(strElements) = 1 Then
            '仮数部
            If CDec(strElements(0)) > nudSP2AM.Maximum Or CDec(strElements(0)) < nudSP2AM.Minimum Then
                If CDec(strElements(0)) > nudSP2AM.Maximum Then
                    nudSP2AM.Value = nudSP2AM.Maximum
                Else
                    nudSP2AM.Value = nudSP2AM.Minimum
                End If
            Else
                nudSP2AM.Value = CDec(strElements(0))
            End If

            '指数部
            If CDec(strElements(1)) > nudSP2AE.Maximum Or CDec(strElements(1)) < nudSP2AE.Minimum Then
                If CDec(strElements(1)) > nudSP2AE.Maximum Then
                    nudSP2AE.Value = nudSP2AE.Maximum
                Else
                    nudSP2AE.Value = nudSP2AE.Minimum
                End If
            Else
                nudSP2AE.Value = CDec(strElements(1))
            End If
        End If

        txtName.Text = gaudtSetting(mintNo).strName
        ' Only 50 and 1000 are mapped; any other stored value shows as the first entry.
        Select Case gaudtSetting(mintNo).shtEmission
            Case 50
                cboEmission.SelectedIndex = 0 '50uA
            Case 1000
                cboEmission.SelectedIndex = 1 '1000uA
            Case Else
                cboEmission.SelectedIndex = 0 '50uA
        End Select


        ' Stored code and list index run opposite ways: code 3 shows entry 0 and code 2 shows
        ' entry 1. Codes 0, 1 and anything else also show entry 1, and SaveSetting writes back
        ' only 3 or 2 for these entries.
        Select Case gaudtSetting(mintNo).bytAnalog
            Case 2
                cboAnalog.SelectedIndex = 1 'ログ
            Case 3
                cboAnalog.SelectedIndex = 0 'リニア
            Case 0 'V3時点設定なし＝旧仕様＝Log
                cboAnalog.SelectedIndex = 1 'ログ
            Case 1 'V3時点設定なし＝旧仕様＝Log
                cboAnalog.SelectedIndex = 1 'ログ
            Case Else
                cboAnalog.SelectedIndex = 1 'ログ
        End Select

        ' Stored in degrees; any value other than 0, 90, 180 or 270 falls back to the first entry.
        Select Case gaudtSetting(mintNo).shtDispAngle
            Case 0
                cboDispAngle.SelectedIndex = 0 'ノーマル
            Case 90
                cboDispAngle.SelectedIndex = 1 '時計周りに90°
            Case 180
                cboDispAngle.SelectedIndex = 2 '時計周りに180°
            Case 270
                cboDispAngle.SelectedIndex = 3 '時計周りに270°
            Case Else
                cboDispAngle.SelectedIndex = 0 'ノーマル
        End Select
    End Sub

    'ARポイント入力時の範囲制限変更処理
    Private Sub SetARPointMinMax()
        ' Pa allows exponents -7 to 1, while torr and mbar both allow -9 to -1. With no unit
        ' selected the limits stay as they are. Changing a NumericUpDown's limits also pulls its
        ' current Value into the new range.
        Select Case cboUnit.SelectedIndex
            Case 0 'Pa
                nudSP1AE.Maximum = 1
                nudSP1AE.Minimum = -7
                nudSP1RE.Maximum = 1
                nudSP1RE.Minimum = -7
                nudSP2AE.Maximum = 1
                nudSP2AE.Minimum = -7
                nudSP2RE.Maximum = 1
                nudSP2RE.Minimum = -7
            Case 1 'torr
                nudSP1AE.Maximum = -1
                nudSP1AE.Minimum = -9
                nudSP1RE.Maximum = -1
                nudSP1RE.Minimum = -9
                nudSP2AE.Maximum = -1
                nudSP2AE.Minimum = -9
                nudSP2RE.Maximum = -1
                nudSP2RE.Minimum = -9

            Case 2 'mbar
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

    Public Sub SaveSetting()
        ' Unit index is stored directly, matching the 0/1/2 mapping in LoadSetting.
        gaudtSetting(mintNo).bytUnit = cboUnit.SelectedIndex
        ' A non-numeric entry such as the off choice stores 0, which LoadSetting maps back to list
        ' entry 0.
        If Not IsNumeric(cboToughModeTemp.Text) Then
            gaudtSetting(mintNo).shtToughModeTemp = 0
        Else
            gaudtSetting(mintNo).shtToughModeTemp = CShort(cboToughModeTemp.Text)
        End If
        gaudtSetting(mintNo).bytDegas = cboDegas.SelectedIndex 'デガス
        ' Each pressure is rebuilt from its spinners as text. For example, mantissa 1.5 and
        ' exponent -3 give "1.5E-3", which CDbl reads as 0.0015.
        gaudtSetting(mintNo).dblSP1ReleasePoint = CDbl(CStr(nudSP1RM.Value) & "E" & CStr(nudSP1RE.Value))
        gaudtSetting(mintNo).dblSP1AtackPoint = CDbl(CStr(nudSP1AM.Value) & "E" & CStr(nudSP1AE.Value))
        gaudtSetting(mintNo).dblSP2ReleasePoint = CDbl(CStr(nudSP2RM.Value) & "E" & CStr(nudSP2RE.Value))
        gaudtSetting(mintNo).dblSP2AtackPoint = CDbl(CStr(nudSP2AM.Value) & "E" & CStr(nudSP2AE.Value))
        gaudtSetting(mintNo).strName = txtName.Text '名前
        ' Emission and display angle come from the combo text, so those list entries must be
        ' numeric text that fits a Short.
        gaudtSetting(mintNo).shtEmission = CShort(cboEmission.Text)
        ' Inverse of the analog mapping in LoadSetting: list entry 0 stores 3 and entry 1 stores
        ' 2.
        Select Case CInt(cboAnalog.SelectedIndex)
            Case 0
                gaudtSetting(mintNo).bytAnalog = 3 'リニア
            Case 1
                gaudtSetting(mintNo).bytAnalog = 2 'Log
            Case Else
                gaudtSetting(mintNo).bytAnalog = 0 'Log
        End Select

        gaudtSetting(mintNo).shtDispAngle = CShort(cboDispAngle.Text) 'ディスプレイ角度
    End Sub

    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
    '------------------------
    '   OKボタンクリック
    '------------------------
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'フォームのデータを構造体に保存
        SaveSetting()
        ' SaveSetting runs first, so a caller that sees OK finds the entry already updated.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    '------------------------
    '   Cancelボタンクリック
    '------------------------
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        '変更を反映しない
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' Nothing is written to gaudtSetting here; edits exist only in the controls and are
        ' dropped.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Order matters here. The pressures are read while the spinners still hold the old unit, and
    ''' only then are the exponent limits changed, since changing them can clamp values. The saved
    ''' values are converted from mintSelectedIndex to the new index and written back.
    ''' mintSelectedIndex is updated last because the conversion needs it as the old unit.
    ''' </summary>
    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        ' Holds the four pressures. The first index is 0 for SP1 and 1 for SP2; the second is 0
        ' for attack and 1 for release.
        Dim aadblARPoints(1, 1) As Double

        '初期表示時
        If mintSelectedIndex = cboUnit.SelectedIndex Then
            ' Returns without converting when the selected index equals the unit the spinners
            ' already hold.
            Exit Sub
        End If

        '現在の表示をセーブ
        SaveARPoints(aadblARPoints)

        'ARの範囲を変更
        SetARPointMinMax()

        'ARポイントを新しい単位に変換
        ConvertARPoints(aadblARPoints, mintSelectedIndex, cboUnit.SelectedIndex)

        '設定値をリロード
        LoadARPoints(aadblARPoints)

        '現在の単位を保持する-----------------------------------
        mintSelectedIndex = cboUnit.SelectedIndex
        '------------------------------------------------------

    End Sub
    ''' <summary>
    ''' Reads each mantissa/exponent spinner pair through SaveARPoint into the array layout that
    ''' ConvertARPoints and LoadARPoints share.
    ''' </summary>
    Private Sub SaveARPoints(ByRef aadblARPoints(,) As Double)
        'SP1アタック圧力
        aadblARPoints(0, 0) = SaveARPoint(nudSP1AM, nudSP1AE)
        'SP1リリース圧力
        aadblARPoints(0, 1) = SaveARPoint(nudSP1RM, nudSP1RE)
        'SP2アタック圧力
        aadblARPoints(1, 0) = SaveARPoint(nudSP2AM, nudSP2AE)
        'SP2リリース圧力
        aadblARPoints(1, 1) = SaveARPoint(nudSP2RM, nudSP2RE)
    End Sub

    ''' <summary>
    ''' The array is passed ByVal, but arrays are reference types, so the caller sees the converted
    ''' elements. Each call packs the old unit into the upper 16 bits and the new unit into the
    ''' lower 16 bits. Because And binds tighter than Or, Pa (0) to torr (1) gives &amp;H00000001,
    ''' and torr (1) to mbar (2) gives &amp;H00010002.
    ''' </summary>
    Private Sub ConvertARPoints(ByVal aadblARPoints(,) As Double, ByVal intOldUnit As Integer, ByVal intNewUnit As Integer)

        'SP1アタック圧力
        aadblARPoints(0, 0) = ConvertARPoint(aadblARPoints(0, 0), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or intNewUnit And &HFFFF)
        'SP1リリース圧力
        aadblARPoints(0, 1) = ConvertARPoint(aadblARPoints(0, 1), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or intNewUnit And &HFFFF)


        'SP2アタック圧力
        aadblARPoints(1, 0) = ConvertARPoint(aadblARPoints(1, 0), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or intNewUnit And &HFFFF)
        'SP2リリース圧力
        aadblARPoints(1, 1) = ConvertARPoint(aadblARPoints(1, 1), ((intOldUnit And &HFFFF) * &H10000) And &HFFFF0000 Or intNewUnit And &HFFFF)
    End Sub

    ''' <summary>
    ''' Writes each converted value back to its spinner pair through LoadARPoint, after
    ''' SetARPointMinMax has set the new exponent limits.
    ''' </summary>
    Private Sub LoadARPoints(ByRef aadblARPoints(,) As Double)
        'SP1アタック圧力
        LoadARPoint(nudSP1AM, nudSP1AE, aadblARPoints(0, 0))
        'SP1リリース圧力
        LoadARPoint(nudSP1RM, nudSP1RE, aadblARPoints(0, 1))

        'SP2アタック圧力
        LoadARPoint(nudSP2AM, nudSP2AE, aadblARPoints(1, 0))
        'SP2リリース圧力
        LoadARPoint(nudSP2RM, nudSP2RE, aadblARPoints(1, 1))
    End Sub


End Class
