' 圧力の取得: 圧力取得開始/停止、DGET 応答の読み方、ステータスビットの表示
Public Class PollTests

    ' 圧力取得開始: 値がログ(グラフのツールチップ)、表示、オートセーブに入り、停止で取得が止まる。
    ' ch.2 は待機中(GET STANDBY)、ch.3 は未接続(NO CONNECT)
    <Test>
    Public Sub StartGraphLogsShowsAndSavesTheValues()
        ' Three channels are opened, one model per channel, so the first channel is the only one
        ' expected to yield pressures.
        Using objGauges As New Gauges("TG102C", "CCTG200", "none")
            RunMain(objGauges.strPort, 3,
                Sub(v)
                    ' Puts gauge 0 into measure mode before starting, so that channel 1's GET
                    ' replies carry a pressure and a status rather than a standby word.
                    v.PublicSendCommand(0, "MOD MEAS")
                    ' Starting the graph is expected to leave no message texts behind.
                    Assert.That(Press(v.cmdStartGraph).Texts, [Is].Empty)
                    ' Waits up to 4 s for two logged ch.1 replies and for the label to move off
                    ' its initial 0.00E+00, so the display reflects a real reading.
                    Assert.That(Gauges.Until(Function() Replies(objGauges).Length >= 2 AndAlso v.lblPress1Value.Text <> "0.00E+00", 4000), [Is].True)
                    ' The label matches one reply in the joined form built by Replies, e.g. "1.23
                    ' E-04" shown as "1.23E-04".
                    Assert.That(Replies(objGauges), Does.Contain(v.lblPress1Value.Text))
                    Assert.That(v.lblPress2Value.Text, [Is].Empty)
                    Dim strFirst As String = Replies(objGauges)(0)
                    ' Field 5 of the logged reply is the status; e.g. "> CH1:GET 1.23 E-04 Pa
                    ' 00004002" splits into ">", "CH1:GET", "1.23", "E-04", "Pa", "00004002".
                    Dim strStatus As String = objGauges.Log.First(Function(l) l.StartsWith("> CH1:GET ")).Split(" "c)(5)
                    ' ログの最初の点
                    Assert.That(GraphTip(v, 0), [Is].EqualTo("Point=0" & vbCrLf & "1 : " & strFirst & " / " & strStatus))

                    ' The DGET count taken after stopping is the baseline; if no further DGET
                    ' arrives within 1.5 s, polling has stopped.
                    Press(v.cmdStopGraph)
                    Dim intCount As Integer = objGauges.Received().Count(Function(l) l.StartsWith("DGET"))
                    Assert.That(Gauges.Until(Function() objGauges.Received().Count(Function(l) l.StartsWith("DGET")) > intCount, 1500), [Is].False)
                    ' Stopping resets the ch.1 display to its initial text.
                    Assert.That(v.lblPress1Value.Text, [Is].EqualTo("0.00E+00"))
                    ' 1行 = 4台分の「圧力(右寄せ10桁),  状態(16進8桁)」
                    Dim astrRows() As String = DataRows()
                    ' One autosave row per ch.1 reply, so every poll was written.
                    Assert.That(astrRows.Length, [Is].EqualTo(Replies(objGauges).Length))
                    ' Ch.1 pressure is right-aligned in 10 characters with its status; ch.2 gives
                    ' no pressure with status 00000000; ch.3 and the fourth column give no
                    ' pressure with FFFFFFFF, which is -1 as a 32-bit value.
                    Assert.That(astrRows(0), [Is].EqualTo(strFirst.PadLeft(10) & ",  " & strStatus & ",          ,  00000000,          ,  FFFFFFFF,          ,  FFFFFFFF"))
                End Sub)
        End Using
    End Sub

    ' 代役が返さない DGET 応答: 圧力なしで状態だけ、または データなし(状態 -1)
    <TestCase("GET NO EMISSION 00000010", "          ,  00000010")>
    <TestCase("GET 1.23 E-04 Pa", "          ,  FFFFFFFF")>
    <TestCase("ERROR", "          ,  FFFFFFFF")>
    Public Sub OtherRepliesGiveNoPressure(ByVal strReply As String, ByVal strField As String)
        ' The relay's function returns the test case reply only for the "DGET 1" request p, and
        ' returns the original line l for everything else.
        Using objGauges As New Gauges("TG102C"), objRelay As New Relay(objGauges.strPort, Function(p, l) If(p = "DGET 1", "CH1:" & strReply, l))
            RunMain(objRelay.strPort, 1,
                Sub(v)
                    ' Start then stop at once: the first poll runs immediately on start, so one
                    ' data row is still written.
                    Press(v.cmdStartGraph)
                    Press(v.cmdStopGraph)
                End Sub)
        End Using
        ' E.g. "GET 1.23 E-04 Pa" lacks the status field and so counts as no data, like "ERROR";
        ' the other three columns stay empty with FFFFFFFF.
        Assert.That(DataRows()(0), [Is].EqualTo(strField & ",          ,  FFFFFFFF,          ,  FFFFFFFF,          ,  FFFFFFFF"))
    End Sub

    ' 状態ビット(タフモード 20、測定中 4002、SP1 4、SP2 8、デガス 40、警告 80000、アラーム 1) → 状態ラベルの色
    ' (アラーム > 警告 > 測定中)。"-" は非表示
    <TestCase("GET STANDBY 00000020", "StateAlarm:White ALM:White WNG:- EMI:White SP1:White SP2:White TM:Black DGS:White")>
    <TestCase("GET 1.00 E-03 Pa 00004006", "StateAlarm:Green ALM:White WNG:- EMI:Black SP1:Black SP2:White TM:White DGS:White")>
    <TestCase("GET 1.00 E-03 Pa 00084003", "StateAlarm:Red ALM:Red WNG:- EMI:Black SP1:White SP2:White TM:White DGS:White")>
    <TestCase("GET 1.00 E-03 Pa 00084002", "StateAlarm:Orange ALM:- WNG:Orange EMI:Black SP1:White SP2:White TM:White DGS:White")>
    <TestCase("GET 1.00 E-03 Pa 0000404A", "StateAlarm:Green ALM:White WNG:- EMI:Black SP1:White SP2:Black TM:White DGS:Black")>
    Public Sub StatusBitsColourTheLabels(ByVal strReply As String, ByVal strLamps As String)
        ' The same relay substitution: the test case text becomes channel 1's only reply to DGET.
        Using objGauges As New Gauges("TG102C"), objRelay As New Relay(objGauges.strPort, Function(p, l) If(p = "DGET 1", "CH1:" & strReply, l))
            RunMain(objRelay.strPort, 1,
                Sub(v)
                    Press(v.cmdStartGraph)
                    ' 表示は tmrRepaint(0.5秒)で更新される
                    Gauges.Until(Function() Lamps(v) = strLamps, 3000)
                    ' E.g. 00084003 = 80000 (warning) + 4002 (measuring) + 1 (alarm): alarm
                    ' outranks warning, so StateAlarm and ALM are Red and WNG is hidden.
                    Assert.That(Lamps(v), [Is].EqualTo(strLamps))
                    Press(v.cmdStopGraph)
                End Sub)
        End Using
    End Sub

    ' 代役の CH1 の GET 応答の圧力(仮数と指数を続けたもの)
    Private Shared Function Replies(ByVal objGauges As Gauges) As String()
        ' Joins fields 2 and 3 of each logged ch.1 GET line, e.g. "1.23" and "E-04" become
        ' "1.23E-04", which is the form the pressure label uses.
        Return objGauges.Log.Where(Function(l) l.StartsWith("> CH1:GET ")).Select(Function(l) l.Split(" "c)(2) & l.Split(" "c)(3)).ToArray()
    End Function

    ' オートセーブファイルのデータ行(ヘッダーの後)
    Private Shared Function DataRows() As String()
        ' Drops every line up to and including the first one starting with "L'homme"; if no such
        ' line exists, the result is empty.
        Return IO.File.ReadAllLines(TGDView.modPublic.gstrAutoSaveFileName).SkipWhile(Function(l) Not l.StartsWith("L'homme")).Skip(1).ToArray()
    End Function

    ''' <summary>
    ''' Builds "Name:Colour" for each ch.1 status label in a fixed order, e.g. "StateAlarm:Green",
    ''' with "-" for a hidden label.
    ''' </summary>
    Private Shared Function Lamps(ByVal v As TGDView.frmNonoView) As String
        Dim aobjLabels() As Label = {v.lblPress1StateAlarm, v.lblPress1ALM, v.lblPress1WNG, v.lblPress1EMI, v.lblPress1SP1, v.lblPress1SP2,
                                     v.lblPress1TM, v.lblPress1DGS}
        ' Substring(9) strips the nine-character "lblPress1" prefix; ForeColor.Name yields names
        ' such as "Red" for known colours.
        Return String.Join(" ", aobjLabels.Select(Function(l) l.Name.Substring(9) & ":" & If(l.Visible, l.ForeColor.Name, "-")))
    End Function

End Class
