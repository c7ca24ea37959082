' 測定開始/停止、タフモード、デガス、SP表示、バージョン情報と、圧力取得開始時の単位確認
Public Class CommandTests

    <Test>
    Public Sub MeasureStartAndStopReachSelectedGauges()
        Using objGauges As New Gauges("TG102C", "TG102C", "TG102C")
            RunMain(objGauges.strPort, 3,
                Sub(v)
                    ' Index 1 is ch.2, so deselecting it makes start go only to ch.1 and ch.3.
                    v.lstDataNo.SetSelected(1, False)
                    Press(v.cmdStartMesure)
                    ' The alarm-state labels change after the gauges reply, so the check waits on
                    ' a condition with a 5000 limit instead of asserting at once.
                    Assert.That(Gauges.Until(Function() v.lblPress1StateAlarm.ForeColor = Color.Green AndAlso v.lblPress3StateAlarm.ForeColor = Color.Green, 5000), [Is].True)
                    Assert.That(v.lblPress1EMI.ForeColor, [Is].EqualTo(Color.Black))
                    Assert.That(v.lblPress2StateAlarm.ForeColor, [Is].EqualTo(Color.White))
                    ' ch.1 だけ停止: ch.3 が測定中なので取得は続き、ch.1 は待機の状態になる
                    v.lstDataNo.SetSelected(2, False)
                    Press(v.cmdStopMesure)
                    Assert.That(Gauges.Until(Function() v.lblPress1StateAlarm.ForeColor = Color.White, 5000), [Is].True)
                    Assert.That(v.lblPress1EMI.ForeColor, [Is].EqualTo(Color.White))
                    Assert.That(v.lblPress3StateAlarm.ForeColor, [Is].EqualTo(Color.Green))
                End Sub)
            Dim astrReceived As String() = objGauges.Received()
            ' ch.2 was deselected before start, so it must never have received MOD MEAS.
            Assert.That(astrReceived, Does.Contain("CH1:MOD MEAS").And.Contain("CH3:MOD MEAS").And.Not.Contain("CH2:MOD MEAS"))
            ' Stop was sent only to ch.1, so ch.3 must never have received STANDBY.
            Assert.That(astrReceived, Does.Contain("CH1:MOD STANDBY").And.Not.Contain("CH3:MOD STANDBY"))
        End Using
    End Sub

    <Test>
    Public Sub ToughModeAndDegasReachSelectedGaugesAndShow()
        Using objGauges As New Gauges("TG102C", "TG102C")
            RunMain(objGauges.strPort, 2,
                Sub(v)
                    Press(v.cmdStartMesure)
                    ' Both channels were started, but ch.2 is deselected before tough mode and
                    ' degas so those go only to ch.1.
                    v.lstDataNo.SetSelected(1, False)
                    Press(v.cmdStartToughMode)
                    Assert.That(Gauges.Until(Function() v.lblPress1TM.ForeColor = Color.Black AndAlso v.lblPress1StateTough.ForeColor = Color.Yellow, 5000), [Is].True)
                    Press(v.cmdStartDeGas)
                    Assert.That(Gauges.Until(Function() v.lblPress1DGS.ForeColor = Color.Black AndAlso v.lblPress1StateDeGas.ForeColor = Color.Orange, 5000), [Is].True)
                    Assert.That({v.lblPress2TM.ForeColor, v.lblPress2DGS.ForeColor}, [Is].All.EqualTo(Color.White))
                    Press(v.cmdStopToughMode)
                    Press(v.cmdStopDeGas)
                    Assert.That(Gauges.Until(Function() v.lblPress1TM.ForeColor = Color.White AndAlso v.lblPress1DGS.ForeColor = Color.White, 5000), [Is].True)
                    Assert.That({v.lblPress1StateTough.ForeColor, v.lblPress1StateDeGas.ForeColor}, [Is].All.EqualTo(Color.White))
                End Sub)
            Dim astrReceived As String() = objGauges.Received()
            Assert.That(astrReceived, Does.Contain("CH1:TGM ENABLE").And.Contain("CH1:TGM DISABLE").And.Contain("CH1:DGS ON").And.Contain("CH1:DGS OFF"))
            ' No TGM or DGS command of any kind may have reached CH2.
            Assert.That(astrReceived.Where(Function(s) s.StartsWith("CH2:TGM") OrElse s.StartsWith("CH2:DGS")), [Is].Empty)
        End Using
    End Sub

    <Test>
    Public Sub SetPointLinesComeFromEachGauge()
        ' ch.1 TG102C: SP 1E-3..2E-2 Pa (黄)、ch.2 TG200P: SP 1..20 Pa (マゼンタ)
        Dim objYellow As Color = Color.FromArgb(255, 255, 0)
        Dim objMagenta As Color = Color.FromArgb(255, 64, 255)
        Using objGauges As New Gauges("TG102C", "TG200P")
            RunMain(objGauges.strPort, 2,
                Sub(v)
                    Press(v.cmdSetPoint)
                    ' Each color must appear only on its own gauge's row, for example yellow at
                    ' 0.001 Pa and magenta at 1 Pa, and neither at the other's row.
                    Assert.That(RowHasColor(v, 0.001, objYellow), [Is].True)
                    Assert.That(RowHasColor(v, 1.0, objMagenta), [Is].True)
                    Assert.That(RowHasColor(v, 1.0, objYellow), [Is].False)
                    Assert.That(RowHasColor(v, 0.001, objMagenta), [Is].False)
                    ' メニューからもう一度押すと線は消える
                    Press(v.mnuMenuViewSP)
                    Assert.That(RowHasColor(v, 0.001, objYellow), [Is].False)
                End Sub)
        End Using
    End Sub

    <Test>
    Public Sub AboutShowsEachGaugeVersion()
        Using objGauges As New Gauges("TG102C", "CCTG200", "TG301C")
            RunMain(objGauges.strPort, 2,
                Sub(v)
                    ' Single requires the About item to show exactly one message.
                    Dim strText As String = Press(v.mnuMenuHelpAbout).Texts.Single()
                    Assert.That(strText, Does.Contain("Channel.1 : GAUGE TG 102C Ver1.00"))
                    Assert.That(strText, Does.Contain("Channel.2 : ColdCathode TG 200 Ver1.00"))
                    Assert.That(strText, Does.Contain("Channel.3 : NO USE"))
                End Sub)
            ' Channel 3 is reported as NO USE and is never asked for its version.
            Assert.That(objGauges.Received(), Does.Not.Contain("CH3:VER"))
        End Using
    End Sub

    ' 圧力取得開始時の単位確認: 単位不明(&HFF)・単位違い(&H80)は Yes/No で確認し、No なら開始しない
    <TestCase("none", "none", False, DialogResult.No, True, False)>
    <TestCase("TG102C", "TG102C", True, DialogResult.No, True, False)>
    <TestCase("TG102C", "TG102C", True, DialogResult.Yes, True, True)>
    <TestCase("TG102C", "none", True, DialogResult.No, False, True)>
    Public Sub StartGraphChecksUnits(strModel1 As String, strModel2 As String, blnTorr1 As Boolean, enmAnswer As DialogResult, blnAsked As Boolean, blnStarted As Boolean)
        Using objGauges As New Gauges(strModel1, strModel2)
            RunMain(objGauges.strPort, 2,
                Sub(v)
                    If blnTorr1 Then
                        ' タフゲージ設定で ch.1 の単位を Torr にする
                        v.lstDataNo.SetSelected(1, False)
                        Press(v.cmdSetting, Sub(f)
                                                Dim objForm = CType(f, TGDView.frmSettingTG102CS)
                                                objForm.cboUnit.SelectedIndex = 1
                                                objForm.cmdOK.PerformClick()
                                            End Sub)
                        Assert.That(objGauges.Received(), Does.Contain("CH1:PRS TORR"))
                        v.lstDataNo.SetSelected(1, True)
                    End If
                    ' The answer only matters if the unit prompt appears. In the fourth case the
                    ' prompt does not appear, so start goes ahead despite No; in the second case
                    ' it appears and No prevents the start.
                    Dim objModals As Modals = Press(v.cmdStartGraph, Modals.Answer(enmAnswer))
                    Assert.That(objModals.Texts.Any(Function(s) s.StartsWith("単位が不明か")), [Is].EqualTo(blnAsked))
                    ' 開始すると SP表示 ボタンがロックされる
                    Assert.That(v.cmdSetPoint.Enabled, [Is].EqualTo(Not blnStarted))
                End Sub)
            ' A PRS DISABLE on any channel is sent only when the graph actually started.
            Assert.That(objGauges.Received().Any(Function(s) s.EndsWith(":PRS DISABLE")), [Is].EqualTo(blnStarted))
        End Using
    End Sub

    ''' <summary>グラフ画像の、圧力 dblPa の行(既定の縦軸 1E+5..1E-10)付近にその色の点があるか</summary>
    Private Shared Function RowHasColor(ByVal v As TGDView.frmNonoView, ByVal dblPa As Double, ByVal objColor As Color) As Boolean
        Dim objBitmap As Bitmap = CType(v.picGraph.Image, Bitmap)
        ' The axis spans 15 decades from 1E+5 at the top to 1E-10 at the bottom. With a height of
        ' 301, 0.001 Pa gives 300*(5+3)/15 = 160 and 1 Pa gives 100.
        Dim intY As Integer = CInt((v.picGraph.Height - 1) * (5 - Math.Log10(dblPa)) / 15)
        ' The row above and the row below are searched too, so rounding of intY does not miss a
        ' one-pixel line.
        For intRow As Integer = intY - 1 To intY + 1
            For intX As Integer = 0 To objBitmap.Width - 1
                Dim objPixel As Color = objBitmap.GetPixel(intX, intRow)
                ' A pixel matches when the summed absolute RGB difference is under 30. For
                ' example, (250,70,255) against magenta (255,64,255) differs by 11.
                If Math.Abs(CInt(objPixel.R) - objColor.R) + Math.Abs(CInt(objPixel.G) - objColor.G) + Math.Abs(CInt(objPixel.B) - objColor.B) < 30 Then Return True
            Next
        Next
        Return False
    End Function

End Class
