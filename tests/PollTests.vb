' 圧力取得開始/停止: ゲージの値がログ、表示、オートセーブファイルに入る
Public Class PollTests

    <Test>
    Public Sub StartMeasuringPollsTheGauges()
        Using objGauges As New Gauges("TG102C", "CCTG200", "TG301C")
            RunMain(objGauges.strPort, 3,
                Sub(v)
                    Press(v.cmdStartMesure)
                    Assert.That(Gauges.Until(Function() v.lblPress1Value.Text.Contains("E") AndAlso v.lblPress1Value.Text <> "0.00E+00", 5000), [Is].True, v.lblPress1Value.Text)
                    Press(v.cmdStopMesure)
                End Sub)
            Assert.That(objGauges.Received(), Does.Contain("CH1:MOD MEAS"))
        End Using
    End Sub

End Class
