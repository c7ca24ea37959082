' 調整: 調整画面(frmAdjustTG102CS)のコマンドがゲージに届き、結果が画面に出る
Imports System.Runtime.ExceptionServices

Public Class AdjustTests

    ' 温度・Full Scale・Zero Offset の設定ボタンとオートエミッションを押すと、ゲージが値を記憶し、開き直すとその値が出る
    <Test>
    Public Sub AdjustDialogSetsTheGauge()
        ' One TG200C gauge is created, so every command asserted below goes out as CH1.
        Using objGauges As New Gauges("TG200C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    Measure(v)
                    ' Each element of the expected array is the joined message text from one
                    ' button press, in the order the buttons are named. The temperature message
                    ' echoes the 23.5 that PressInAdjust typed in before pressing.
                    Assert.That(PressInAdjust(v, "cmdTempSensor", "cmdFullScale", "cmdZeroOffset", "btnAEMSetting"),
                                [Is].EqualTo({"温度設定:23.5℃", "調整を行いました。", "調整を行いました。", "設定しました。"}))
                    ' A second, freshly opened dialog must show the values, so they come back from
                    ' the gauge rather than from the first dialog's controls.
                    Adjust(v, Sub(a)
                                  Assert.That({a.nudTempSensor.Value, a.nudFullScale.Value, a.nudZeroOffsetA.Value, a.nudZeroOffsetE.Value},
                                              [Is].EqualTo({23.5D, 1.25D, 2.5D, -4D}))
                                  Assert.That(a.btnAEMSetting.Text, [Is].EqualTo("オートエミッションON"))
                              End Sub)
                End Sub)
            ' Joining with "|" and using Does.Contain checks that these six commands arrived
            ' consecutively and in this order. The zero offset is sent as the mantissa box (2.50)
            ' plus the exponent box (E-4). This model's full scale has three decimals (1.250),
            ' while TG201C below uses four (1.2500).
            Assert.That(String.Join("|", objGauges.Received()), Does.Contain(
                "CH1:PRN TEMP SET 23.5|CH1:PRN FULL SET 1.250|CH1:PRN ZERO SET 2.50 E-4|CH1:AEM OFF|CH1:MOD STANDBY|CH1:MOD MEAS"))
        End Using
    End Sub

    ' Viewer設定でポートを変えると、調整画面も新しいポートのゲージと話す(調整画面はメイン画面を通して送る)
    <Test>
    Public Sub AdjustTalksToThePortChosenInViewerSettings()
        Using objOld As New Gauges("TG102C"), objNew As New Gauges("TG102C")
            ' ポート一覧(GetPortNames)に出るよう、空いている /dev/ttyUSB<N> を新しい代役へのリンクにする
            Dim strLink As String = Nothing
            ' ln -s fails when /dev/ttyUSB<N> already exists, so the loop keeps the first free
            ' number from 100 upward and stops there.
            For intN As Integer = 100 To 999
                Dim objLn As Process = Process.Start("ln", "-s " & objNew.strPort & " /dev/ttyUSB" & intN)
                objLn.WaitForExit()
                If objLn.ExitCode = 0 Then strLink = "/dev/ttyUSB" & intN : Exit For
            Next
            ' If every number from 100 to 999 was taken, strLink is still Nothing and the test
            ' ends here.
            Assert.That(strLink, [Is].Not.Null)
            ' The Finally removes the link even when RunMain throws, so no stray /dev/ttyUSB link
            ' outlives the test.
            Try
                RunMain(objOld.strPort, 1,
                    Sub(v)
                        ' This first press goes to the old port. It is the one TEMP SET that the
                        ' old gauge is allowed to receive.
                        PressInAdjust(v, "cmdTempSensor")
                        Press(v.cmdPort, Sub(f)
                                             Dim objPort As TGDView.frmCommPort = CType(f, TGDView.frmCommPort)
                                             ' The link only appears in the port list because of
                                             ' its /dev/ttyUSB<N> name, so selecting it here
                                             ' depends on the loop above.
                                             objPort.cboNo1Port.SelectedItem = strLink
                                             objPort.cmdOK.PerformClick()
                                         End Sub)
                        PressInAdjust(v, "cmdTempSensor")
                    End Sub)
            Finally
                IO.File.Delete(strLink)
            End Try
            ' Exactly one TEMP SET on the old gauge shows that the second press did not go to the
            ' old port.
            Assert.That(objOld.Received().Count(Function(l) l = "CH1:PRN TEMP SET 23.5"), [Is].EqualTo(1))
            Assert.That(objNew.Received(), Does.Contain("CH1:PRN TEMP SET 23.5"))
        End Using
    End Sub

    ' 調整できる機種だけが機器No に並ぶ。一つもなければ調整画面は開かない
    <TestCase("TG102C", "TG100", "TG200C", "1,3")>
    <TestCase("TG101", "TG200P", "TG102S", "2")>
    <TestCase("TG201C", "TG200", "TG201P", "1,3")>
    <TestCase("CCTG100S", "TG300C", "TG300P", "2,3")>
    <TestCase("TG301C", "CCTG200", "none", "1")>
    <TestCase("CCTG200", "TG100", "none", "調整可能な接続機器はありません。")>
    Public Sub OnlyAdjustableModelsAreListed(strModel1 As String, strModel2 As String, strModel3 As String, strShown As String)
        Using objGauges As New Gauges(strModel1, strModel2, strModel3)
            RunMain(objGauges.strPort, 3,
                Sub(v)
                    Dim strNos As String = Nothing
                    ' strNos is only set if the adjust dialog opens. For CCTG200, TG100, none, no
                    ' channel is adjustable, so the body never runs, strNos stays Nothing, and the
                    ' If falls back to the messages shown instead of the dialog. For TG102C,
                    ' TG100, TG200C, channels 1 and 3 are listed and TG100's channel 2 is not.
                    Dim lstTexts As List(Of String) = Adjust(v, Sub(a) strNos = String.Join(",", a.cboNo.Items.Cast(Of String)()))
                    Assert.That(If(strNos, String.Join("|", lstTexts)), [Is].EqualTo(strShown))
                End Sub)
        End Using
    End Sub

    ' TG301C は専用コマンド(自動のみ)。圧力指定の機種は Full Scale 4桁、Zero は Pa の圧力(PSET)で送り、調整値を読んで出す
    <TestCase("TG301C", "CH1:tempset 23.5|CH1:fullset|CH1:zeroset", "")>
    <TestCase("TG201C", "CH1:PRN TEMP SET 23.5|CH1:PRN FULL SET 1.2500|CH1:PRN ZERO PSET 2.50 E-4|CH1:PRN ZERO", "(調整値:2.50E-04)")>
    Public Sub CommandFormsByModel(strModel As String, strCommands As String, strShown As String)
        Using objGauges As New Gauges(strModel)
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    Measure(v)
                    Dim strLabel As String = Nothing
                    ' subAfter reads the zero-offset label after all three buttons have been
                    ' pressed, while the dialog is still open.
                    Dim lstTexts As List(Of String) = PressInAdjust(v, Sub(a) strLabel = a.lblZeroOffsetValue.Text, "cmdTempSensor", "cmdFullScale", "cmdZeroOffset")
                    ' Has.None.Contains fails if any message from the three presses contains the
                    ' failure fragment できません.
                    Assert.That(lstTexts, Has.None.Contains("できません"))
                    ' For TG301C the expected text is empty, which any label contains. Only TG201C
                    ' must show its read-back value.
                    Assert.That(strLabel, Does.Contain(strShown))
                End Sub)
            Assert.That(String.Join("|", objGauges.Received()), Does.Contain(strCommands))
        End Using
    End Sub

    ' 返答の判定: ERROR(大小文字問わず)/空 は失敗、TG301C は NG: で失敗。オートエミッションは各段の返答に AEM/STANDBY/MEAS が要る
    <TestCase("TG102C", "cmdTempSensor", "CH1:PRN TEMP SET 23.5", "CH1:PRN TEMP ERROR", "温度設定ができませんでした。")>
    <TestCase("TG201C", "cmdFullScale", "CH1:PRN FULL SET 1.2500", "CH1:prn full error", "調整ができませんでした。")>
    <TestCase("TG102C", "cmdZeroOffset", "CH1:PRN ZERO SET 2.50 E-4", "CH1:", "調整ができませんでした。")>
    <TestCase("TG301C", "cmdTempSensor", "CH1:tempset 23.5", "CH1:ng: 1", "調整ができませんでした。")>
    <TestCase("TG200C", "btnAEMSetting", "CH1:AEM OFF", "CH1:OFF", "設定に失敗しました。")>
    <TestCase("TG200C", "btnAEMSetting", "CH1:MOD STANDBY", "CH1:MOD", "測定の停止に失敗しました。")>
    <TestCase("TG200C", "btnAEMSetting", "CH1:MOD MEAS", "CH1:MOD", "測定の開始に失敗しました。")>
    Public Sub FailedReplyShowsFailure(strModel As String, strButton As String, strEcho As String, strReply As String, strMessage As String)
        ' The program talks to the Relay, which forwards to the gauges. The function replaces a
        ' line with strReply only when both p and l equal strEcho, and passes every other line
        ' unchanged, so only the reply to the one targeted command is spoiled.
        Using objGauges As New Gauges(strModel), objRelay As New Relay(objGauges.strPort, Function(p, l) If(l = strEcho AndAlso p = strEcho, strReply, l))
            RunMain(objRelay.strPort, 1,
                Sub(v)
                    Measure(v)
                    ' A single expected message means the press produced exactly that text and
                    ' nothing else. For example, "CH1:MOD" lacks STANDBY, so the AEM sequence
                    ' reports that stopping measurement failed.
                    Assert.That(PressInAdjust(v, strButton), [Is].EqualTo({strMessage}))
                End Sub)
        End Using
    End Sub

    ''' <summary>測定開始→圧力取得停止で、ゲージを測定状態(調整できる状態)にする</summary>
    Private Shared Sub Measure(ByVal v As TGDView.frmNonoView)
        Press(v.cmdStartMesure)
        Press(v.cmdStopGraph)
    End Sub

    ''' <summary>調整ボタンを押し、開いた調整画面で subBody を実行して閉じる。調整画面の手前で出たメッセージを返す</summary>
    Private Shared Function Adjust(ByVal v As TGDView.frmNonoView, ByVal subBody As Action(Of TGDView.frmAdjustTG102CS)) As List(Of String)
        Dim exError As Exception = Nothing
        Dim actForm As Action(Of Form) = Sub(f)
                                             ' Any form other than the adjust dialog, such as the
                                             ' message shown when no channel is adjustable, is
                                             ' answered OK. Its text is then collected in the
                                             ' returned Texts.
                                             If Not TypeOf f Is TGDView.frmAdjustTG102CS Then f.DialogResult = DialogResult.OK : Exit Sub
                                             ' Assertion failures inside subBody are caught so
                                             ' that the dialog still closes at the next step.
                                             ' Otherwise the modal dialog would stay open and
                                             ' Press would not return.
                                             Try
                                                 subBody(CType(f, TGDView.frmAdjustTG102CS))
                                             Catch ex As Exception
                                                 exError = ex
                                             End Try
                                             f.Close()
                                         End Sub
        ' The same handler is given to Press twice, so a message box and the adjust dialog are
        ' handled alike in whichever order they appear.
        Dim objModals As Modals = Press(v.cmdAdjust, actForm, actForm)
        ' ExceptionDispatchInfo rethrows the caught failure with its original stack trace, once
        ' the dialog is closed.
        If exError IsNot Nothing Then ExceptionDispatchInfo.Capture(exError).Throw()
        Return objModals.Texts
    End Function

    ''' <summary>調整画面に 23.5℃、1.25、2.50E-4 を入れ、ボタンを順に押して出たメッセージを返す</summary>
    Private Shared Function PressInAdjust(ByVal v As TGDView.frmNonoView, ByVal subAfter As Action(Of TGDView.frmAdjustTG102CS), ParamArray astrButtons() As String) As List(Of String)
        Dim lstTexts As New List(Of String)
        Adjust(v, Sub(a)
                      ' All four boxes are set before any button is pressed, so every press sends
                      ' 23.5, 1.25 and 2.50 E-4. The -4 is the exponent box.
                      a.nudTempSensor.Value = 23.5D
                      a.nudFullScale.Value = 1.25D
                      a.nudZeroOffsetA.Value = 2.5D
                      a.nudZeroOffsetE.Value = -4
                      For Each strButton As String In astrButtons
                          ' Controls.Find searches nested containers by name, and (0) takes the
                          ' first match. Message boxes from one press are answered OK and their
                          ' texts joined with "|".
                          lstTexts.Add(String.Join("|", Press(a.Controls.Find(strButton, True)(0), Modals.Answer(DialogResult.OK)).Texts))
                      Next
                      ' ?.Invoke skips subAfter when the short overload passes Nothing.
                      subAfter?.Invoke(a)
                  End Sub)
        Return lstTexts
    End Function

    Private Shared Function PressInAdjust(ByVal v As TGDView.frmNonoView, ParamArray astrButtons() As String) As List(Of String)
        Return PressInAdjust(v, Nothing, astrButtons)
    End Function

End Class
