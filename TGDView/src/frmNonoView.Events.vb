' Handles the viewer form's user events for up to four gauge channels: sending setting,
' adjustment, degas and tough-mode commands to devices, choosing the serial port, and redrawing
' the pressure display. Device work follows one pattern: skip channels that are disabled (and, for
' most buttons, not selected in lstDataNo), call InitialComm, exchange data, then CloseComm. A
' timer callback polls pressure data, while tmrRepaint copies the latest pressure strings and
' status bits into the labels and redraws the graph or analog meter. The graph shows a window of
' mudtLogDatas picked by the scroll position, mintZoom and mintMaxGraphData, which
' hsbGraph_ValueChanged copies into mudtGraphDatas before each redraw. The same class also serves
' as the separate log window held in gfrmLog.
Imports TGDView.modPublic
Partial Public Class frmNonoView
    Inherits System.Windows.Forms.Form

#Region "   ボタン操作   "

    ''' <summary>
    ''' Opens the model-specific settings dialog for each enabled and selected channel in turn, then
    ''' writes the edited settings back to the device if the user presses OK.
    ''' </summary>
    Private Sub cmdSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetting.Click
        Dim intAddress As Integer

        ' The dialogs only open while flgStart is True; when it is False the message says logging
        ' is running and nothing is sent to any device.
        If flgStart = False Then
            MsgBox("ログ取得中はタフゲージ設定を行うことができません。" _
                & vbCrLf & "圧力取得停止ボタンを押してから行って下さい")
            Exit Sub
        End If

        For intAddress = 0 To 3
            ' Or evaluates both sides, so GetSelected is called for all four indices and lstDataNo
            ' must hold at least four items.
            If gaintGraphEnabled(intAddress) = 0 Or lstDataNo.GetSelected(intAddress) = False Then
                GoTo Continue_For
            End If

            InitialComm(intAddress)
            ' Bit 31 of the result from GetSettingSingle marks that no device answered; only when
            ' it is clear is intTGVer trusted to pick the dialog.
            If GetSettingSingle(intAddress, gaudtSetting(intAddress), False) And &H80000000 Then
                MsgBox("No." & intAddress + 1 & ":接続機器がありません。ポート設定を確認してください。")
            Else
                ' Each branch loads the channel's current settings into that model's form;
                ' SetSettingSingle runs only after OK, and a nonzero return from it shows the
                ' failure message.
                Select Case gaudtSetting(intAddress).intTGVer
                    Case cintVersionTG100
                        frmSettingTG100.LoadSetting(intAddress)
                        If frmSettingTG100.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。" & vbCrLf & "測定を停止してから設定して下さい。")
                            End If
                        End If
                    Case cintVersionTG101
                        frmSettingTG101.LoadSetting(intAddress)
                        If frmSettingTG101.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG102S
                        frmSettingTG102S.LoadSetting(intAddress)
                        If frmSettingTG102S.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG102C
                        frmSettingTG102CS.LoadSetting(intAddress)
                        If frmSettingTG102CS.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG200C
                        frmSettingTG200C.LoadSetting(intAddress)
                        If frmSettingTG200C.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionCCTG100S
                        frmSettingCCTG100S.LoadSetting(intAddress)
                        If frmSettingCCTG100S.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionCCTG200
                        frmSettingCCTG200.LoadSetting(intAddress)
                        If frmSettingCCTG200.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG200P
                        frmSettingTG200P.LoadSetting(intAddress)
                        If frmSettingTG200P.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG200
                        frmSettingTG200.LoadSetting(intAddress)
                        If frmSettingTG200.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG201C
                        frmSettingTG201C.LoadSetting(intAddress)
                        If frmSettingTG201C.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG201P
                        frmSettingTG201P.LoadSetting(intAddress)
                        If frmSettingTG201P.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG300C
                        frmSettingTG300C.LoadSetting(intAddress)
                        If frmSettingTG300C.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG301C
                        frmSettingTG301C.LoadSetting(intAddress)
                        If frmSettingTG301C.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    Case cintVersionTG300P
                        frmSettingTG300P.LoadSetting(intAddress)
                        If frmSettingTG300P.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If SetSettingSingle(intAddress, gaudtSetting(intAddress)) Then
                                MsgBox("正しく設定できませんでした。")
                            End If
                        End If
                    ' A version constant with no matching dialog gets a per-channel message, and
                    ' the loop carries on with the next channel.
                    Case Else
                        MsgBox("No." & intAddress + 1 & ":接続機器を識別できませんでした。")
                End Select
            End If

            ' Reached by every opened channel, whether the read failed, the dialog was cancelled
            ' or the write failed, so no port is left open; skipped channels never call
            ' InitialComm and jump past this.
            CloseComm(intAddress)
