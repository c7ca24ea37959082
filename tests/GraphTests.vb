' グラフ: 表示切替、ズーム、スクロール、Y軸範囲、付箋メモ、右クリックのコピー、過去ログ参照

Public Class GraphTests

    ' ゲージの要らない規則のテスト用(ポートは開かれない)
    Private Const cstrNoPort As String = "/tmp/tgd-graph-noport"

    ' --- 自前の道具 ---

    ''' <summary>グラフの x の位置のツールチップ1行目("Point=n")</summary>
    Private Shared Function PointAt(ByVal v As TGDView.frmNonoView, ByVal intX As Integer) As String
        ' The tooltip lines are separated by CR LF, so splitting on CR and keeping piece 0 leaves
        ' just the point line. For example, "Point=15" CR LF "1 : ..." yields "Point=15"; the LF
        ' stays at the head of the discarded second piece.
        Return GraphTip(v, intX).Split(ChrW(13))(0)
    End Function

    ''' <summary>オートセーブファイルのデータ行を欄ごとに(0 = ch1 の圧力、1 = ch1 の状態)</summary>
    Private Shared Function Samples() As String()()
        ' The first 13 lines are skipped as the header, and INS/DEL memo lines are dropped, so
        ' index n is sample n. Each row is split on commas and trimmed. The file is reread on
        ' every call, so the result grows while polling runs.
        Return IO.File.ReadAllLines(TGDView.modPublic.gstrAutoSaveFileName).Skip(13).
            Where(Function(l) Not l.StartsWith("INS") AndAlso Not l.StartsWith("DEL")).
            Select(Function(l) l.Split(","c).Select(Function(s) s.Trim()).ToArray()).ToArray()
    End Function

    Private Shared Sub WaitSamples(ByVal intCount As Integer)
        ' Gauges.Until pumps messages for up to 10 s. AndAlso checks that the file exists before
        ' Samples reads it. If the count is not reached in time, the test fails here.
        Assert.That(Gauges.Until(Function() IO.File.Exists(TGDView.modPublic.gstrAutoSaveFileName) AndAlso Samples().Length >= intCount, 10000), [Is].True)
    End Sub

    ''' <summary>画像にその色の点があるか(x, y を渡せばその ±3 px の中だけ)</summary>
    Private Shared Function Found(ByVal objImage As Image, ByVal fncColor As Func(Of Color, Boolean), Optional ByVal intX As Integer = -1, Optional ByVal intY As Integer = -1) As Boolean
        ' The cast requires the control's image to be a Bitmap.
        Dim objBmp As Bitmap = CType(objImage, Bitmap)
        Dim objArea As New Rectangle(0, 0, objBmp.Width, objBmp.Height)
        ' Given coordinates, the search is limited to a 7x7 square centred on (x, y), and
        ' Intersect clips it to the image. For example, x = 2 searches columns 0..5. With the
        ' default -1 the whole image is searched.
        If intX >= 0 Then objArea.Intersect(New Rectangle(intX - 3, intY - 3, 7, 7))
        ' Right and Bottom are exclusive edges, hence the -1. An empty intersection runs no
        ' iterations and gives False.
        For x As Integer = objArea.Left To objArea.Right - 1
            For y As Integer = objArea.Top To objArea.Bottom - 1
                If fncColor(objBmp.GetPixel(x, y)) Then Return True
            Next
        Next
        Return False
    End Function

    ' ch1 の線の色 / 付箋メモに選ぶ色
    Private Shared ReadOnly fncYellow As Func(Of Color, Boolean) = Function(c) c.R > 150 AndAlso c.G > 150 AndAlso c.B < 100
    Private Shared ReadOnly fncRed As Func(Of Color, Boolean) = Function(c) c.R > 150 AndAlso c.G < 80 AndAlso c.B < 80

    ''' <summary>対数軸(上端 10^max、下端 10^min)での圧力の行</summary>
    Private Shared Function LogRow(ByVal v As TGDView.frmNonoView, ByVal strPress As String, ByVal intMax As Integer, ByVal intMin As Integer) As Integer
        ' Maps a pressure to a row on a log axis, with 10^intMax at row 0 and 10^intMin at row
        ' Height - 1. For example, with Height 401, max 5, min -10 and pressure 1.0E+2, log10 is
        ' 2, so the row is 400 * 3 / 15 = 80.
        Return CInt((v.picGraph.Height - 1) * (intMax - Math.Log10(CDbl(strPress))) / (intMax - intMin))
    End Function

    ''' <summary>点 intPoint にマウスを置き、右クリックメニューの「メモ入力」で赤字のメモを入れる</summary>
    Private Shared Sub AddMemo(ByVal v As TGDView.frmNonoView, ByVal intPoint As Integer, ByVal strMemo As String)
        ' Assumes 100 points across the width, so point 25 on a width of 800 is x = 200. Moving
        ' the mouse here selects the point that the memo menu acts on.
        Mouse(v.picGraph, CInt(v.picGraph.Width / 100 * intPoint), v.picGraph.Height \ 2)
        ' The memo dialog opened by the menu is answered through Press's modal queue: text and
        ' colour are filled in before OK is clicked.
        Press(v.mnuFusenInput, Sub(f)
                                   Dim objFusen As TGDView.frmFusen = CType(f, TGDView.frmFusen)
                                   objFusen.TextMemo.Text = strMemo
                                   objFusen.TextMemo.ForeColor = Color.Red   ' 色ボタンで選ぶのと同じ
                                   objFusen.OK_Button.PerformClick()
                               End Sub)
    End Sub

    ' --- 仕事 ---

    ''' <summary>表示切替、＋ □ －、スクロール、Y軸範囲でグラフの見せるものが変わる(点30 の線の位置で確かめる)</summary>
    <Test>
    Public Sub ViewZoomScrollAndRangeChangeTheGraph()
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    Press(v.cmdStartMesure)
                    ' 表示切替 2: 数値パネルがグラフ域を覆い、X軸の単位は消える
                    Press(v.cmdViewMode) : Press(v.cmdViewMode)
                    ' In view 2 the pressure panel must span from the background picture's
                    ' top-left corner down to the bottom of the scrollbar.
                    Assert.That(v.fraPress.Bounds, [Is].EqualTo(New Rectangle(v.picBG.Left, v.picBG.Top, v.picBG.Width, v.hsbGraph.Bottom - v.picBG.Top)))
                    Assert.That(v.cmdZoomP.Visible, [Is].False)
                    ' Any pixel with nonzero alpha counts as drawn, so view 2 must leave the
                    ' X-unit image fully transparent.
                    Assert.That(Found(v.picXUnit.Image, Function(c) c.A > 0), [Is].False)
                    ' 表示切替 3: メーターが最新の圧力を指す
                    Press(v.cmdViewMode)
                    Assert.That(v.fraMeter.Visible, [Is].True)
                    ' The meter holds the mantissa and the label holds the exponent. For example,
                    ' 3.45 and "-02" give "3.45E-02", which is compared with the numeric label
                    ' formatted the same way. The wait covers the label's initial "---".
                    Assert.That(Gauges.Until(Function() v.lblExpValue1.Text <> "---" AndAlso
                        Format(CDbl(v.lblPress1Value.Text), "0.00E+00") = Format(v.mtrElvaVia1.Value, "0.00") & "E" & v.lblExpValue1.Text, 3000), [Is].True)
                    ' 表示切替 0 に戻る
                    Press(v.cmdViewMode)
                    Assert.That(v.fraMeter.Visible, [Is].False)
                    Assert.That(Found(v.picXUnit.Image, Function(c) c.A > 0), [Is].True)
                    ' 150 samples leave enough points for the later ranges before measuring stops.
                    WaitSamples(150)
                    Press(v.cmdStopMesure)
                    ' Field 0 of sample 30; every later check looks for the yellow line at point
                    ' 30's column and this pressure's row.
                    Dim strP As String = Samples()(30)(0)
                    Dim intW As Integer = v.picGraph.Width
                    ' 先頭から100点、+5..-10
                    v.hsbGraph.Value = 0
                    ' 100 points fill the width, so point 30 is at column W / 100 * 30.
                    Assert.That(Found(v.picGraph.Image, fncYellow, CInt(intW / 100 * 30), LogRow(v, strP, 5, -10)), [Is].True, "+5..-10")
                    ' Y軸範囲 +5..+4
                    v.cboMinY.SelectedItem = "+4"
                    ' Choosing +4 as the minimum narrows the axis to 10^5..10^4, so the row is
                    ' recomputed once and reused for the zoom steps.
                    Dim intY As Integer = LogRow(v, strP, 5, 4)
                    Assert.That(Found(v.picGraph.Image, fncYellow, CInt(intW / 100 * 30), intY), [Is].True, "+5..+4")
                    ' ＋ で 0..50
                    Press(v.cmdZoomP)
                    ' After zooming in, 50 points fill the width, so point 30 is at W / 50 * 30.
                    Assert.That(Found(v.picGraph.Image, fncYellow, CInt(intW / 50 * 30), intY), [Is].True, "0..50")
                    ' スクロールで 20..70
                    v.hsbGraph.Value = 20
                    ' Scrolled to point 20, point 30 is the 10th visible point.
                    Assert.That(Found(v.picGraph.Image, fncYellow, CInt(intW / 50 * 10), intY), [Is].True, "20..70")
                    ' □ で 20..120
                    Press(v.cmdZoomN)
                    ' Back to 100 points with the offset 20 kept, so point 30 is at W / 100 * 10.
                    Assert.That(Found(v.picGraph.Image, fncYellow, CInt(intW / 100 * 10), intY), [Is].True, "20..120")
                    ' － で2点ずつ 0..200 (200点に満たないので先頭に戻る)
                    Press(v.cmdZoomM)
                    ' At 2 samples per column, point 30 lands at column 15.
                    Assert.That(Found(v.picGraph.Image, fncYellow, CInt(intW / 100 * 15), intY), [Is].True, "0..200")
                    ' 表示切替 1 (メニュー): 0..1.0E+5 の線形軸
                    Press(v.mnuMenuViewChange)
                    Assert.That(v.cboMinY.Visible, [Is].False)
                    ' Linear row from 0 to 1.0E+5. For example, p = 25000 with Height 401 gives
                    ' 400 * 0.75 = 300.
                    Dim intRow As Integer = CInt((v.picGraph.Height - 1) * (1 - CDbl(strP) / 100000.0))
                    Assert.That(Found(v.picGraph.Image, fncYellow, CInt(intW / 100 * 15), intRow), [Is].True, "linear")
                End Sub, "10")
        End Using
    End Sub

    ''' <summary>取得中のメモ入力/メモ削除: グラフに描かれ/消え、オートセーブファイルに INS/DEL 行が入る</summary>
    <Test>
    Public Sub MemoIsDrawnAndAutoSavedWhilePolling()
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    Press(v.cmdStartMesure)
                    WaitSamples(30)
                    ' The memo text contains a comma; the expected autosave line at the end has a
                    ' tab in its place.
                    AddMemo(v, 25, "vent,open")
                    ' A predicate that is always False makes Until a plain 600 ms wait that still
                    ' pumps messages, so polling redraws happen during it.
                    Gauges.Until(Function() False, 600)   ' 取得中の再描画の後も残る
                    Assert.That(Found(v.picGraph.Image, fncRed), [Is].True, "drawn")
                    Press(v.mnuFusenDelete)
                    Gauges.Until(Function() False, 600)
                    Assert.That(Found(v.picGraph.Image, fncRed), [Is].False, "deleted")
                    Press(v.cmdStopMesure)
                    Dim astrLines As String() = IO.File.ReadAllLines(TGDView.modPublic.gstrAutoSaveFileName)
                    ' The INS line holds the point, the memo text, a numeric field and the ARGB
                    ' integer of red.
                    Assert.That(astrLines, Has.Some.Match("^INS,25,vent" & vbTab & "open,[-0-9.E+]+," & Color.Red.ToArgb() & "$"))
                    ' Deleting writes a DEL line for the same point with empty text and zero
                    ' fields.
                    Assert.That(astrLines, Has.Some.EqualTo("DEL,25,,0,0"))
                End Sub, "30")
        End Using
    End Sub

    ''' <summary>グラフの右クリックで、その点の番号と圧力/状態がクリップボードに入る</summary>
    <Test>
    Public Sub RightClickCopiesThePointText()
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    Press(v.cmdStartMesure)
                    WaitSamples(30)
                    Press(v.cmdStopMesure)
                    Dim astrSample As String() = Samples()(15)
                    ' Seeding the clipboard means leftover text from earlier cannot satisfy the
                    ' assertion.
                    Clipboard.SetText("-")
                    Dim intX As Integer = CInt(v.picGraph.Width / 100 * 15)
                    ' The move selects the point under the pointer before the right click copies
                    ' it.
                    Mouse(v.picGraph, intX, 50)
                    Mouse(v.picGraph, intX, 50, MouseButtons.Right)
                    ' The point line, then the channel number with pressure / status, each ending
                    ' with CR LF.
                    Assert.That(Clipboard.GetText(), [Is].EqualTo("Point=15" & vbCrLf & "1 : " & astrSample(0) & " / " & astrSample(1) & vbCrLf))
                End Sub, "30")
        End Using
    End Sub

    ''' <summary>過去ログ参照: ログ画面に取得したログとメイン画面で入れたメモが描かれる</summary>
    <Test>
    Public Sub LogWindowShowsTheLogAndTheMemo()
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    Press(v.cmdStartMesure)
                    WaitSamples(40)
                    AddMemo(v, 25, "memo")
                    Press(v.cmdLog)
                    ' The log window is a second frmNonoView reached through the module-level
                    ' field.
                    Dim objLog As TGDView.frmNonoView = TGDView.modPublic.gfrmLog
                    ' Finally closes the log window and stops polling even when an assertion
                    ' fails, before RunMain closes the main window.
                    Try
                        Assert.That(objLog.Visible, [Is].True)
                        Assert.That(objLog.Text, [Is].EqualTo(v.Text & "(LOG)"))
                        Dim intX As Integer = CInt(objLog.picGraph.Width / 100 * 30)
                        ' The log window is checked with the same 100-point, +5..-10 mapping as
                        ' the main view.
                        Assert.That(Found(objLog.picGraph.Image, fncYellow, intX, LogRow(objLog, Samples()(30)(0), 5, -10)), [Is].True, "log")
                        Assert.That(Found(objLog.picGraph.Image, fncRed), [Is].True, "memo")
                    Finally
                        objLog.Close()
                        Press(v.cmdStopMesure)
                    End Try
                End Sub, "30")
        End Using
    End Sub

    ''' <summary>表示切替 0→1→2→3→0→1→2: 表示2,3は読み込んだときの画面の大きさになり、プログラムは続く</summary>
    <Test>
    Public Sub ViewChangeKeepsTheWindowSize()
        ' No gauge port is opened, so only the view switching runs.
        RunMain(cstrNoPort, 1,
            Sub(v)
                Dim objSize As Size = v.Size
                ' Presses 1..6 give views 1, 2, 3, 0, 1, 2. intPress Mod 4 >= 2 selects presses 2,
                ' 3 and 6, which are views 2 and 3.
                For intPress As Integer = 1 To 6
                    Press(v.cmdViewMode)
                    If intPress Mod 4 >= 2 Then Assert.That(v.Size, [Is].EqualTo(objSize), "view " & intPress Mod 4)
                Next
            End Sub)
    End Sub

    ''' <summary>グラフに止めたポインタに、0.5秒後その点の文字のツールチップが出る</summary>
    <Test>
    Public Sub GraphTooltipShowsThePointText()
        RunMain(cstrNoPort, 1,
            Sub(v)
                ' Xvfb には窓の管理がなく画面が選ばれないので、選ばれた画面の代わりに常に出させる
                v.ttpGraphData.ShowAlways = True
                ' The move sets the tooltip text for the point at x = 10.
                Mouse(v.picGraph, 10, v.picGraph.Height \ 2)
                ' No real pointer enters the control, so OnMouseEnter is invoked by reflection to
                ' start the tooltip timer.
                GetType(Control).GetMethod("OnMouseEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(v.picGraph, {EventArgs.Empty})
                Gauges.Until(Function() False, 1000)
                ' Mono のツールチップの窓
                Dim objTip As Control = CType(GetType(ToolTip).GetField("tooltip_window", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(v.ttpGraphData), Control)
                Assert.That(objTip.Visible, [Is].True)
                Assert.That(objTip.Text, [Is].EqualTo(v.ttpGraphData.GetToolTip(v.picGraph)).And.StartsWith("Point="))
            End Sub)
    End Sub

    ' --- 規則 ---

    ''' <summary>ズーム段階: 右端の点 = 表示点数 x 1点あたりのサンプル数。行ごとに最後の押下の分岐が違う(* = □)</summary>
    <TestCase("++++", 10)>
    <TestCase("+++-", 30)>
    <TestCase("++-", 50)>
    <TestCase("+-", 100)>
    <TestCase("--+", 200)>
    <TestCase("-------------", 409600)>
    <TestCase("--*", 100)>
    Public Sub ZoomSteps(ByVal strPresses As String, ByVal intSpan As Integer)
        RunMain(cstrNoPort, 1,
            Sub(v)
                For Each chrKey As Char In strPresses
                    ' "+" zooms in, "-" zooms out, and any other character presses cmdZoomN.
                    Press(If(chrKey = "+"c, v.cmdZoomP, If(chrKey = "-"c, v.cmdZoomM, v.cmdZoomN)))
                Next
                ' The tooltip at the last pixel column gives the rightmost point. For example,
                ' "+-" narrows to 50 and then returns to 100.
                Assert.That(PointAt(v, v.picGraph.Width - 1), [Is].EqualTo("Point=" & intSpan))
            End Sub)
    End Sub

    ''' <summary>スクロール範囲: 停止後、つまみを右端に寄せると最後の点で終わるページになる</summary>
    <Test>
    Public Sub ScrollRangeEndsAtTheLastPoint()
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    Press(v.cmdStartMesure)
                    WaitSamples(60)
                    Press(v.cmdStopMesure)
                    Dim intN As Integer = Samples().Length
                    Press(v.cmdZoomP)
                    ' Maximum + 1 - LargeChange is the largest value the scrollbar thumb can
                    ' reach. With 50 points per page, 63 samples would give Point=13.
                    v.hsbGraph.Value = v.hsbGraph.Maximum + 1 - v.hsbGraph.LargeChange
                    Assert.That(PointAt(v, 0), [Is].EqualTo("Point=" & (intN - 50)))
                End Sub, "10")
        End Using
    End Sub

    ''' <summary>スクロール範囲: 取得中、最新の点が表示の右端に届くと 3/5 ページ先へ送る(10点表示で6点)</summary>
    <Test>
    Public Sub LiveViewSlidesOnAtTheRightEdge()
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    ' Zooming in before measuring keeps the page short, so the slide happens after
                    ' only a few samples.
                    Press(v.cmdZoomP) : Press(v.cmdZoomP) : Press(v.cmdZoomP)
                    Press(v.cmdStartMesure)
                    Assert.That(Gauges.Until(Function() PointAt(v, 0) <> "Point=0", 10000), [Is].True)
                    Assert.That(PointAt(v, 0), [Is].EqualTo("Point=6"))
                    ' The newest sample index must still fall inside the page that starts at point
                    ' 6.
                    Assert.That(Samples().Length - 1, [Is].LessThanOrEqualTo(16))   ' 最新の点が見えている
                    Press(v.cmdStopMesure)
                End Sub, "600")
        End Using
    End Sub

    ''' <summary>Y軸範囲: 上限は常に下限より上(後から選んだ側に合わせてもう一方が動く)</summary>
    <TestCase("max", "-3", "min", "-5", "-3", "-5")>
    <TestCase("min", "+2", "max", "-3", "-3", "-4")>
    <TestCase("max", "-3", "min", "+2", "+3", "+2")>
    Public Sub YRangeOrder(ByVal strBox1 As String, ByVal strItem1 As String, ByVal strBox2 As String, ByVal strItem2 As String, ByVal strMax As String, ByVal strMin As String)
        RunMain(cstrNoPort, 1,
            Sub(v)
                CType(If(strBox1 = "max", v.cboMaxY, v.cboMinY), ComboBox).SelectedItem = strItem1
                CType(If(strBox2 = "max", v.cboMaxY, v.cboMinY), ComboBox).SelectedItem = strItem2
                ' For example, in case 2 the minimum is set to +2 and then the maximum to -3, so
                ' the maximum stays -3 and the minimum is pushed to -4.
                Assert.That({v.cboMaxY.Text, v.cboMinY.Text}, [Is].EqualTo({strMax, strMin}))
            End Sub)
    End Sub

End Class
