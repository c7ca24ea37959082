' テスト用の道具: ゲージの代役(stubs/GaugeStub)を擬似端末で起動し、プログラムを Main から動かす
Imports System.Runtime.ExceptionServices

''' <summary>socat の擬似端末対とゲージの代役を起動する。Dispose で両方を終える。</summary>
Public Class Gauges
    Implements IDisposable

    ''' <summary>
    ''' The repository root is four directories above the test output directory.
    ''' </summary>
    Public Shared ReadOnly strRoot As String = IO.Path.GetFullPath(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", ".."))
    Public ReadOnly strPort As String
    Private ReadOnly mlstLog As New List(Of String)
    Private ReadOnly mobjSocat As Process
    Private ReadOnly mobjStub As Process

    Public Sub New(ParamArray astrModels() As String)
        ' A fresh temporary directory per instance keeps the link paths of separate runs apart.
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tgd" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(strDir)
        strPort = IO.Path.Combine(strDir, "prog")
        Dim strFar As String = IO.Path.Combine(strDir, "gauge")
        ' The program opens strPort and the stub opens strFar; socat joins the two.
        mobjSocat = PtyPair(strPort, strFar)
        ' The stub runs under mono with the far end and the model names as arguments.
        Dim objInfo As New ProcessStartInfo("mono", """" & IO.Path.Combine(strRoot, "stubs", "GaugeStub", "bin", "Debug", "net48", "GaugeStub.exe") & """ " & strFar & " " & String.Join(" ", astrModels)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        mobjStub = Process.Start(objInfo)
        ' The output handler runs on another thread, so every access to the list is locked.
        AddHandler mobjStub.OutputDataReceived, Sub(s, e)
                                                    If e.Data Is Nothing Then Exit Sub
                                                    SyncLock mlstLog
                                                        mlstLog.Add(e.Data)
                                                    End SyncLock
                                                End Sub
        mobjStub.BeginOutputReadLine()
        ' Waits up to 10 s for the stub's banner line; the result is not checked.
        Until(Function() Log.Any(Function(l) l.StartsWith("# GaugeStub")), 10000)
    End Sub

    ''' <summary>代役が受け取った行と返した行("&lt; ..." / "&gt; ...")</summary>
    Public ReadOnly Property Log As String()
        Get
            SyncLock mlstLog
                ' Returns a copy, so callers can enumerate it while new lines arrive.
                Return mlstLog.ToArray()
            End SyncLock
        End Get
    End Property

    ''' <summary>代役が受け取ったコマンド</summary>
    Public Function Received() As String()
        Return Log.Where(Function(l) l.StartsWith("< ")).Select(Function(l) l.Substring(2)).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the stub and socat before deleting the directory with both links.
        Kill(mobjStub, mobjSocat)
        IO.Directory.Delete(IO.Path.GetDirectoryName(strPort), True)
    End Sub

    ''' <summary>socat で擬似端末の対を作り、両端のリンクができるまで待つ</summary>
    Public Shared Function PtyPair(ByVal strA As String, ByVal strB As String) As Process
        ' Raw mode with echo off passes bytes through unchanged and echoes nothing back; each link
        ' makes a path that points at one end of the pty pair.
        Dim objSocat As Process = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & strA & " pty,raw,echo=0,link=" & strB) With {.UseShellExecute = False})
        Until(Function() IO.File.Exists(strA) AndAlso IO.File.Exists(strB), 5000)
        Return objSocat
    End Function

    Public Shared Sub Kill(ParamArray aobjProcesses() As Process)
        For Each objProcess As Process In aobjProcesses
            Try
                ' Errors such as a process that has already exited are ignored, so each remaining
                ' process is still killed.
                objProcess.Kill()
                objProcess.WaitForExit(2000)
            Catch
            End Try
        Next
    End Sub

    ''' <summary>条件が満たされるまでメッセージを処理しながら待つ</summary>
    Public Shared Function Until(ByVal fncDone As Func(Of Boolean), ByVal intMs As Integer) As Boolean
        Dim objWatch As Stopwatch = Stopwatch.StartNew()
        ' The condition is checked first, so an already true condition returns True at once.
        ' DoEvents keeps forms and timers working on the calling thread; the result is False after
        ' intMs.
        Do Until fncDone()
            If objWatch.ElapsedMilliseconds > intMs Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function
End Class

''' <summary>
''' 開いたモーダル画面(メッセージボックスを含む)に順に答える。答えた
''' メッセージボックスの本文は Texts に残る。
''' </summary>
Public Class Modals
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly mqueActs As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' A Windows Forms Timer ticks on the UI thread, including inside a modal dialog's message
    ''' loop.
    ''' </summary>
    Private ReadOnly mobjTimer As New Timer With {.Interval = 50}
    Private mobjLast As Form

    Public Sub New(ParamArray aActs() As Action(Of Form))
        For Each objAct As Action(Of Form) In aActs
            mqueActs.Enqueue(objAct)
        Next
        AddHandler mobjTimer.Tick, AddressOf OnTick
        mobjTimer.Start()
    End Sub

    ''' <summary>メッセージボックスを含むモーダル画面にその結果を返す</summary>
    Public Shared Function Answer(ByVal enmResult As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = enmResult
    End Function

    Public ReadOnly Property Pending As Integer
        Get
            Return mqueActs.Count
        End Get
    End Property

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
        ' Waits until the last answered form hides, so one dialog is not answered twice.
        If mobjLast IsNot Nothing AndAlso mobjLast.Visible Then Exit Sub
        ' The last visible modal form in OpenForms is taken as the one on top.
        Dim objForm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If objForm Is Nothing Then Exit Sub
        mobjLast = objForm
        ' 同じフォーム(既定のインスタンス)がもう一度開いても答えられるよう、閉じたら忘れる
        AddHandler objForm.VisibleChanged, AddressOf OnHidden
        ' Only Mono's message-box form has this private field, so ordinary dialogs add nothing to
        ' Texts.
        Dim objField = objForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If objField IsNot Nothing Then Texts.Add(CStr(objField.GetValue(objForm)))
        If mqueActs.Count = 0 Then
            ' 予定外の画面は閉じる
            objForm.DialogResult = DialogResult.Cancel
        Else
            ' Actions are used in the order they were given, one per dialog.
            mqueActs.Dequeue()(objForm)
        End If
    End Sub

    Private Sub OnHidden(ByVal sender As Object, ByVal e As EventArgs)
        ' VisibleChanged also fires on show; only the hide detaches the handler and clears
        ' mobjLast.
        If CType(sender, Form).Visible Then Exit Sub
        RemoveHandler CType(sender, Form).VisibleChanged, AddressOf OnHidden
        If sender Is mobjLast Then mobjLast = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjTimer.Stop()
    End Sub
End Class

Public Module Program
    ''' <summary>
    ''' 設定(ポート、チャンネル)を保存してから modPublic.Main で起動し、メイン画面が
    ''' 表示されたら本体を実行して閉じる。
    ''' </summary>
    Public Sub RunMain(ByVal strPort As String, ByVal intChannels As Integer, ByVal subBody As Action(Of TGDView.frmNonoView), ParamArray astrArgs() As String)
        ' Settings are saved before Main so the program reads them at startup.
        Dim objSettings = TGDView.My.MySettings.Default
        objSettings.strCommPort01 = strPort
        objSettings.strCommPort02 = "(NO USE)"
        objSettings.strCommPort03 = "(NO USE)"
        objSettings.strCommPort04 = "(NO USE)"
        ' The first intChannels of the three channels are switched on.
        objSettings.TGChannel1 = If(intChannels >= 1, 1, 0)
        objSettings.TGChannel2 = If(intChannels >= 2, 1, 0)
        objSettings.TGChannel3 = If(intChannels >= 3, 1, 0)
        objSettings.intPressTimer = 1000
        objSettings.Save()
        Dim exError As Exception = Nothing
        ' The tick comes 200 ms after Main's message loop starts, so the body runs on the UI
        ' thread with the form open.
        Dim objTimer As New Timer With {.Interval = 200}
        AddHandler objTimer.Tick, Sub()
                                      ' Stopping first makes the body run only once, even while it
                                      ' pumps messages itself.
                                      objTimer.Stop()
                                      Dim objView = Application.OpenForms.OfType(Of TGDView.frmNonoView)().First()
                                      Try
                                          subBody(objView)
                                      Catch ex As Exception
                                          ' The exception is held so the window still closes and
                                          ' Main can return.
                                          exError = ex
                                      End Try
                                      ' Any confirmation dialog shown while closing is answered
                                      ' Yes.
                                      Using New Modals(Modals.Answer(DialogResult.Yes))
                                          objView.Close()
                                      End Using
                                  End Sub
        objTimer.Start()
        Try
            ' Main returns only after the main window has closed.
            TGDView.modPublic.Main(astrArgs)
        Finally
            objTimer.Stop()
        End Try
        ' Rethrows the body's exception with its original stack trace.
        If exError IsNot Nothing Then ExceptionDispatchInfo.Capture(exError).Throw()
    End Sub

    ''' <summary>マウス移動/クリックを送る(フレームワークの OnMouseMove/OnMouseClick を呼ぶ)</summary>
    Public Sub Mouse(ByVal objControl As Control, ByVal intX As Integer, ByVal intY As Integer, Optional ByVal enmButton As MouseButtons = MouseButtons.None)
        Dim strName As String = If(enmButton = MouseButtons.None, "OnMouseMove", "OnMouseClick")
        ' The protected handlers are called by reflection with a click count of 1, so the
        ' control's events run without a real pointer.
        GetType(Control).GetMethod(strName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(objControl, {New MouseEventArgs(enmButton, 1, intX, intY, 0)})
    End Sub

    ''' <summary>グラフの x の位置にマウスを置いたときのツールチップ</summary>
    Public Function GraphTip(ByVal v As TGDView.frmNonoView, ByVal intX As Integer) As String
        Mouse(v.picGraph, intX, v.picGraph.Height \ 2)
        Return v.ttpGraphData.GetToolTip(v.picGraph)
    End Function

    ''' <summary>ボタン等を押し、押した処理の中で開くモーダル画面に順に答える</summary>
    Public Function Press(ByVal objTarget As Object, ParamArray aActs() As Action(Of Form)) As Modals
        ' The Modals timer runs during PerformClick, answering dialogs opened by the click in
        ' their nested loop. The returned object is already disposed, but Texts and Pending can
        ' still be read.
        Using objModals As New Modals(aActs)
            If TypeOf objTarget Is Button Then
                CType(objTarget, Button).PerformClick()
            Else
                CType(objTarget, ToolStripItem).PerformClick()
            End If
            Return objModals
        End Using
    End Function
End Module

''' <summary>
''' プログラムと代役の間の中継。代役からの各行を fncLine(直前の行, その行) の返す行に差し替えて
''' プログラムへ渡す(代役が返さない応答を作るため)。
''' </summary>
Public Class Relay
    Implements IDisposable
    Public ReadOnly strPort As String
    Private ReadOnly mobjSocat As Process

    Public Sub New(ByVal strGaugePort As String, ByVal fncLine As Func(Of String, String, String))
        ' The program is pointed at strPort; the gauge side connects through the mid link.
        strPort = strGaugePort & "-relay"
        Dim strMid As String = strGaugePort & "-mid"
        mobjSocat = Gauges.PtyPair(strPort, strMid)
        ' strLast is captured by the closure and touched only by the gauge-to-program thread.
        Dim strLast As String = Nothing
        ' Program-to-gauge traffic passes unchanged; only gauge replies are rewritten, with the
        ' previous reply as context.
        Pipe(strMid, strGaugePort, Function(l) l)
        Pipe(strGaugePort, strMid, Function(l)
                                       Dim strOut As String = fncLine(strLast, l)
                                       strLast = l
                                       Return strOut
                                   End Function)
    End Sub

    ''' <summary>strFrom から読んだ行(CR 区切り)を fncLine で変えて strTo へ書く</summary>
    Private Shared Sub Pipe(ByVal strFrom As String, ByVal strTo As String, ByVal fncLine As Func(Of String, String))
        ' A buffer size of 1 forwards each byte without holding data back.
        Dim objIn As New IO.FileStream(strFrom, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite, 1)
        Dim objOut As New IO.FileStream(strTo, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite, 1)
        Dim objThread As New Threading.Thread(
            Sub()
                Dim objLine As New Text.StringBuilder
                ' A read or write error, such as a closed pty, ends the thread quietly.
                Try
                    Do
                        Dim intByte As Integer = objIn.ReadByte()
                        If intByte < 0 Then Exit Do
                        ' Only CR ends a line; other bytes, including LF, stay in the line text.
                        If intByte <> 13 Then objLine.Append(ChrW(intByte)) : Continue Do
                        ' The rewritten line is sent as ASCII with its CR restored.
                        Dim abytLine() As Byte = Text.Encoding.ASCII.GetBytes(fncLine(objLine.ToString()) & vbCr)
                        objLine.Clear()
                        objOut.Write(abytLine, 0, abytLine.Length)
                        objOut.Flush()
                    Loop
                Catch
                End Try
            End Sub) With {.IsBackground = True}
        objThread.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only socat is killed; the background pipe threads end on a read error or when the
        ' process exits.
        Gauges.Kill(mobjSocat)
    End Sub
End Class
