' ファイルメニュー: 開く(.NNV / オートセーブ)、名前を付けて保存(分割を含む)、CSV形式で出力
Imports TGDView.modPublic

Public Class FileTests

    ''' <summary>
    ''' A new folder per test, created in SetUp and removed in TearDown.
    ''' </summary>
    Private mstrDir As String

    <SetUp>
    Public Sub MakeDir()
        ' Eight hex characters of a new Guid keep this folder apart from any other run's folder.
        mstrDir = IO.Path.Combine(IO.Path.GetTempPath(), "tgdfile" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(mstrDir)
    End Sub

    <TearDown>
    Public Sub DropDir()
        ' The recursive delete removes every log, CSV and part file the test wrote.
        IO.Directory.Delete(mstrDir, True)
    End Sub

    ''' <summary>
    ''' ファイル選択画面(Mono の CommonDialog の画面)にファイル名を入れて開く/保存を押す。
    ''' 画面自身が出すメッセージ(上書き確認等)は閉じ、受け付けられなければ画面を取り消す
    ''' </summary>
    Private Shared Function Choose(ByVal strPath As String) As Action(Of Form)
        Return Sub(f)
                   ' The file-name box is the first ComboBox with DropDown style on the file
                   ' dialog.
                   f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strPath
                   ' The timer is started before the click. Any message the dialog shows during
                   ' PerformClick runs a nested modal loop, where the timer ticks every 200 ms and
                   ' cancels every modal form other than f.
                   Using objTimer As New Timer With {.Interval = 200}
                       AddHandler objTimer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(o) o.Modal AndAlso o IsNot f).ToList().ForEach(Sub(o) o.DialogResult = DialogResult.Cancel)
                       objTimer.Start()
                       CType(f.AcceptButton, Button).PerformClick()
                   End Using
                   ' If the click left DialogResult at None, the name was rejected, so the dialog
                   ' is cancelled instead of waiting forever.
                   If f.DialogResult = DialogResult.None Then f.DialogResult = DialogResult.Cancel
               End Sub
    End Function

    ''' <summary>ファイル画面はテストのフォルダで開く(前回のフォルダは ~/.mono/mwf_config にあり、消えていると名前を受け付けない)</summary>
    Private Sub StartIn(ByVal v As TGDView.frmNonoView)
        For Each objDialog As FileDialog In {v.dlgOpen, v.dlgSave, v.dlgWrite}
            objDialog.InitialDirectory = mstrDir
        Next
    End Sub

    ''' <summary>圧力取得開始から intLines 件がオートセーブに入るまで取得して停止する</summary>
    Private Shared Sub Poll(ByVal v As TGDView.frmNonoView, ByVal intLines As Integer, ParamArray aActs() As Action(Of Form))
        ' aActs answer prompts that start may raise, such as the confirmation to discard the
        ' current log.
        Press(v.cmdStartMesure, aActs)
        ' Polling continues until the autosave has at least intLines measurement lines, or the
        ' 5000 limit is reached.
        Assert.That(Gauges.Until(Function() DataLines(gstrAutoSaveFileName).Length >= intLines, 5000), [Is].True)
        Press(v.cmdStopMesure)
    End Sub

    ''' <summary>オートセーブファイルの測定行(ヘッダ13行と付箋の行を除く)</summary>
    Private Shared Function DataLines(ByVal strFile As String) As String()
        Dim astrLines() As String = IO.File.ReadAllLines(strFile)
        ' The first 13 lines are skipped as the header, and note lines starting with INS or DEL
        ' are dropped.
        Return astrLines.Skip(13).Where(Function(l) Not l.StartsWith("INS") AndAlso Not l.StartsWith("DEL")).ToArray()
    End Function

    ''' <summary>グラフの点 intPoint にマウスを置き、出たツールチップを返す</summary>
    ''' <summary>グラフの点1 のツールチップ</summary>
    Private Shared Function Point1(ByVal v As TGDView.frmNonoView) As String
        ' An x of Width \ 100 lands on point 1. For example, an 800-pixel graph gives x = 8.
        Return GraphTip(v, v.picGraph.Width \ 100)
    End Function

    ''' <summary>メモ入力画面にメモを書いて OK</summary>
    Private Shared Function Memo(ByVal strMemo As String) As Action(Of Form)
        Return Sub(f)
                   CType(f, TGDView.frmFusen).TextMemo.Text = strMemo
                   CType(f, TGDView.frmFusen).OK_Button.PerformClick()
               End Sub
    End Function

    <Test>
    Public Sub OpenLoadsAutoSaveLogButNotOtherText()
        Dim strText As String = IO.Path.Combine(mstrDir, "memo.txt")
        ' This file is plain text with no log header.
        IO.File.WriteAllText(strText, "not a log" & vbCrLf)
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    StartIn(v)
                    Poll(v, 2)
                    ' The tip of a live point is kept so it can be compared with the same point
                    ' after reloading.
                    Dim strTip As String = Point1(v)
                    ' 途中で切れた付箋の行で読めないオートセーブ(読込エラー)、ログでないテキスト(ヘッダ不正)は開けず、ログは空になる
                    Dim strTorn As String = IO.Path.Combine(mstrDir, "torn.txt")
                    ' The copy is a valid autosave with a cut-off INS line appended, so its header
                    ' is fine but reading fails.
                    IO.File.WriteAllText(strTorn, IO.File.ReadAllText(gstrAutoSaveFileName) & "INS,1" & vbCrLf)
                    For Each strBad As String In {strTorn, strText}
                        ' Yes answers the discard confirmation, and OK closes the error message.
                        Assert.That(Press(v.mnuMenuFileOpen, Choose(strBad), Modals.Answer(DialogResult.Yes), Modals.Answer(DialogResult.OK)).Texts,
                                    [Is].EqualTo({"現データが廃棄されます。処理を続けますか？", "エラー。開けませんでした。"}))
                    Next
                    ' A tip of just "Point=1" with no values shows that the failed open left the
                    ' log empty.
                    Assert.That(Point1(v), [Is].EqualTo("Point=1"))
                    ' 本物のオートセーブは読める(空なので廃棄の確認は出ない)
                    Assert.That(Press(v.mnuMenuFileOpen, Choose(gstrAutoSaveFileName), Modals.Answer(DialogResult.OK)).Texts, [Is].EqualTo({"ロード完了"}))
                    ' The reloaded point matches the live one and includes channel 1's value after
                    ' "1 : ".
                    Assert.That(Point1(v), [Is].EqualTo(strTip).And.Contains("1 : "))
                    ' 前のマイナーバージョン(3.10)が書いたオートセーブも同じ値で読める
                    Dim objSjis As Text.Encoding = Text.Encoding.GetEncoding("shift_jis")
                    Dim astrOld() As String = IO.File.ReadAllLines(gstrAutoSaveFileName, objSjis)
                    astrOld(2) = "10"
                    Dim strOld As String = IO.Path.Combine(mstrDir, "old.txt")
                    IO.File.WriteAllLines(strOld, astrOld, objSjis)
                    ' Last skips the discard confirmation, which comes before the load message
                    ' because the log is no longer empty.
                    Assert.That(Press(v.mnuMenuFileOpen, Choose(strOld), Modals.Answer(DialogResult.Yes), Modals.Answer(DialogResult.OK)).Texts.Last(), [Is].EqualTo("ロード完了"))
                    Assert.That(Point1(v), [Is].EqualTo(strTip))
                End Sub)
        End Using
    End Sub

    <Test>
    Public Sub SavedLogOpensBackWithItsNotes()
        Dim strFile As String = IO.Path.Combine(mstrDir, "log.nnv")
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    StartIn(v)
                    ' Three points are taken, and the note is placed on point 1, the point under
                    ' the mouse.
                    Poll(v, 3)
                    Dim strTip As String = Point1(v)
                    Press(v.mnuFusenInput, Memo("before vent"))
                    Assert.That(Press(v.mnuMenuFileSave, Choose(strFile), Modals.Answer(DialogResult.OK)).Texts, [Is].EqualTo({"セーブ完了"}))
                    ' 新しい取得でログと付箋を消す(1件だけ)
                    Poll(v, 1, Modals.Answer(DialogResult.Yes))
                    Assert.That(Point1(v), [Is].EqualTo("Point=1"))
                    ' ログでないクラスを入れた .nnv は、そのクラスを作らずに開けない
                    Dim strOther As String = IO.Path.Combine(mstrDir, "other.nnv")
                    Using objStream As IO.FileStream = IO.File.Create(strOther)
                        ' BinaryFormatter writes a Stranger object into a file with the log
                        ' extension.
                        Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(objStream, New Stranger())
                    End Using
                    Assert.That(Press(v.mnuMenuFileOpen, Choose(strOther), Modals.Answer(DialogResult.Yes), Modals.Answer(DialogResult.OK)).Texts.Last(), [Is].EqualTo("エラー。開けませんでした。"))
                    ' blnMade stays False only if no Stranger instance was ever built from the
                    ' file.
                    Assert.That(Stranger.blnMade, [Is].False)
                    Assert.That(Press(v.mnuMenuFileOpen, Choose(strFile), Modals.Answer(DialogResult.Yes), Modals.Answer(DialogResult.OK)).Texts.Last(), [Is].EqualTo("ロード完了"))
                    ' The note appears on the tip after a CRLF, so it was saved and reloaded with
                    ' the point.
                    Assert.That(Point1(v), [Is].EqualTo(strTip & vbCrLf & "before vent"))
                End Sub)
        End Using
    End Sub

    ''' <summary>ログでないクラス。ファイルから作られると blnMade が立つ</summary>
    <Serializable>
    Public Class Stranger
        ''' <summary>
        ''' Shared, so the flag survives beyond the deserialized object and can be read from the
        ''' test.
        ''' </summary>
        Public Shared blnMade As Boolean
        <Runtime.Serialization.OnDeserialized>
        Private Sub Made(ByVal objContext As Runtime.Serialization.StreamingContext)
            ' OnDeserialized runs only after the formatter has built an instance, so this line
            ' marks that one was made.
            blnMade = True
        End Sub
    End Class

    <Test>
    Public Sub CsvHasTheLogValuesAndNotes()
        Dim strFile As String = IO.Path.Combine(mstrDir, "log.csv")
        Using objGauges As New Gauges("TG102C", "CCTG200")
            RunMain(objGauges.strPort, 2,
                Sub(v)
                    StartIn(v)
                    Poll(v, 3)
                    ' Point1 is called only to leave the mouse on point 1, where the note then
                    ' attaches. The CSV check below expects the note on row 1.
                    Point1(v)
                    Press(v.mnuFusenInput, Memo("gas in, 2nd"))
                    Assert.That(Press(v.mnuMenuFileWrite, Choose(strFile), Modals.Answer(DialogResult.OK)).Texts, [Is].EqualTo({"保存完了"}))
                End Sub)
            ' 1行 = 番号, ch1..ch4 の圧力とステータス, メモ
            Dim astrAuto() As String = DataLines(gstrAutoSaveFileName)
            Dim lstRows As New List(Of String())
            ' Quoted fields must be honored, because the memo "gas in, 2nd" contains a comma.
            Using objParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFile) With {.Delimiters = {","}, .HasFieldsEnclosedInQuotes = True}
                Do Until objParser.EndOfData
                    lstRows.Add(objParser.ReadFields())
                Loop
            End Using
            ' The CSV has one row per autosave measurement line, with no header row.
            Assert.That(lstRows.Count, [Is].EqualTo(astrAuto.Length))
            For intI As Integer = 0 To astrAuto.Length - 1
                ' The first four comma fields of the autosave line are trimmed for comparison.
                Dim astrValues() As String = astrAuto(intI).Split(","c).Take(4).Select(Function(s) s.Trim()).ToArray()
                ' Each CSV row starts with its zero-based row number, followed by those four
                ' autosave values.
                Assert.That(lstRows(intI).Take(5), [Is].EqualTo({CStr(intI)}.Concat(astrValues)))
                ' Field 9 is the memo. Only row 1, the point that got the note, has it.
                Assert.That(lstRows(intI)(9), [Is].EqualTo(If(intI = 1, "gas in, 2nd", "")))
            Next
        End Using
    End Sub

    <Test>
    Public Sub SplitLogIsSavedOneFilePerPart()
        Dim strFile As String = IO.Path.Combine(mstrDir, "log.nnv")
        Dim astrParts() As String = {IO.Path.Combine(mstrDir, "log000.nnv"), IO.Path.Combine(mstrDir, "log001.nnv")}
        For Each strPart As String In astrParts
            ' The pre-existing parts force the overwrite question. Their "old" content shows
            ' whether they were replaced.
            IO.File.WriteAllText(strPart, "old")
        Next
        ' 上書き確認に答えて本文を残す。同じ画面が続けて出ると Modals は答えないので、出たままなら「いいえ」で閉じる
        Dim lstAsked As New List(Of String)
        ' fncAnswer builds a handler that records the box's message and then clicks the chosen
        ' button.
        Dim fncAnswer = Function(fncButton As Func(Of TGDView.frmFileSaveMsgBox, Button)) As Action(Of Form)
                            Return Sub(f)
                                       lstAsked.Add(CType(f, TGDView.frmFileSaveMsgBox).lblMessage.Text)
                                       fncButton(CType(f, TGDView.frmFileSaveMsgBox)).PerformClick()
                                   End Sub
                        End Function
        Dim intSeen As Integer
        Dim objWatch As New Timer With {.Interval = 300}
        AddHandler objWatch.Tick, Sub()
                                      Dim objBox = TGDView.My.MyProject.Forms.frmFileSaveMsgBox
                                      ' intSeen counts consecutive ticks on which the box is
                                      ' visible and resets to 0 when it is hidden. On the second
                                      ' tick in a row (about 600 ms), No is clicked.
                                      intSeen = If(objBox.Visible, intSeen + 1, 0)
                                      If intSeen = 2 Then fncAnswer(Function(b) b.cmdNo)(objBox)
                                  End Sub
        Using objGauges As New Gauges("TG102C")
            RunMain(objGauges.strPort, 1,
                Sub(v)
                    StartIn(v)
                    Press(v.cmdStartMesure)
                    Assert.That(Gauges.Until(Function() DataLines(gstrAutoSaveFileName).Length >= 2, 5000), [Is].True)
                    ' 360000 件目が次の取得になるよう番号を進める(1秒以上後なので次のファイルは別名)
                    Dim objLog As GraphDatas = CType(v.GetType().GetField("mudtLogDatas", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(v), GraphDatas)
                    ' This makes intStartX + intNumber equal cintMaxLogData - 1, so the next point
                    ' taken is number cintMaxLogData. With intNumber 2, intStartX becomes
                    ' cintMaxLogData - 3.
                    objLog.intStartX = cintMaxLogData - 1 - objLog.intNumber
                    Dim strFirst As String = gstrAutoSaveFileName
                    ' The autosave file name must change and the new file must hold a line, which
                    ' shows that the new point went into a second file.
                    Assert.That(Gauges.Until(Function() gstrAutoSaveFileName <> strFirst AndAlso DataLines(gstrAutoSaveFileName).Length >= 1, 5000), [Is].True)
                    Press(v.cmdStopMesure)
                    ' 2つ目の部分の最初の点に付箋
                    Enumerable.Range(0, v.picGraph.Width).First(Function(x) GraphTip(v, x).StartsWith("Point=" & cintMaxLogData & vbCrLf))
                    Press(v.mnuFusenInput, Memo("part 2"))
                    ' いいえ: 何も保存しない。全て上書き: 以降は聞かずに全部保存
                    objWatch.Start()
                    ' Answering No to the first overwrite question leaves both old parts
                    ' untouched. Only a message mentioning two NNV files is shown.
                    Dim objModals As Modals = Press(v.mnuMenuFileSave, Choose(strFile), Modals.Answer(DialogResult.Yes), fncAnswer(Function(b) b.cmdNo))
                    Assert.That(objModals.Texts.Single(), Does.Contain("2件のNNVファイル"))
                    Assert.That(astrParts.Select(Function(s) IO.File.ReadAllText(s)), [Is].All.EqualTo("old"))
                    objModals = Press(v.mnuMenuFileSave, Choose(strFile), Modals.Answer(DialogResult.Yes), fncAnswer(Function(b) b.cmdAllYes))
                    Assert.That(objModals.Texts.Last(), [Is].EqualTo("セーブ完了"))
                    Dim strAsk As String = "log000.nnvが既に存在します。" & vbCrLf & "上書きしてもよろしいですか？"
                    ' Two identical questions, both about log000, mean that All Yes answered once
                    ' and then saved log001 without asking again.
                    Assert.That(lstAsked, [Is].EqualTo({strAsk, strAsk}))
                    ' 各部分はそのオートセーブファイルの測定値と付箋を持つ
                    For intI As Integer = 0 To 1
                        Dim objPart As New GraphDatas(10), objNotes As New FusenDatas(10)
                        Assert.That(LoadLogFile(astrParts(intI), objPart, objNotes), [Is].True)
                        ' Part intI starts at intI*cintMaxLogData and holds as many points as its
                        ' autosave file has lines. The note count gives 0 for part 0 and 1 for
                        ' part 1.
                        Assert.That({objPart.intStartX, objPart.intNumber, objNotes.IsSaveMemoCount(cintMaxLogData, cintMaxLogData)},
                                    [Is].EqualTo({intI * cintMaxLogData, DataLines(If(intI = 0, strFirst, gstrAutoSaveFileName)).Length, intI}))
                    Next
                End Sub)
        End Using
        ' The watch timer is disposed only after RunMain has returned, so it keeps working through
        ' both saves.
        objWatch.Dispose()
    End Sub

End Class
