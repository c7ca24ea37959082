' Viewer設定(ポート、チャンネル、周期)、コマンドラインの周期、終了
Public Class PortTests

    ' 機器No.1 に選んだポート(CHANNEL1 なしでも全チャンネルがこのポート)、チャンネル 2 と 3、周期 2 秒で取得し、設定に残る
    <Test>
    Public Sub PortDialogChoicesAreUsedAndKept()
        ' The process id makes the link name unique per test process; the port dialog must offer
        ' it as a choice.
        Dim strLink As String = "/dev/ttyUSB" & Process.GetCurrentProcess().Id
        Using objGauges As New Gauges("TG102C", "TG102C", "TG102C")
            ' ln -sfn replaces any existing link of that name, pointing it at objGauges' port.
            Process.Start("ln", "-sfn " & objGauges.strPort & " " & strLink).WaitForExit()
            Try
                ' Starting with "(NO USE)" means only the port chosen in the dialog can reach the
                ' gauges.
                RunMain("(NO USE)", 3,
                    Sub(v)
                        Press(v.cmdPort,
                            Sub(f)
                                Dim objDialog = CType(f, TGDView.frmCommPort)
                                objDialog.cboNo1Port.SelectedItem = strLink
                                ' Unchecking channel 1 leaves channels 2 and 3, which appear as
                                ' list indices 1 and 2.
                                objDialog.cbChannel1.Checked = False
                                objDialog.nudTimer.Value = 2
                                objDialog.cmdOK.PerformClick()
                            End Sub)
                        Assert.That(v.lstDataNo.SelectedIndices.Cast(Of Integer)(), [Is].EqualTo({1, 2}))
                        ' Checks for a 2 s period; the range 1.6–2.8 allows for timer and serial
                        ' delays.
                        Assert.That(PollGap(v, objGauges, "DGET 2"), [Is].InRange(1.6, 2.8))
                        Press(v.cmdStopGraph)
                    End Sub)
            Finally
                ' The link is removed even when an assertion inside has failed.
                IO.File.Delete(strLink)
            End Try
            Assert.That(objGauges.Received().Where(Function(l) l.StartsWith("DGET")).Distinct(), [Is].EquivalentTo({"DGET 2", "DGET 3"}))
        End Using
        Dim objSettings = TGDView.My.MySettings.Default
        ' Reload rereads the saved settings, so the check sees what was stored: the link, channel
        ' flags 0/1/1 and 2000 ms.
        objSettings.Reload()
        Assert.That({objSettings.strCommPort01, objSettings.TGChannel1, objSettings.TGChannel2, objSettings.TGChannel3, objSettings.intPressTimer},
                    [Is].EqualTo({strLink, 0, 1, 1, 2000}))
    End Sub

    ' TGDView.exe <ミリ秒>: 正の数だけが周期になる(設定は 1000)
    <TestCase("2000", 2.0)>
    <TestCase("0", 1.0)>
    <TestCase("x", 1.0)>
    Public Sub CommandLineSetsThePollInterval(ByVal strArg As String, ByVal dblSeconds As Double)
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    ' "0" and "x" are not positive numbers, so the 1000 ms setting applies; the
                    ' range is -0.4 to +0.8 s around the expected value.
                    Assert.That(PollGap(v, objGauges), [Is].InRange(dblSeconds - 0.4, dblSeconds + 0.8))
                    Press(v.cmdStopGraph)
                End Sub, strArg)
        End Using
    End Sub

    ' 終了: 取得中でも画面が閉じ、Main が戻る
    <Test>
    Public Sub CloseEndsTheProgram()
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    Press(v.cmdStartGraph)
                    Press(v.cmdClose)
                    Assert.That(v.IsDisposed, [Is].True)
                End Sub)
            ' If no traffic reaches the gauges for 1.5 s after closing, polling ended with the
            ' window.
            Dim intCount As Integer = objGauges.Received().Length
            Assert.That(Gauges.Until(Function() objGauges.Received().Length > intCount, 1500), [Is].False)
        End Using
    End Sub

    ' 圧力取得開始を押してから、最初の(すぐ行う)取得の次の DGET(既定は ch.1)までの秒数
    Private Shared Function PollGap(ByVal v As TGDView.frmNonoView, ByVal objGauges As Gauges, Optional ByVal strPoll As String = "DGET 1") As Double
        ' Starting polls once immediately, so the second matching DGET marks one full period. A
        ' timeout makes Until return after about 4 s, which lies outside every tested range.
        Press(v.cmdStartGraph)
        Dim objWatch As Stopwatch = Stopwatch.StartNew()
        ' The Until result is ignored; the elapsed time alone is what the callers judge.
        Gauges.Until(Function() objGauges.Received().Count(Function(l) l = strPoll) >= 2, 4000)
        Return objWatch.Elapsed.TotalSeconds
    End Function

End Class
