' タフゲージ設定: 機種ごとの設定画面がゲージの設定を読んで開き、OK で書き戻す
Public Class SettingTests

    ' 開く設定画面それぞれに subAct を行う(画面のコントロールは遅延バインディングで触る)
    Private Shared Function EachDialog(ByVal intCount As Integer, ByVal subAct As Action(Of Object)) As Action(Of Form)()
        ' Returns intCount identical handlers, one per dialog opened. The wrapper passes each form
        ' as Object, so subAct reaches controls by late binding, since each model's dialog is a
        ' different class.
        Return Enumerable.Repeat(Of Action(Of Form))(Sub(f) subAct(f), intCount).ToArray()
    End Function

    Private Shared Sub Cancel(ByVal objForm As Object)
        ' Setting DialogResult on a modal form closes it without OK, so nothing is written.
        objForm.DialogResult = DialogResult.Cancel
    End Sub

    ' 入力欄(枠の中も)
    Private Shared Iterator Function AllControls(ByVal objParent As Control) As IEnumerable(Of Control)
        ' Walks the control tree but does not descend into input controls themselves, so a
        ' NumericUpDown's inner edit box is not listed. UpDownBase also covers DomainUpDown.
        For Each objControl As Control In objParent.Controls
            If TypeOf objControl Is ComboBox OrElse TypeOf objControl Is UpDownBase OrElse TypeOf objControl Is TrackBar OrElse TypeOf objControl Is TextBox Then
                Yield objControl
            Else
                For Each objChild As Control In AllControls(objControl)
                    Yield objChild
                Next
            End If
        Next
    End Function

    ' 見えている入力欄の値(名前順)
    Private Shared Function Shown(ByVal objForm As Form) As String
        ' Sorting by name gives a stable "name=value" string that two openings of the same dialog
        ' can be compared by. Combos give their index, NumericUpDown and TrackBar their Value, and
        ' others their Text. Hidden fields are left out.
        Return String.Join(" ", AllControls(objForm).Where(Function(c) c.Visible).OrderBy(Function(c) c.Name).Select(
            Function(c) c.Name & "=" & If(TypeOf c Is ComboBox, CStr(CType(c, ComboBox).SelectedIndex),
                                       If(TypeOf c Is NumericUpDown, CStr(CType(c, NumericUpDown).Value),
                                       If(TypeOf c Is TrackBar, CStr(CType(c, TrackBar).Value), c.Text)))))
    End Function

    ' 見えて触れる入力欄を全部別の値にする(選択欄が先: 選択で触れる欄が変わる。単位は除く: 変えると SP が換算される)
    Private Shared Sub ChangeAll(ByVal objForm As Form)
        ' The key is False for combos, and False sorts before True, so combos come first. cboUnit
        ' is excluded.
        Dim lstControls As List(Of Control) = AllControls(objForm).Where(Function(c) c.Name <> "cboUnit").OrderBy(Function(c) TypeOf c IsNot ComboBox).ToList()
        For Each objControl As Control In lstControls
            ' Visible and Enabled are checked as each control is reached, not when the list is
            ' built, because an earlier combo change can show, hide or enable later fields.
            If Not objControl.Visible OrElse Not objControl.Enabled Then Continue For
            If TypeOf objControl Is ComboBox Then
                Dim cboBox As ComboBox = CType(objControl, ComboBox)
                ' Moves to the next item and wraps, e.g. 3 items at index 2 go to 0; an unselected
                ' box (-1) goes to 0.
                cboBox.SelectedIndex = (cboBox.SelectedIndex + 1) Mod cboBox.Items.Count
            ElseIf TypeOf objControl Is NumericUpDown Then
                Dim nudBox As NumericUpDown = CType(objControl, NumericUpDown)
                ' E.g. Minimum 0, Maximum 9.99, 2 decimals gives 3.33, a value that differs from a
                ' typical default.
                nudBox.Value = Math.Round((nudBox.Minimum + nudBox.Maximum) / 3, nudBox.DecimalPlaces)
            ElseIf TypeOf objControl Is TrackBar Then
                Dim tbBar As TrackBar = CType(objControl, TrackBar)
                ' Integer division, e.g. range 0–10 gives 3.
                tbBar.Value = (tbBar.Minimum + tbBar.Maximum) \ 3
            Else
                ' Every other visible, enabled field (text boxes, DomainUpDown) gets the same
                ' text.
                objControl.Text = "Line A"
            End If
        Next
    End Sub

    ' 機種ごとの設定画面がゲージの値(SP1 リリース 2.00E-03 Pa / ピラニ 2 Pa)で開き、単位の変更が書き戻される
    <TestCase("TG100", "TG101", "TG102S")>
    <TestCase("TG102C", "TG200", "TG200C")>
    <TestCase("TG200P", "TG201C", "TG201P")>
    <TestCase("TG300C", "TG300P", "TG301C")>
    <TestCase("CCTG100S", "CCTG200")>
    Public Sub SettingOpensModelDialogAndWritesBack(ParamArray astrModels() As String)
        ' Channel n holds model n, and one dialog opens per channel.
        Dim intCount As Integer = astrModels.Length
        Dim lstSeen As New List(Of String)
        Using objGauges As New Gauges(astrModels)
            RunMain(objGauges.strPort, intCount,
                Sub(v)
                    Dim objModals As Modals = Press(v.cmdSetting, EachDialog(intCount,
                        Sub(f)
                            ' Records the form class, the SP1 release mantissa and the unit as the
                            ' dialog opened. CDbl turns 2.00D into "2", giving e.g.
                            ' "frmSettingTG100 2 Pa".
                            lstSeen.Add(f.GetType().Name & " " & CDbl(f.nudSP1RM.Value) & " " & f.cboUnit.Text)
                            ' Unit index 1 is Torr, as the second pass and the PRS TORR commands
                            ' show.
                            f.cboUnit.SelectedIndex = 1
                            f.cmdOK.PerformClick()
                        End Sub))
                    Assert.That(objModals.Texts, [Is].Empty)
                    ' 読み直すと Torr
                    Press(v.cmdSetting, EachDialog(intCount,
                        Sub(f)
                            lstSeen.Add(f.GetType().Name & " " & f.cboUnit.Text)
                            Cancel(f)
                        End Sub))
                End Sub)
            ' The TG102C gauge uses frmSettingTG102CS; every other model uses "frmSetting" plus
            ' the model name.
            Dim astrForms = astrModels.Select(Function(m) "frmSetting" & If(m = "TG102C", "TG102CS", m))
            ' Order matters: all first-pass entries in channel order, then all second-pass
            ' entries.
            Assert.That(lstSeen, [Is].EqualTo(astrForms.Select(Function(s) s & " 2 Pa").Concat(astrForms.Select(Function(s) s & " Torr"))))
            ' Each channel n must have received "CHn:PRS TORR".
            Assert.That(objGauges.Received(), [Is].SupersetOf(Enumerable.Range(1, intCount).Select(Function(n) "CH" & n & ":PRS TORR")))
        End Using
    End Sub

    ' 読んだ設定を画面で全部変えて書き、読み直すと変えた値が戻る
    <TestCase("TG201C", "CCTG200", "TG200")>
    <TestCase("TG100", "TG301C", "CCTG100S")>
    Public Sub SettingsRoundTripThroughTheGauge(ParamArray astrModels() As String)
        ' lstSet holds what each dialog showed after editing; lstRead holds what it showed when
        ' reopened.
        Dim lstSet As New List(Of String), lstRead As New List(Of String)
        Using objGauges As New Gauges(astrModels)
            RunMain(objGauges.strPort, 3,
                Sub(v)
                    Dim objModals As Modals = Press(v.cmdSetting, EachDialog(3,
                        Sub(f)
                            ChangeAll(f)
                            ' Captured after ChangeAll and before OK, so it includes any display
                            ' changes caused by the edits themselves.
                            lstSet.Add(Shown(f))
                            f.cmdOK.PerformClick()
                        End Sub))
                    Assert.That(objModals.Texts, [Is].Empty)
                    Press(v.cmdSetting, EachDialog(3,
                        Sub(f)
                            lstRead.Add(Shown(f))
                            Cancel(f)
                        End Sub))
                End Sub)
        End Using
        ' Equal lists mean every visible changed value survived writing to the gauge and reading
        ' it back.
        Assert.That(lstRead, [Is].EqualTo(lstSet))
    End Sub

    ' TG301C のアナログ出力(仮数/指数/対数/複合リニア = MAN/EXP/LOG/LIN)と測定制御(ノーマル/電気信号 = NOR/EXT):
    '    ゲージのコードの項目が表示され、選んだ項目のコードが送られる。画面にない平均回数と通信速度はゲージのまま戻る。
    '    ゲージの感度がつまみの範囲(0.10～3.00)の外でも画面は開く
    <TestCase(2, 1)>
    Public Sub TG301CAnalogAndMeasureControlMatchTheGauge(intAnalog As Integer, intControl As Integer)
        ' These arrays run parallel to the item arrays below: a gauge code and its combo text
        ' share an index, e.g. index 2 is LOG and the third analog item.
        Dim astrOut() As String = {"MAN", "EXP", "LOG", "LIN"}, astrEct() As String = {"NOR", "EXT"}
        Dim astrOutItem() As String = {"仮数", "指数", "対数", "複合リニア"}, astrEctItem() As String = {"ノーマル", "電気信号"}
        Dim strShown As String = ""
        Dim intSent As Integer
        Using objGauges As New Gauges("TG301C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    ' Sets the gauge directly on channel 0, so the dialog has to read these values
                    ' from it.
                    v.PublicSendCommand(0, "OUT " & astrOut(intAnalog))
                    v.PublicSendCommand(0, "ECT " & astrEct(intControl))
                    ' Sets the average count and baud rate, which the dialog does not show, and a
                    ' sensitivity below the slider's range.
                    For Each strCommand As String In {"AVE USR", "AVE USR 30", "BPS 9600", "SNS 0.05"}
                        v.PublicSendCommand(0, strCommand)
                    Next
                    ' The baseline lets the later check look only at commands sent after the
                    ' dialog opened.
                    intSent = objGauges.Received().Length
                    Press(v.cmdSetting, EachDialog(1,
                        Sub(f)
                            strShown = f.cboAnalog.Text & " " & f.cboMeasureControl.Text & " " & f.lblUserSensitivityValue.Text
                            ' (2 + 1) Mod 4 = 3 selects LIN; index 3 would wrap to 0.
                            f.cboAnalog.SelectedIndex = (intAnalog + 1) Mod 4
                            ' Flips between the two control items.
                            f.cboMeasureControl.SelectedIndex = 1 - intControl
                            f.cmdOK.PerformClick()
                        End Sub))
                End Sub)
            ' A gauge sensitivity of 0.05 is displayed as 0.10, the bottom of the slider's range.
            Assert.That(strShown, [Is].EqualTo(astrOutItem(intAnalog) & " " & astrEctItem(intControl) & " 0.10"))
            Assert.That(objGauges.Received(), Does.Contain("CH1:OUT " & astrOut((intAnalog + 1) Mod 4)).And.Contain("CH1:ECT " & astrEct(1 - intControl)))
            ' The dialog must send back the gauge's own average count and baud rate even though it
            ' never shows them.
            Assert.That(objGauges.Received().Skip(intSent), Does.Contain("CH1:AVE USR 30").And.Contain("CH1:BPS 9600"))
        End Using
    End Sub

    ' 測定制御を書く機種はゲージの測定制御を読んで開き(TG300C: 電気信号)、適用でそのまま書き戻す
    <Test>
    Public Sub MeasureControlIsReadForEveryModelThatWritesIt()
        Dim strShown As String = ""
        Using objGauges As New Gauges("TG300C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    ' The gauge starts on EXT, so the dialog must show the value it read, not a
                    ' default.
                    v.PublicSendCommand(0, "ECT EXT")
                    Press(v.cmdSetting, EachDialog(1,
                        Sub(f)
                            strShown = f.cboMeasureControl.Text
                            f.cmdOK.PerformClick()
                        End Sub))
                End Sub)
            Assert.That(strShown, [Is].EqualTo("電気信号"))
            ' The last ECT command is the one sent on OK, and it writes EXT back unchanged.
            Assert.That(objGauges.Received().Last(Function(l) l.StartsWith("CH1:ECT ")), [Is].EqualTo("CH1:ECT EXT"))
        End Using
    End Sub

    ' ゲージのないチャンネルは「接続機器がありません」、ログ取得中は設定を断る
    <Test>
    Public Sub SettingWithoutGaugeOrWhileLoggingIsRefused()
        Using objGauges As New Gauges("none")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    ' The message names the channel, No.1, that has no gauge.
                    Assert.That(Press(v.cmdSetting).Texts, [Is].EqualTo({"No.1:接続機器がありません。ポート設定を確認してください。"}))
                    ' 通信できないと聞かれるので続ける
                    Press(v.cmdStartGraph, Modals.Answer(DialogResult.Yes))
                    ' Setting is tried while polling runs; stopping before the assertion means
                    ' polling ends even if the assertion fails.
                    Dim objModals As Modals = Press(v.cmdSetting)
                    Press(v.cmdStopGraph)
                    Assert.That(objModals.Texts.Single(), Does.StartWith("ログ取得中はタフゲージ設定を行うことができません。"))
                End Sub)
        End Using
    End Sub

    ' SP の書き込み順: 新アタックが旧リリース以下ならアタックから、越えればリリースから。
    ' アタック > リリースは送らずに失敗を知らせる(残りの設定は送る)
    <Test>
    Public Sub SetPointOrderFollowsTheOldReleasePoint()
        Dim objModals As Modals = Nothing
        Using objGauges As New Gauges("TG102C", "TG301C", "TG102C")
            RunMain(objGauges.strPort, 3,
                Sub(v)
                    ' Each row is attack mantissa, attack exponent, release mantissa, release
                    ' exponent. Row 1: attack 5E-3 exceeds the old release 2E-3, so release goes
                    ' first. Row 2: 5E-4 does not exceed it, so attack goes first. Row 3: attack
                    ' 3E-3 is above release 2E-3, so the pair is invalid.
                    Dim aintSP1(,) As Integer = {{5, -3, 8, -3}, {5, -4, 8, -4}, {3, -3, 2, -3}}
                    Dim intNo As Integer = 0
                    objModals = Press(v.cmdSetting, EachDialog(3,
                        Sub(f)
                            f.nudSP1AM.Value = aintSP1(intNo, 0) : f.nudSP1AE.Value = aintSP1(intNo, 1)
                            f.nudSP1RM.Value = aintSP1(intNo, 2) : f.nudSP1RE.Value = aintSP1(intNo, 3)
                            ' The same handler runs for each dialog in channel order, so intNo
                            ' selects that channel's row.
                            intNo += 1
                            f.cmdOK.PerformClick()
                        End Sub))
                End Sub)
            Dim lstSent As List(Of String) = objGauges.Received().ToList()
            ' 旧リリース 2.00E-03 Pa を越える: リリースが先
            Assert.That(lstSent.IndexOf("CH1:SP1 R 8.00 E-03"), [Is].GreaterThanOrEqualTo(0).And.LessThan(lstSent.IndexOf("CH1:SP1 A 5.00 E-03")))
            ' 越えない: アタックが先(TG301C は空白なしの書式)
            Assert.That(lstSent.IndexOf("CH2:SP1 A 5.00E-04"), [Is].GreaterThanOrEqualTo(0).And.LessThan(lstSent.IndexOf("CH2:SP1 R 8.00E-04")))
            ' Channel 3's invalid SP1 pair is never sent.
            Assert.That(lstSent.Where(Function(l) l.StartsWith("CH3:SP1 A ") OrElse l.StartsWith("CH3:SP1 R ")), [Is].Empty)
            ' Channel 3's other settings, such as SP2, are still sent.
            Assert.That(lstSent, Does.Contain("CH3:SP2 A 1.00 E-02"))
            ' One failure message is shown across the three dialogs.
            Assert.That(objModals.Texts, [Is].EqualTo({"正しく設定できませんでした。"}))
        End Using
    End Sub

    ' ガス USER: イオン係数(TG102S)、ピラニ係数(TG200P)、両方(TG301C)を送り、読み直すと USER と係数が出る
    <Test>
    Public Sub UserGasSendsAndReadsItsFactors()
        Dim lstSeen As New List(Of String)
        Using objGauges As New Gauges("TG102S", "TG200P", "TG301C")
            RunMain(objGauges.strPort, 3,
                Sub(v)
                    Press(v.cmdSetting, EachDialog(3,
                        Sub(f)
                            ' Index 3 is USER, as the read-back text shows; both factors are set
                            ' whatever the model.
                            f.cboGAS.SelectedIndex = 3
                            f.nudIon.Value = 0.25D
                            f.nudPirani.Value = 2.5D
                            f.cmdOK.PerformClick()
                        End Sub))
                    Press(v.cmdSetting, EachDialog(3,
                        Sub(f)
                            ' A factor is recorded only when its field is visible, so TG102S shows
                            ' only the ion factor and TG200P only the Pirani factor.
                            lstSeen.Add(f.cboGAS.Text & If(f.nudIon.Visible, " " & CDbl(f.nudIon.Value), "") & If(f.nudPirani.Visible, " " & CDbl(f.nudPirani.Value), ""))
                            Cancel(f)
                        End Sub))
                End Sub)
            Assert.That(lstSeen, [Is].EqualTo({"USER 0.25", "USER 2.5", "USER 0.25 2.5"}))
            Dim astrSent() As String = objGauges.Received()
            Assert.That(astrSent, [Is].SupersetOf({"CH1:GAS USR", "CH2:GAS USR", "CH3:GAS USR"}))
            ' The ion factor is sent without its leading zero (".25"); TG301C receives both
            ' factors, ion first.
            Assert.That(astrSent.Where(Function(l) l.Contains(":GAS ") AndAlso l.Contains("USR ")),
                        [Is].EqualTo({"CH1:GAS IUSR .25", "CH2:GAS PUSR 2.5", "CH3:GAS IUSR .25", "CH3:GAS PUSR 2.5"}))
        End Using
    End Sub

    ' ERROR を含む返事は拒否: 「正しく設定できませんでした」(代役は設定コマンドをそのまま返すので名前 ERROR で拒否になる)
    <Test>
    Public Sub RejectedReplyShowsFailure()
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    Dim objModals As Modals = Press(v.cmdSetting, EachDialog(1,
                        Sub(f)
                            ' The gauge echoes the setting commands it receives, so this name puts
                            ' ERROR into a reply.
                            f.txtName.Text = "ERROR"
                            f.cmdOK.PerformClick()
                        End Sub))
                    Assert.That(objModals.Texts, [Is].EqualTo({"正しく設定できませんでした。"}))
                End Sub)
        End Using
    End Sub

End Class