Continue_For:
        Next

    End Sub

    ''' <summary>
    ''' Finds every enabled channel whose device is an adjustable model and opens one adjustment
    ''' dialog covering all of them as a bit mask.
    ''' </summary>
    Private Sub cmdAdjust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdjust.Click
        Dim intAddress As Integer
        Dim intAdjustFlag As Integer

        If flgStart = False Then
            MsgBox("ログ取得中は調整を行うことができません。" _
                & vbCrLf & "圧力取得停止ボタンを押してから行って下さい")
            Exit Sub
        End If

        ' Bit n of intAdjustFlag means channel n can be adjusted; unlike the other buttons, the
        ' lstDataNo selection is not checked here.
        intAdjustFlag = 0

        For intAddress = 0 To 3

            If gaintGraphEnabled(intAddress) = 0 Then
                GoTo Continue_For
            End If

            InitialComm(intAddress)

            ' A nonzero result from the first read (with True as the third argument) skips the
            ' channel, but its port is still closed at Close_Comm.
            If GetSettingSingle(intAddress, gaudtSetting(intAddress), True) Then
                GoTo Close_Comm
            End If

            Select Case gaudtSetting(intAddress).intTGVer
                Case _
                        cintVersionTG102C, _
                        cintVersionTG200C, _
                        cintVersionTG200P, _
                        cintVersionTG201C, _
                        cintVersionTG201P, _
                        cintVersionTG300C, _
                        cintVersionTG301C, _
                        cintVersionTG300P

                    ' Only listed models get a second full read; any other version falls through
                    ' to Close_Comm without setting a bit.
                    If GetSettingSingle(intAddress, gaudtSetting(intAddress), False) Then
                        GoTo Close_Comm
                    End If

                    ' Sets the channel's bit: for example, channels 0 and 2 adjustable gives 1 Or
                    ' 4 = 5.
                    intAdjustFlag = intAdjustFlag Or CInt(2 ^ intAddress)
                Case Else
                    GoTo Close_Comm
            End Select
Close_Comm:

            CloseComm(intAddress)
Continue_For:

        Next

        ' With no bit set the dialog is never shown, so SetNo always receives a mask of at least
        ' one channel.
        If intAdjustFlag = 0 Then
            MsgBox("調整可能な接続機器はありません。")
            Exit Sub
        End If

        frmAdjustTG102CS.SetNo(intAdjustFlag)
        frmAdjustTG102CS.ShowDialog()

    End Sub

#End Region

#Region "   タイマー処理   "

    ''' <summary>
    ''' Called on each elapse of mtmrTimer, which has no Handles clause here; the result of
    ''' GetPressData is kept in intCommRet but not examined.
    ''' </summary>
    Private Sub mtmrTimer_OnElapsed(ByVal source As System.Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim intCommRet As Integer

        DebugComm()
        intCommRet = GetPressData()

    End Sub

    ''' <summary>
    ''' Copies the last pressure string and status word of each channel into its labels, then
    ''' redraws the current view mode.
    ''' </summary>
    Private Sub tmrRepaint_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRepaint.Tick
        Static intSkipCount As Integer = 255
        Dim intAddress As Integer

        '描画時間はコンピュータの能力に依存するため
        '指定された時間よりも短い間隔で呼び出される
        'ことがある

        For intAddress = 0 To 3
            '圧力表示
            malblPressValue(intAddress).Text = mastrLastPress(intAddress)
            '状態表示
            If maintLastStatus(intAddress) <> -1 Then
                ' The alarm colour follows a fixed priority: bit 0 first, then bit &H80000, then
                ' bit &H4000 or bit 1. For example, status &H80001 shows a red ALM, not the orange
                ' warning.
                If maintLastStatus(intAddress) And 1 Then
                    '   TGUプラスアラームあり
                    malblPressALM(intAddress).Visible = True
                    malblPressWNG(intAddress).Visible = False
                    malblPressStateAlarm(intAddress).ForeColor = Color.Red
                    malblPressALM(intAddress).ForeColor = Color.Red
                ElseIf maintLastStatus(intAddress) And &H80000 Then
                    '   TGII警告モード
                    malblPressALM(intAddress).Visible = False
                    malblPressWNG(intAddress).Visible = True
                    malblPressStateAlarm(intAddress).ForeColor = Color.Orange
                    malblPressWNG(intAddress).ForeColor = Color.Orange
                ElseIf (maintLastStatus(intAddress) And &H4000) Or _
                    (maintLastStatus(intAddress) And 2) Then
                    '   TGU外部アラーム
                    malblPressALM(intAddress).Visible = True
                    malblPressWNG(intAddress).Visible = False
                    malblPressStateAlarm(intAddress).ForeColor = Color.Green
                    malblPressALM(intAddress).ForeColor = Color.White
                Else
                    '   TGUプラスアラームなし
                    malblPressALM(intAddress).Visible = True
                    malblPressWNG(intAddress).Visible = False
                    malblPressStateAlarm(intAddress).ForeColor = Color.White
                    malblPressALM(intAddress).ForeColor = Color.White
                End If

                ' Bit 1 also feeds the green branch above, so a status with only bit 1 set shows a
                ' green state label and a black EMI label.
                If maintLastStatus(intAddress) And 2 Then
                    '   非逸脱時
                    malblPressEMI(intAddress).ForeColor = Color.Black
                Else
                    '   逸脱時
                    malblPressEMI(intAddress).ForeColor = Color.White
                End If

                ' The degas (&H40), tough mode (&H20), SP1 (4) and SP2 (8) indicators are each
                ' driven by their own bit, separately from the alarm priority chain.
                If maintLastStatus(intAddress) And &H40 Then
                    '   脱ガス中
                    malblPressStateDeGas(intAddress).ForeColor = Color.Orange
                    malblPressDGS(intAddress).ForeColor = Color.Black
                Else
                    '   脱ガスなし
                    malblPressStateDeGas(intAddress).ForeColor = Color.White
                    malblPressDGS(intAddress).ForeColor = Color.White
                End If

                If maintLastStatus(intAddress) And &H20 Then
                    '   タフゲージ中
                    malblPressStateTough(intAddress).ForeColor = Color.Yellow
                    malblPressTM(intAddress).ForeColor = Color.Black
                Else
                    '   タフゲージなし
                    malblPressStateTough(intAddress).ForeColor = Color.White
                    malblPressTM(intAddress).ForeColor = Color.White
                End If

                If maintLastStatus(intAddress) And 4 Then
                    '   SP1ON中
                    malblPressSP1(intAddress).ForeColor = Color.Black
                Else
                    '   SP1OFF中
                    malblPressSP1(intAddress).ForeColor = Color.White
                End If

                If maintLastStatus(intAddress) And 8 Then
                    '   SP2ON中
                    malblPressSP2(intAddress).ForeColor = Color.Black
                Else
                    '   SP2OFF中
                    malblPressSP2(intAddress).ForeColor = Color.White
                End If
            Else
                '   圧力は表示しない
                malblPressALM(intAddress).Visible = True
                malblPressWNG(intAddress).Visible = False
                malblPressStateAlarm(intAddress).ForeColor = Color.White
                malblPressStateDeGas(intAddress).ForeColor = Color.White
                malblPressStateTough(intAddress).ForeColor = Color.White
                malblPressALM(intAddress).ForeColor = Color.White
                malblPressEMI(intAddress).ForeColor = Color.White
                malblPressTM(intAddress).ForeColor = Color.White
                malblPressDGS(intAddress).ForeColor = Color.White
                malblPressSP1(intAddress).ForeColor = Color.White
                malblPressSP2(intAddress).ForeColor = Color.White
            End If

        Next

        ' Modes 0 and 1 refill the graph window first; passing Nothing as sender stops
        ' hsbGraph_ValueChanged from drawing, so DrawAllImages runs once. Mode 3 draws the analog
        ' meter, and any other mode redraws nothing.
        Select Case mintViewMode
            Case 0, 1
                SetObjectScroll(False)
                hsbGraph_ValueChanged(Nothing, Nothing)
                DrawAllImages()
            Case 3
                DrawAnalogMeter(False)
        End Select
    End Sub

#End Region

#Region "   フォーム関連   "

    ''' <summary>
    ''' The log-window instance only clears gfrmLog, so the next cmdLog click builds a fresh log
    ''' form; the main instance closes the shared dialogs.
    ''' </summary>
    Private Sub frmNonoView_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If mblnLogMode Then
            gfrmLog = Nothing
            Exit Sub
        End If

        frmCommPort.Close()
        frmSettingTG100.Close()
        frmSettingTG101.Close()
        frmSettingTG102S.Close()
        frmSettingTG102CS.Close()
        frmAdjustTG102CS.Close()
    End Sub

    ''' <summary>
    ''' Resize fires many times during a drag, while ResizeEnd is not raised for maximise or
    ''' restore. The static last state makes a WindowState change call ResizeEnd's redraw exactly
    ''' once.
    ''' </summary>
    Private Sub frmNonoView_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Static sendLastWindowState As FormWindowState = FormWindowState.Normal

        If sendLastWindowState <> WindowState Then
            sendLastWindowState = WindowState
            frmNonoView_ResizeEnd(Nothing, Nothing)
        End If

    End Sub


    ''' <summary>
    ''' Redraws the unit scale and all images for the new client size.
    ''' </summary>
    Private Sub frmNonoView_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        DrawUnits(mudtGraphDatas.bytUnit, 0)
        DrawAllImages()
    End Sub

#End Region

#Region "   モジュール関数   "

    ''' <summary>
    ''' Sends DGS ON to each enabled and selected channel. The port stays open while mtmrTimer is
    ''' enabled, so polling keeps its connection, and is closed only when polling is stopped.
    ''' </summary>
    Private Sub cmdStartDeGas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartDeGas.Click
        Dim intAddress As Integer

        For intAddress = 0 To 3
            If gaintGraphEnabled(intAddress) = 0 Or lstDataNo.GetSelected(intAddress) = False Then
                GoTo Continue_For
            End If

            InitialComm(intAddress)
            SendCommandSingle(intAddress, "DGS ON")
            If mtmrTimer.Enabled = False Then CloseComm(intAddress)
Continue_For:
        Next

    End Sub

    ''' <summary>
    ''' Same per-channel pattern as the degas buttons, sending TGM ENABLE.
    ''' </summary>
    Private Sub cmdStartToughMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartToughMode.Click
        Dim intAddress As Integer

        For intAddress = 0 To 3
            If gaintGraphEnabled(intAddress) = 0 Or lstDataNo.GetSelected(intAddress) = False Then
                GoTo Continue_For
            End If

            InitialComm(intAddress)
            SendCommandSingle(intAddress, "TGM ENABLE")
            If mtmrTimer.Enabled = False Then CloseComm(intAddress)
Continue_For:
        Next

    End Sub

    ''' <summary>
    ''' Sends DGS OFF with the same channel filter and port handling as the start button.
    ''' </summary>
    Private Sub cmdStopDeGas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStopDeGas.Click
        Dim intAddress As Integer

        For intAddress = 0 To 3
            If gaintGraphEnabled(intAddress) = 0 Or lstDataNo.GetSelected(intAddress) = False Then
                GoTo Continue_For
            End If

            InitialComm(intAddress)
            SendCommandSingle(intAddress, "DGS OFF")
            If mtmrTimer.Enabled = False Then CloseComm(intAddress)
Continue_For:
        Next
    End Sub

    ''' <summary>
    ''' Sends TGM DISABLE with the same channel filter and port handling.
    ''' </summary>
    Private Sub cmdStopToughMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStopToughMode.Click
        Dim intAddress As Integer

        For intAddress = 0 To 3
            If gaintGraphEnabled(intAddress) = 0 Or lstDataNo.GetSelected(intAddress) = False Then
                GoTo Continue_For
            End If

            InitialComm(intAddress)
            SendCommandSingle(intAddress, "TGM DISABLE")
            If mtmrTimer.Enabled = False Then CloseComm(intAddress)
Continue_For:
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Closes communication, lets the user pick from the serial port names the system reports, and
    ''' on OK applies the ports and rebuilds the channel display.
    ''' </summary>
    Private Sub cmdPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPort.Click
        Dim intAddress As Integer

        ' Called with -1 rather than a channel index, before the port dialog is shown.
        CloseComm(-1)

        frmCommPort.LoadCommPort(System.IO.Ports.SerialPort.GetPortNames)
        If frmCommPort.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' 通信は全チャンネルともポート0で行う
            ChangeCommPort(0, gastrCommPort(0))
            For intAddress = 0 To 3
                ' Only channels 0 to 2 are rebuilt here: gTGChannel = 1 enables a channel (-1, VB
                ' True) and binds its port, anything else disables it. Channel 3 keeps its
                ' previous enabled flag.
                If intAddress <= 2 Then
                    If gTGChannel(intAddress) = 1 Then
                        gaintGraphEnabled(intAddress) = -1
                        ChangeCommPort(intAddress, gastrCommPort(intAddress))
                    Else
                        gaintGraphEnabled(intAddress) = 0
                    End If
                    mablnMeasureFlag(intAddress) = False
                End If
            Next

            viewTGForm()
            ChangeTimerInterval(gintPressTimer)

        End If

        ' Runs after OK and after Cancel alike, so settings are saved even when nothing changed.
        SaveMySettings()
    End Sub

    ''' <summary>
    ''' Fills mudtGraphDatas from the log window that starts at the scroll position. It needs both
    ''' data objects to exist, and it redraws only when called by a real scroll event.
    ''' </summary>
    Private Sub hsbGraph_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles hsbGraph.ValueChanged
        Dim intAddress As Integer, intSampleCnt As Integer

        If IsNothing(mudtGraphDatas) Or IsNothing(mudtLogDatas) Then
            Exit Sub
        End If

        mudtGraphDatas.ClearPressData()

        mudtGraphDatas.bytUnit = mudtLogDatas.bytUnit
        ' The graph's X origin is the log origin shifted by the scroll value, so point labels stay
        ' in log coordinates.
        mudtGraphDatas.intStartX = mudtLogDatas.intStartX + hsbGraph.Value
        mudtGraphDatas.intNumber = mintMaxGraphData
        mudtGraphDatas.intIncreaseX = mintZoom

        For intAddress = 0 To 3
            ' The inclusive bound copies mintMaxGraphData + 1 samples per channel. Sample i comes
            ' from log index i * mintZoom + scroll value: with zoom 4, scroll 20 and i = 3, that
            ' is index 32.
            For intSampleCnt = 0 To mintMaxGraphData
                mudtGraphDatas.SetStatus(intAddress, intSampleCnt, mudtLogDatas.GetStatus(intAddress, (intSampleCnt * mintZoom) + hsbGraph.Value))

                mudtGraphDatas.SetPressString(intAddress, intSampleCnt, mudtLogDatas.GetPressString(intAddress, (intSampleCnt * mintZoom) + hsbGraph.Value))
            Next
        Next

        If Not IsNothing(sender) Then
            DrawAllImages()
        End If

    End Sub

    ''' <summary>
    ''' Toggles set-point lines on the graph. The first press reads the SP1 to SP3 attack and
    ''' release points from each enabled device, and the next press zeroes them all.
    ''' </summary>
    Private Sub cmdSetPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetPoint.Click
        Static sendbCondition As Boolean = False
        Dim sendudtSetting As Settings
        Dim intAddress As Integer

        If sendbCondition = False Then
            'ｾｯﾄﾎﾟｲﾝﾄｸﾞﾗﾌにする為
            '圧力値を取得
            For intAddress = 0 To 3
                ' Any nonzero gaintGraphEnabled counts as enabled; a fresh Settings object is used
                ' for each channel so values from one device never carry over to the next.
                If gaintGraphEnabled(intAddress) Then
                    sendudtSetting = New Settings()
                    InitialComm(intAddress)
                    GetSettingSingle(intAddress, sendudtSetting, False)
                    If mtmrTimer.Enabled = False Then CloseComm(intAddress)
                    mudtGraphDatas.SetAtackPointDouble(intAddress, 0, sendudtSetting.dblSP1AtackPoint)
                    mudtGraphDatas.SetReleasePointDouble(intAddress, 0, sendudtSetting.dblSP1ReleasePoint)
                    mudtGraphDatas.SetAtackPointDouble(intAddress, 1, sendudtSetting.dblSP2AtackPoint)
                    mudtGraphDatas.SetReleasePointDouble(intAddress, 1, sendudtSetting.dblSP2ReleasePoint)
                    mudtGraphDatas.SetAtackPointDouble(intAddress, 2, sendudtSetting.dblSP3AtackPoint)
                    mudtGraphDatas.SetReleasePointDouble(intAddress, 2, sendudtSetting.dblSP3ReleasePoint)
                    sendudtSetting = Nothing
                Else
                    '使用していない番号は0クリア
                    mudtGraphDatas.SetAtackPointDouble(intAddress, 0, 0)
                    mudtGraphDatas.SetReleasePointDouble(intAddress, 0, 0)
                    mudtGraphDatas.SetAtackPointDouble(intAddress, 1, 0)
                    mudtGraphDatas.SetReleasePointDouble(intAddress, 1, 0)
                    mudtGraphDatas.SetAtackPointDouble(intAddress, 2, 0)
                    mudtGraphDatas.SetReleasePointDouble(intAddress, 2, 0)

                End If
            Next
        Else
            'ｾｯﾄﾎﾟｲﾝﾄｸﾞﾗﾌを消す為
            For intAddress = 0 To 3
                mudtGraphDatas.SetAtackPointDouble(intAddress, 0, 0)
                mudtGraphDatas.SetReleasePointDouble(intAddress, 0, 0)
                mudtGraphDatas.SetAtackPointDouble(intAddress, 1, 0)
                mudtGraphDatas.SetReleasePointDouble(intAddress, 1, 0)
                mudtGraphDatas.SetAtackPointDouble(intAddress, 2, 0)
                mudtGraphDatas.SetReleasePointDouble(intAddress, 2, 0)
            Next
        End If

        ' The static flag flips after every press, so presses alternate between showing and
        ' clearing the lines.
        sendbCondition = Not sendbCondition

        DrawAllImages()

    End Sub

    Private Sub picBG_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBG.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DrawAllImages()
        End If

    End Sub

    ''' <summary>
    ''' A right click copies the current tooltip text, the cursor's point and pressure readout, to
    ''' the clipboard with a trailing line break.
    ''' </summary>
    Private Sub picGraph_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picGraph.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DrawAllImages()
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Clipboard.SetText(ttpGraphData.GetToolTip(picGraph) & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Builds the tooltip for the cursor: the log point under X, each channel's pressure and status
    ''' at that point, and any memo stored at points in the same zoomed column.
    ''' </summary>
    Private Sub picGraph_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picGraph.MouseMove
        Dim intCount As Integer
        Dim dblPress As Double
        Dim intStatus As Integer
        Dim sendString As String = Nothing

        Dim sendintSPPoint As Integer
        Dim sendtmMemoDate As Double
        Dim sendstrMemo As String = ""
        Dim intAddress As Integer
        Dim intMemoCount As Integer
        Dim intPoints() As Integer
        Dim intPoint As Integer
        Dim dblYPoint As Double

        intPoint = PosXToPoint(e.X)
        dblYPoint = PosYToPress(e.Y)

        ' A Y position that does not map to a pressure returns -1 and leaves the tooltip
        ' unchanged.
        If dblYPoint = -1 Then
            Exit Sub
        End If

        frmFusen.intPoint = intPoint
        frmFusen.dblYPoint = dblYPoint

        ' One pixel column covers intIncreaseX log points, so memos are searched from intPoint to
        ' intPoint + intIncreaseX - 1.
        intMemoCount = mudtFusenDatas.IsSaveMemoCount(intPoint, intPoint + mudtGraphDatas.intIncreaseX - 1)
        '拡大率がある場合と無い場合の処理が必要
        If intMemoCount Then
            ReDim intPoints(intMemoCount - 1)
            mudtFusenDatas.GetSaveMemoPoints(intPoint, intPoint + mudtGraphDatas.intIncreaseX - 1, intPoints, intMemoCount)
            ' The cursor point is added in sorted order when it is not the first memo point. For
            ' example, with zoom 4, point 100 and memos at 101 and 103, the list becomes 100, 101,
            ' 103.
            If intPoints(0) = intPoint Then
                '点があっている
            Else
                ReDim Preserve intPoints(intMemoCount)
                '点があっていない
                intPoints(intMemoCount) = intPoint
                Array.Sort(intPoints)
                intMemoCount = intMemoCount + 1
            End If
        Else
            ReDim intPoints(0)
            intPoints(0) = intPoint
            intMemoCount = 1
        End If

        For intCount = 0 To intMemoCount - 1

            If sendstrMemo = "" Then
                sendstrMemo = "Point=" & intPoints(intCount)
            Else
                sendstrMemo = sendstrMemo & vbCrLf & "Point=" & intPoints(intCount)
            End If

            For intAddress = 0 To 3

                ' Log arrays are indexed from intStartX, so the absolute point is shifted back
                ' before reading; a pressure of 0 or a status of -1 leaves that channel out of the
                ' tooltip.
                dblPress = mudtLogDatas.GetPressDouble(intAddress, intPoints(intCount) - mudtLogDatas.intStartX)
                intStatus = mudtLogDatas.GetStatus(intAddress, intPoints(intCount) - mudtLogDatas.intStartX)

                If dblPress = 0 Or intStatus = -1 Then
                    GoTo Continue_For
                End If

                ' Each line shows the one-based channel, the pressure in two-decimal exponent form
                ' and the status as eight hex digits.
                sendstrMemo = sendstrMemo & vbCrLf & intAddress + 1 & " : " & Format(dblPress, "0.00E+00") & " / " & IntToHexString(intStatus, 8)
Continue_For:

            Next

            If mudtFusenDatas.GetMemo(intPoints(intCount), sendString, sendintSPPoint, sendtmMemoDate) Then
                If sendString.Length Then
                    sendstrMemo = sendstrMemo & vbCrLf & sendString
                End If
            End If

        Next

        If sendstrMemo.Length > 0 Then
            ttpGraphData.SetToolTip(picGraph, sendstrMemo)
        Else
            ttpGraphData.SetToolTip(picGraph, "")
        End If

    End Sub

    ''' <summary>
    ''' Reuses or creates the single log window in gfrmLog, loads it with a Clone of the log data
    ''' and the memo data, then shows and draws it.
    ''' </summary>
    Private Sub cmdLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLog.Click

        If IsNothing(gfrmLog) Then
            gfrmLog = New frmNonoView
        End If

        gfrmLog.SetObjectForLog(mintViewMode)
        gfrmLog.SetObjectMaxMinConboBox()

        gfrmLog.mudtLogDatas = mudtLogDatas.Clone
        gfrmLog.mudtFusenDatas = mudtFusenDatas
        gfrmLog.Text = Me.Text & "(LOG)"

        gfrmLog.Show()
        gfrmLog.BringToFront()

        ' These run after Show, in the same order as the timer redraw: set the scroll bar, fill
        ' the graph window without drawing, set units, then draw once.
        gfrmLog.SetObjectScroll(False)
        gfrmLog.hsbGraph_ValueChanged(Nothing, Nothing)
        gfrmLog.SetPressUnits(mbytLastUnit, 0, cintVersionTG102C)

        gfrmLog.DrawAllImages()

    End Sub

    Private Sub frmNonoView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 表示2,3の大きさ(Monoではデザイナの最小サイズが拡大されない)
        Me.MinimumSize = Me.Size
        DrawUnits(mudtGraphDatas.bytUnit, 0)
        DrawAllImages()
        viewTGForm()

    End Sub

    ''' <summary>
    ''' Zoom in steps through fixed states: at 100 samples with zoom above 1 the zoom is halved; 100
    ''' at zoom 1 goes to 50, 50 to 30, 30 to 10, and below 30 nothing changes.
    ''' </summary>
    Private Sub cmdZoomP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZoomP.Click
        '拡大
        Select Case mintMaxGraphData

            Case Is < 30
                '最小表示のため変更しない
            Case 30
                mintMaxGraphData = 10
                mintZoom = 1
            Case 50
                mintMaxGraphData = 30
                mintZoom = 1
            Case Else
                If mintZoom > 1 Then
                    mintMaxGraphData = 100
                    ' mintZoom only ever grows by doubling from 1, so halving it stays a whole
                    ' number.
                    mintZoom = mintZoom / 2
                Else
                    mintMaxGraphData = 50
                    mintZoom = 1
                End If

        End Select

        ' The slide amount is three fifths of the window: 100 gives 60, 50 gives 30, 30 gives 18
        ' and 10 gives 6.
        mintSlideGraphData = mintMaxGraphData / 5 * 3

        ' Every zoom button resizes the graph buffer and sets the step first, so the refill in
        ' hsbGraph_ValueChanged reads with the new sample count and zoom.
        mudtGraphDatas.Resize(mintMaxGraphData)
        mudtGraphDatas.intIncreaseX = mintZoom

        SetObjectScroll(False)
        hsbGraph_ValueChanged(Nothing, Nothing)
        DrawAllImages()

    End Sub

    ''' <summary>
    ''' Zoom out widens the window from 10 through 30 and 50 to 100 samples; once at 100, each press
    ''' doubles mintZoom while mintZoom * 100 is still below cintMaxLogData.
    ''' </summary>
    Private Sub cmdZoomM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZoomM.Click
        '縮小
        Select Case mintMaxGraphData

            Case Is < 30
                mintMaxGraphData = 30
                mintZoom = 1
            Case 30
                mintMaxGraphData = 50
                mintZoom = 1
            Case 50
                mintMaxGraphData = 100
                mintZoom = 1
            Case Else
                mintMaxGraphData = 100
                If mintZoom * mintMaxGraphData < cintMaxLogData Then
                    mintZoom = mintZoom * 2
                End If
        End Select

        mintSlideGraphData = mintMaxGraphData / 5 * 3

        mudtGraphDatas.Resize(mintMaxGraphData)
        mudtGraphDatas.intIncreaseX = mintZoom

        SetObjectScroll(False)
        hsbGraph_ValueChanged(Nothing, Nothing)
        DrawAllImages()

    End Sub

    ''' <summary>
    ''' Resets to the standard view: 100 samples at zoom 1, then refreshes scrolling and redraws the
    ''' same way as the other zoom buttons.
    ''' </summary>
    Private Sub cmdZoomN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZoomN.Click
        '標準表示
        mintMaxGraphData = 100
        mintZoom = 1
        mintSlideGraphData = mintMaxGraphData / 5 * 3

        mudtGraphDatas.Resize(mintMaxGraphData)
        mudtGraphDatas.intIncreaseX = mintZoom

        SetObjectScroll(False)
        hsbGraph_ValueChanged(Nothing, Nothing)
        DrawAllImages()

    End Sub

End Class
