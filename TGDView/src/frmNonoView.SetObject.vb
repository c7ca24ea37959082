' Arranges the form's controls for each display mode and runs the start and stop of live
' acquisition. SetObjectView first lays out the value and meter panels, then the scale combo
' boxes, based on mintViewMode: modes 0 and 1 keep zoom and scale controls, mode 2 spreads the
' four gauges' labels in a doubled 2×2 grid over the graph area, and mode 3 lays fraMeter over it.
' SetObjectForLog switches to log mode, which hides live controls and clamps the mode.
' cmdStartGraph_Click checks devices, clears the data, polls once and enables the timers;
' cmdStopGraph_Click stops them only after every channel's measure flag is cleared.
' mtmrTimer.Enabled serves throughout as the running signal: it keeps serial ports open and blocks
' a second start. SetObjectScroll keeps hsbGraph's range in step with mudtLogDatas.
Partial Public Class frmNonoView
    Inherits System.Windows.Forms.Form

    Public Sub ChangeTimerInterval(ByVal intTimeMS As Int32)
        Dim blnRestartFlag As Boolean

        blnRestartFlag = False
        ' The timer is stopped while its interval changes and re-enabled only if it was running
        ' before, so a stopped timer stays stopped.
        If mtmrTimer.Enabled Then
            mtmrTimer.Enabled = False
            blnRestartFlag = True
        End If

        ' gintPressTimer holds the same value as the timer's Interval.
        gintPressTimer = intTimeMS
        mtmrTimer.Interval = gintPressTimer

        If blnRestartFlag Then
            ' The error handler is armed only here, so only a failure in re-enabling jumps to
            ' HasError; the method then just returns and the timer stays off.
            On Error GoTo HasError

            mtmrTimer.Enabled = True
        End If

        Exit Sub

HasError:
    End Sub

    Public Sub SetObjectStart(ByVal blnEnabled As Boolean)
        ' One flag switches the connection buttons, the menu items and flgStart together:
        ' cmdStartGraph_Click passes False when polling begins and cmdStopGraph_Click passes True
        ' after it ends.
        cmdSetPoint.Enabled = blnEnabled
        cmdPort.Enabled = blnEnabled
        flgStart = blnEnabled
        mnuMenuFileOpen.Enabled = blnEnabled
        mnuMenuFileSave.Enabled = blnEnabled
        mnuMenuFileWrite.Enabled = blnEnabled
        mnuMenuView.Enabled = blnEnabled
        ' These three view items are also switched by SetObjectView per mode, so True here enables
        ' them whatever mode is active.
        mnuMenuViewNarrow.Enabled = blnEnabled
        mnuMenuViewWide.Enabled = blnEnabled
        mnuMenuViewNormal.Enabled = blnEnabled
        mnuMenuHelp.Enabled = blnEnabled
        mnuMenuHelpAbout.Enabled = blnEnabled
    End Sub

    'ログファイルから呼び出し時のオブジェクト設定
    Public Sub SetObjectForLog(Optional ByVal intViewMode As Int32 = 0)
        'View設定
        cmdSetPoint.Visible = False
        cmdPort.Visible = False

        lstDataNo.Visible = False

        cmdStartDeGas.Visible = False
        cmdStartGraph.Visible = False
        cmdStartMesure.Visible = False
        cmdStartToughMode.Visible = False
        cmdStopDeGas.Visible = False
        cmdStopGraph.Visible = False
        cmdStopMesure.Visible = False
        cmdStopToughMode.Visible = False
        cmdSetting.Visible = False
        cmdAdjust.Visible = False
        cmdLog.Visible = False

        lblPress1Label.Visible = False
        lblPress2Label.Visible = False
        lblPress3Label.Visible = False
        lblPress4Label.Visible = False

        lblPress1StateAlarm.Visible = False
        lblPress2StateAlarm.Visible = False
        lblPress3StateAlarm.Visible = False
        lblPress4StateAlarm.Visible = False
        lblPress1StateTough.Visible = False
        lblPress2StateTough.Visible = False
        lblPress3StateTough.Visible = False
        lblPress4StateTough.Visible = False
        lblPress1StateDeGas.Visible = False
        lblPress2StateDeGas.Visible = False
        lblPress3StateDeGas.Visible = False
        lblPress4StateDeGas.Visible = False

        lblPress1Value.Visible = False
        lblPress2Value.Visible = False
        lblPress3Value.Visible = False
        lblPress4Value.Visible = False

        ' Indicator texts are reset to white, leaving no live alarm or state colouring on a log
        ' view.
        lblPress1ALM.ForeColor = Color.White
        lblPress2ALM.ForeColor = Color.White
        lblPress3ALM.ForeColor = Color.White
        lblPress4ALM.ForeColor = Color.White
        lblPress1EMI.ForeColor = Color.White
        lblPress2EMI.ForeColor = Color.White
        lblPress3EMI.ForeColor = Color.White
        lblPress4EMI.ForeColor = Color.White
        lblPress1TM.ForeColor = Color.White
        lblPress2TM.ForeColor = Color.White
        lblPress3TM.ForeColor = Color.White
        lblPress4TM.ForeColor = Color.White
        lblPress1DGS.ForeColor = Color.White
        lblPress2DGS.ForeColor = Color.White
        lblPress3DGS.ForeColor = Color.White
        lblPress4DGS.ForeColor = Color.White
        lblPress1SP1.ForeColor = Color.White
        lblPress2SP1.ForeColor = Color.White
        lblPress3SP1.ForeColor = Color.White
        lblPress1SP2.ForeColor = Color.White
        lblPress2SP2.ForeColor = Color.White
        lblPress3SP2.ForeColor = Color.White

        '接続機能使用不可
        mnuMenuFileOpen.Enabled = False
        mnuMenuFileSave.Enabled = False
        mnuMenuFileWrite.Enabled = False
        mnuMenuViewSP.Enabled = False
        mnuMenuHelp.Enabled = False
        mnuMenuHelpAbout.Enabled = False

        ' Any value up to 1 is stored as given; 2 or more falls back to 0, so a log opened with
        ' mode 2 or 3 is shown in mode 0.
        If intViewMode <= 1 Then
            mintViewMode = intViewMode
        Else
            mintViewMode = 0
        End If

        '現在LogModeにする
        mblnLogMode = True
    End Sub

    Public Sub SetObjectMaxMinConboBox()
        ' The cboMinY and cboMaxY handlers keep cboMinY.SelectedIndex at or above
        ' cboMaxY.SelectedIndex. Setting SelectedIndex here fires those handlers, so the graph
        ' limits update and the graph redraws unless mblnNoDrawFlag is set.
        Select Case mintViewMode
            Case 0
                lblMaxYLabel.Visible = True
                cboMaxY.Visible = True
                lblMinYLabel.Visible = True
                cboMinY.Visible = True
            Case 1
                ' Mode 1 pins the lower limit to the last list entry and hides that combo, leaving
                ' only the upper limit to choose.
                cboMinY.SelectedIndex = cboMinY.Items.Count - 1
                lblMaxYLabel.Visible = True
                cboMaxY.Visible = True
                lblMinYLabel.Visible = False
                cboMinY.Visible = False
            Case Else
                ' Any other mode pins both limits to the list ends and hides both combos.
                cboMaxY.SelectedIndex = 0
                cboMinY.SelectedIndex = cboMinY.Items.Count - 1
                lblMaxYLabel.Visible = False
                cboMaxY.Visible = False
                lblMinYLabel.Visible = False
                cboMinY.Visible = False
        End Select
    End Sub

    Private Sub SetObjectValueMeterPanel()
        Dim i As Int32
        ' Modes 2 and 3 lock the form at its minimum size and un-maximize it; other modes lift
        ' that lock.
        If mintViewMode = 2 Or mintViewMode = 3 Then
            Me.Width = Me.MinimumSize.Width
            Me.Height = Me.MinimumSize.Height
            Me.MaximumSize = New System.Drawing.Size(Me.MinimumSize.Width, Me.MinimumSize.Height)
            Me.MaximizeBox = False

            'ウィンドウの状態を通常に戻す
            Me.WindowState = CType(FormWindowState.Normal, System.Windows.Forms.FormWindowState)

        Else
            ' A MaximumSize of 0 by 0 removes the size limit again. Mono also zeroes MinimumSize
            ' then, so it is put back.
            Dim objMinimumSize As System.Drawing.Size = Me.MinimumSize
            Me.MaximumSize = New System.Drawing.Size(0, 0)
            Me.MinimumSize = objMinimumSize
            Me.MaximizeBox = True 'max   button  
        End If

        ' Mode 2 makes fraPress cover the area from picBG's top-left corner down to the bottom of
        ' hsbGraph, then places gauge 0's labels at twice their stored default position, with
        ' offsets of 15 for the value and 27 for the indicators. For example, a stored ALM Y of 10
        ' gives (10 + 27) * 2 = 74.
        If mintViewMode = 2 Then
            fraPress.Left = picBG.Left
            fraPress.Top = picBG.Top
            fraPress.Width = picBG.Width
            fraPress.Height = hsbGraph.Top + hsbGraph.Height - picBG.Top

            malblPressValue(0).Top = (maintPressValuePosY(0) + 15) * 2
            malblPressLabel(0).Left = maintPressLabelPosX(0) * 2
            malblPressStateAlarm(0).Left = maintPressStateAlarmPosX(0) * 2
            malblPressStateTough(0).Left = maintPressStateToughPosX(0) * 2
            malblPressStateDeGas(0).Left = maintPressStateDeGasPosX(0) * 2
            ' The value label of gauge 0 starts at the panel's left edge rather than a scaled X.
            malblPressValue(0).Left = 0

            malblPressALM(0).Top = (maintPressALMPosY(0) + 27) * 2
            malblPressALM(0).Left = maintPressALMPosX(0) * 2
            ' WNG labels take the ALM label's stored position in both layouts, so the two sit at
            ' the same spot.
            malblPressWNG(0).Top = (maintPressALMPosY(0) + 27) * 2
            malblPressWNG(0).Left = maintPressALMPosX(0) * 2
            malblPressEMI(0).Top = (maintPressEMIPosY(0) + 27) * 2
            malblPressEMI(0).Left = maintPressEMIPosX(0) * 2
            malblPressTM(0).Top = (maintPressTMPosY(0) + 27) * 2
            malblPressTM(0).Left = maintPressTMPosX(0) * 2
            malblPressDGS(0).Top = (maintPressDGSPosY(0) + 27) * 2
            malblPressDGS(0).Left = maintPressDGSPosX(0) * 2

            ' Gauge labels get a fixed enlarged box of 52 by 25; the default layout sets 31 by 12.
            malblPressLabel(0).Size = New System.Drawing.Size(26 * 2, 25)
            malblPressSP1(0).Top = (maintPressSP1PosY(0) + 27) * 2
            malblPressSP1(0).Left = maintPressSP1PosX(0) * 2
            malblPressSP2(0).Top = (maintPressSP2PosY(0) + 27) * 2
            malblPressSP2(0).Left = maintPressSP2PosX(0) * 2

            ' Gauges 1 to 3 copy gauge 0's layout into the other quadrants. Gauge 1 is shifted
            ' right by half the panel width, gauge 2 down by half the height, and gauge 3 both.
            ' With a width of 601, CInt(300.5) rounds to the even 300, so gauge 1 lands 300 pixels
            ' right of gauge 0.
            malblPressLabel(1).Top = malblPressLabel(0).Top
            malblPressStateAlarm(1).Top = malblPressStateAlarm(0).Top
            malblPressStateTough(1).Top = malblPressStateTough(0).Top
            malblPressStateDeGas(1).Top = malblPressStateDeGas(0).Top
            malblPressValue(1).Top = malblPressValue(0).Top

            malblPressLabel(1).Left = CInt(fraPress.Width / 2) + malblPressLabel(0).Left
            malblPressStateAlarm(1).Left = CInt(fraPress.Width / 2) + malblPressStateAlarm(0).Left
            malblPressStateTough(1).Left = CInt(fraPress.Width / 2) + malblPressStateTough(0).Left
            malblPressStateDeGas(1).Left = CInt(fraPress.Width / 2) + malblPressStateDeGas(0).Left
            malblPressValue(1).Left = CInt(fraPress.Width / 2) + malblPressValue(0).Left

            malblPressALM(1).Top = malblPressALM(0).Top
            malblPressWNG(1).Top = malblPressWNG(0).Top
            malblPressEMI(1).Top = malblPressEMI(0).Top
            malblPressTM(1).Top = malblPressTM(0).Top
            malblPressDGS(1).Top = malblPressDGS(0).Top

            malblPressALM(1).Left = CInt(fraPress.Width / 2) + malblPressALM(0).Left
            malblPressWNG(1).Left = CInt(fraPress.Width / 2) + malblPressWNG(0).Left
            malblPressEMI(1).Left = CInt(fraPress.Width / 2) + malblPressEMI(0).Left
            malblPressTM(1).Left = CInt(fraPress.Width / 2) + malblPressTM(0).Left
            malblPressDGS(1).Left = CInt(fraPress.Width / 2) + malblPressDGS(0).Left

            malblPressLabel(1).Size = New System.Drawing.Size(26 * 2, 25)
            malblPressSP1(1).Top = malblPressSP1(0).Top
            malblPressSP2(1).Top = malblPressSP2(0).Top
            malblPressSP1(1).Left = CInt(fraPress.Width / 2) + malblPressSP1(0).Left
            malblPressSP2(1).Left = CInt(fraPress.Width / 2) + malblPressSP2(0).Left

            malblPressLabel(2).Top = CInt(fraPress.Height / 2) + malblPressLabel(0).Top
            malblPressStateAlarm(2).Top = CInt(fraPress.Height / 2) + malblPressStateAlarm(0).Top
            malblPressStateTough(2).Top = CInt(fraPress.Height / 2) + malblPressStateTough(0).Top
            malblPressStateDeGas(2).Top = CInt(fraPress.Height / 2) + malblPressStateDeGas(0).Top
            malblPressValue(2).Top = CInt(fraPress.Height / 2) + malblPressValue(0).Top

            malblPressLabel(2).Left = malblPressLabel(0).Left
            malblPressStateAlarm(2).Left = malblPressStateAlarm(0).Left
            malblPressStateTough(2).Left = malblPressStateTough(0).Left
            malblPressStateDeGas(2).Left = malblPressStateDeGas(0).Left
            malblPressValue(2).Left = malblPressValue(0).Left

            malblPressStateDeGas(2).Top = CInt(fraPress.Height / 2) + malblPressStateDeGas(0).Top
            malblPressALM(2).Top = CInt(fraPress.Height / 2) + malblPressALM(0).Top
            malblPressWNG(2).Top = CInt(fraPress.Height / 2) + malblPressWNG(0).Top
            malblPressEMI(2).Top = CInt(fraPress.Height / 2) + malblPressEMI(0).Top
            malblPressTM(2).Top = CInt(fraPress.Height / 2) + malblPressTM(0).Top
            malblPressDGS(2).Top = CInt(fraPress.Height / 2) + malblPressDGS(0).Top

            malblPressALM(2).Left = malblPressALM(0).Left
            malblPressWNG(2).Left = malblPressWNG(0).Left
            malblPressEMI(2).Left = malblPressEMI(0).Left
            malblPressTM(2).Left = malblPressTM(0).Left
            malblPressDGS(2).Left = malblPressDGS(0).Left

            malblPressLabel(2).Size = New System.Drawing.Size(26 * 2, 25)
            malblPressSP1(2).Top = CInt(fraPress.Height / 2) + malblPressSP1(0).Top
            malblPressSP2(2).Top = CInt(fraPress.Height / 2) + malblPressSP2(0).Top
            malblPressSP1(2).Left = malblPressSP1(0).Left
            malblPressSP2(2).Left = malblPressSP2(0).Left

            malblPressLabel(3).Top = CInt(fraPress.Height / 2) + malblPressLabel(0).Top
            malblPressStateAlarm(3).Top = CInt(fraPress.Height / 2) + malblPressStateAlarm(0).Top
            malblPressStateTough(3).Top = CInt(fraPress.Height / 2) + malblPressStateTough(0).Top
            malblPressStateDeGas(3).Top = CInt(fraPress.Height / 2) + malblPressStateDeGas(0).Top
            malblPressValue(3).Top = CInt(fraPress.Height / 2) + malblPressValue(0).Top

            malblPressLabel(3).Left = CInt(fraPress.Width / 2) + malblPressLabel(0).Left
            malblPressStateAlarm(3).Left = CInt(fraPress.Width / 2) + malblPressStateAlarm(0).Left
            malblPressStateTough(3).Left = CInt(fraPress.Width / 2) + malblPressStateTough(0).Left
            malblPressStateDeGas(3).Left = CInt(fraPress.Width / 2) + malblPressStateDeGas(0).Left
            malblPressValue(3).Left = CInt(fraPress.Width / 2) + malblPressValue(0).Left

            malblPressALM(3).Top = CInt(fraPress.Height / 2) + malblPressALM(0).Top
            malblPressWNG(3).Top = CInt(fraPress.Height / 2) + malblPressWNG(0).Top
            malblPressEMI(3).Top = CInt(fraPress.Height / 2) + malblPressEMI(0).Top
            malblPressTM(3).Top = CInt(fraPress.Height / 2) + malblPressTM(0).Top
            malblPressDGS(3).Top = CInt(fraPress.Height / 2) + malblPressDGS(0).Top

            malblPressALM(3).Left = CInt(fraPress.Width / 2) + malblPressALM(0).Left
            malblPressWNG(3).Left = CInt(fraPress.Width / 2) + malblPressWNG(0).Left
            malblPressEMI(3).Left = CInt(fraPress.Width / 2) + malblPressEMI(0).Left
            malblPressTM(3).Left = CInt(fraPress.Width / 2) + malblPressTM(0).Left
            malblPressDGS(3).Left = CInt(fraPress.Width / 2) + malblPressDGS(0).Left

            malblPressLabel(3).Size = New System.Drawing.Size(26 * 2, 25)
            malblPressSP1(3).Top = CInt(fraPress.Height / 2) + malblPressSP1(0).Top
            malblPressSP2(3).Top = CInt(fraPress.Height / 2) + malblPressSP2(0).Top
            malblPressSP1(3).Left = CInt(fraPress.Width / 2) + malblPressSP1(0).Left
            malblPressSP2(3).Left = CInt(fraPress.Width / 2) + malblPressSP2(0).Left

            ' Fonts are doubled from each label's current size, not from the stored default. The
            ' value label instead gets the fixed size csngLabelFontSizePressValue. The default
            ' branch below puts back the stored sizes from the masngPress…FontSize arrays.
            For i = 0 To 3
                ChangeFontSize(malblPressLabel(i), malblPressLabel(i).Font.Size * 2)
                ChangeFontSize(malblPressStateAlarm(i), malblPressStateAlarm(i).Font.Size * 2)
                ChangeFontSize(malblPressStateTough(i), malblPressStateTough(i).Font.Size * 2)
                ChangeFontSize(malblPressStateDeGas(i), malblPressStateDeGas(i).Font.Size * 2)
                ChangeFontSize(malblPressValue(i), csngLabelFontSizePressValue)
                ChangeFontSize(malblPressALM(i), malblPressALM(i).Font.Size * 2)
                ChangeFontSize(malblPressWNG(i), malblPressWNG(i).Font.Size * 2)
                ChangeFontSize(malblPressEMI(i), malblPressEMI(i).Font.Size * 2)
                ChangeFontSize(malblPressTM(i), malblPressTM(i).Font.Size * 2)
                ChangeFontSize(malblPressDGS(i), malblPressDGS(i).Font.Size * 2)
                ChangeFontSize(malblPressSP1(i), malblPressSP1(i).Font.Size * 2)
                ChangeFontSize(malblPressSP2(i), malblPressSP2(i).Font.Size * 2)
            Next i

        Else 'default
            ' Modes other than 2 put fraPress and every gauge label back to the positions, label
            ' box size and font sizes kept in the maint…Pos and masng…FontSize arrays.
            fraPress.Width = mintPressWidth
            fraPress.Height = mintPressHeight
            fraPress.Left = mintPressPosX
            fraPress.Top = mintPressPosY

            For i = 0 To 3
                malblPressLabel(i).Top = maintPressLabelPosY(i)
                malblPressStateAlarm(i).Top = maintPressStateAlarmPosY(i)
                malblPressStateTough(i).Top = maintPressStateToughPosY(i)
                malblPressStateDeGas(i).Top = maintPressStateDeGasPosY(i)
                malblPressValue(i).Top = maintPressValuePosY(i)

                malblPressALM(i).Top = maintPressALMPosY(i)
                malblPressWNG(i).Top = maintPressALMPosY(i)
                malblPressEMI(i).Top = maintPressEMIPosY(i)
                malblPressTM(i).Top = maintPressTMPosY(i)
                malblPressDGS(i).Top = maintPressDGSPosY(i)

                malblPressSP1(i).Top = maintPressSP1PosY(i)
                malblPressSP2(i).Top = maintPressSP2PosY(i)

                malblPressStateAlarm(i).Left = maintPressStateAlarmPosX(i)
                malblPressStateTough(i).Left = maintPressStateToughPosX(i)
                malblPressStateDeGas(i).Left = maintPressStateDeGasPosX(i)
                malblPressValue(i).Left = maintPressValuePosX(i)

                malblPressLabel(i).Left = maintPressLabelPosX(i)
                malblPressALM(i).Left = maintPressALMPosX(i)
                malblPressWNG(i).Left = maintPressALMPosX(i)
                malblPressEMI(i).Left = maintPressEMIPosX(i)
                malblPressTM(i).Left = maintPressTMPosX(i)
                malblPressDGS(i).Left = maintPressDGSPosX(i)

                malblPressSP1(i).Left = maintPressSP1PosX(i)
                malblPressSP2(i).Left = maintPressSP2PosX(i)

                malblPressLabel(i).Size = New System.Drawing.Size(31, 12)
                ChangeFontSize(malblPressLabel(i), masngPressLabelFontSize(i))
                ChangeFontSize(malblPressStateAlarm(i), masngPressStateAlarmFontSize(i))
                ChangeFontSize(malblPressStateTough(i), masngPressStateToughFontSize(i))
                ChangeFontSize(malblPressStateDeGas(i), masngPressStateDeGasFontSize(i))
                ChangeFontSize(malblPressValue(i), masngPressValueFontSize(i))
                ChangeFontSize(malblPressALM(i), masngPressALMFontSize(i))
                ChangeFontSize(malblPressWNG(i), masngPressALMFontSize(i))
                ChangeFontSize(malblPressEMI(i), masngPressEMIFontSize(i))
                ChangeFontSize(malblPressTM(i), masngPressTMFontSize(i))
                ChangeFontSize(malblPressDGS(i), masngPressDGSFontSize(i))
                ChangeFontSize(malblPressSP1(i), masngPressSP1FontSize(i))
                ChangeFontSize(malblPressSP2(i), masngPressSP2FontSize(i))
            Next i
        End If

        ' Only mode 3 shows fraMeter, sized over the same graph area that mode 2 gives fraPress;
        ' any other mode hides it.
        If mintViewMode = 3 Then
            fraMeter.Left = picBG.Left
            fraMeter.Top = picBG.Top
            fraMeter.Width = picBG.Width
            fraMeter.Height = hsbGraph.Top + hsbGraph.Height - picBG.Top
            fraMeter.Visible = True

        Else
            fraMeter.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Keeps hsbGraph in step with mudtLogDatas while data grows, or resets it when blnClear is
    ''' True. One screen spans mintMaxGraphData * mintZoom points. Value can reach at most Maximum +
    ''' 1 - LargeChange, which is the position showing the newest data.
    ''' </summary>
    Public Sub SetObjectScroll(Optional ByVal blnClear As Boolean = False)
        Dim intNewValue As Int32
        Dim intNextScroll As Int32

        If blnClear = False Then
            If mudtLogDatas.intNumber > 0 Then
                '対象を拡張
                intNextScroll = hsbGraph.Maximum + 1
                If intNextScroll < mintMaxGraphData * mintZoom Then
                    intNextScroll = mintMaxGraphData * mintZoom
                End If

                ' The range grows only when the data outruns it and the visible window already
                ' reaches the last sample. It then grows by three fifths of a screen and shifts
                ' the graph start by the same amount. Example: a screen of 500 gives a step of
                ' 300. With Maximum 599, log start 0, 700 samples and graph start 200, 200 + 500
                ' >= 699 holds, so Maximum becomes 899, the graph start becomes 500 and Value
                ' becomes 900 - 500 = 400.
                If intNextScroll <= mudtLogDatas.intNumber - 1 And _
                        mudtGraphDatas.intStartX + hsbGraph.LargeChange >= mudtLogDatas.intStartX + mudtLogDatas.intNumber - 1 Then
                    hsbGraph.Maximum = hsbGraph.Maximum + CInt(mintMaxGraphData * mintZoom * 3 / 5)

                    'ズームの可能性も含めて、全トレンドデータ（メモリ)を参照
                    mudtGraphDatas.intStartX = mudtGraphDatas.intStartX + CInt(mintMaxGraphData * mintZoom * 3 / 5)

                    intNewValue = hsbGraph.Maximum + 1 - hsbGraph.LargeChange
                    If intNewValue < 0 Then
                        intNewValue = 0
                    End If
                    hsbGraph.Value = intNewValue

                ElseIf hsbGraph.Maximum + 1 <= mudtLogDatas.intNumber - 1 Then
                    'MAXが全データ数より小さない場合は、すべて見える位置に移動
                    hsbGraph.Maximum = mudtLogDatas.intNumber - 1
                End If
            Else
                ' With no samples the bar is collapsed to a single position.
                hsbGraph.Maximum = 0
                hsbGraph.Value = 0
            End If

            hsbGraph.LargeChange = mintMaxGraphData * mintZoom

            ' If the window would run past the end of the range, Value is pulled back to the last
            ' full screen, and never below 0.
            If mudtGraphDatas.intStartX + hsbGraph.LargeChange > mudtLogDatas.intStartX + hsbGraph.Maximum + 1 Then
                intNewValue = hsbGraph.Maximum + 1 - hsbGraph.LargeChange
                If intNewValue < 0 Then
                    intNewValue = 0
                End If
                hsbGraph.Value = intNewValue
            End If
        Else
            ' Value is reset before Maximum changes, so it already lies inside the new range.
            hsbGraph.Value = 0
            hsbGraph.Maximum = mudtLogDatas.intNumber - 1
            hsbGraph.LargeChange = mintMaxGraphData * mintZoom
        End If

    End Sub

    Private Sub SetObjectView()
        ' The panel layout must run before the combo setup. Both read mintViewMode, which
        ' SetObjectForLog or the caller must already have set.
        SetObjectValueMeterPanel()
        SetObjectMaxMinConboBox()

        Select Case mintViewMode
            Case 0, 1
                ' Live mode shows cmdSetPoint in modes 0 and 1; log mode keeps it hidden as
                ' SetObjectForLog left it.
                If mblnLogMode = False Then
                    cmdSetPoint.Visible = True
                Else
                    cmdSetPoint.Visible = False
                End If
                cmdZoomP.Visible = True
                cmdZoomM.Visible = True
                cmdZoomN.Visible = True
                mnuMenuViewNarrow.Enabled = True
                mnuMenuViewWide.Enabled = True
                mnuMenuViewNormal.Enabled = True
            Case Else
                cmdSetPoint.Visible = False
                cmdZoomP.Visible = False
                cmdZoomM.Visible = False
                cmdZoomN.Visible = False
                mnuMenuViewNarrow.Enabled = False
                mnuMenuViewWide.Enabled = False
                mnuMenuViewNormal.Enabled = False
        End Select

    End Sub

    Private Sub cboMaxY_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMaxY.SelectedIndexChanged
        ' mblnNoDrawFlag lets code fill or change the combos without updating limits or redrawing.
        If mblnNoDrawFlag Then
            Exit Sub
        End If

        ' CInt throws if the combo text is not numeric.
        mintGraphMaxY = CInt(cboMaxY.Text)
        ' Raising the upper limit past the lower one drags the lower combo along. That fires
        ' cboMinY's handler, which sets mintGraphMinY and redraws, so the graph may draw twice.
        If cboMinY.SelectedIndex < cboMaxY.SelectedIndex Then
            cboMinY.SelectedIndex = cboMaxY.SelectedIndex
        End If

        DrawAllImages()
    End Sub

    Private Sub cboMinY_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMinY.SelectedIndexChanged
        If mblnNoDrawFlag Then
            Exit Sub
        End If

        ' Same rule seen from the lower combo: cboMaxY follows when its index would exceed this
        ' one.
        mintGraphMinY = CInt(cboMinY.Text)
        If cboMaxY.SelectedIndex > cboMinY.SelectedIndex Then
            cboMaxY.SelectedIndex = cboMinY.SelectedIndex
        End If

        DrawAllImages()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    Private Sub cmdStartMesure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStartMesure.Click
        Dim i As Int32

        ' Only channels that are both enabled in gaintGraphEnabled and selected in lstDataNo
        ' receive the command; And evaluates both sides.
        For i = 0 To 3
            If gaintGraphEnabled(i) <> 0 And lstDataNo.GetSelected(i) Then
                'COMMポートを開く
                InitialComm(i)
                SendCommandSingle(i, "MOD MEAS")

                ' While the poll timer runs, the port stays open for polling; otherwise it is
                ' opened just for this command and closed again.
                If Not mtmrTimer.Enabled Then
                    CloseComm(i)
                End If
            End If
        Next i
        ' Called directly with no sender; the graph handler does nothing if polling is already on.
        cmdStartGraph_Click(Nothing, Nothing)
    End Sub

    Private Sub cmdStopMesure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStopMesure.Click
        Dim i As Int32

        For i = 0 To 3
            If gaintGraphEnabled(i) <> 0 And lstDataNo.GetSelected(i) Then
                'COMMポートを開く
                InitialComm(i)
                SendCommandSingle(i, "MOD STANDBY")

                ' Same open-send-close rule as starting measurement.
                If Not mtmrTimer.Enabled Then
                    CloseComm(i)
                End If
            End If
        Next i

        ' cmdStopGraph_Click only stops polling once no channel has a measure flag left.
        cmdStopGraph_Click(Nothing, Nothing)
    End Sub

    Private Sub cmdStartGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStartGraph.Click
        Dim intN As Int32
        Dim intD As Int32

        ' A running timer means acquisition is already on, so a second start is refused.
        If mtmrTimer.Enabled Then
            Exit Sub
        End If

        ' Existing data triggers a confirmation that it will be discarded; the default button is
        ' No, so only an explicit Yes continues.
        If mudtLogDatas.intNumber <> 0 Then
            If (MsgBox("現データが廃棄されます。処理を続けますか？", _
                    MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> vbYes) Then
                Exit Sub
            End If
        End If

        ' Each run starts a fresh auto-save name; a leftover file of that name is deleted, and a
        ' failed delete is ignored.
        mudtAutoSaveFileName.AllClear()
        gstrAutoSaveFileName = mudtAutoSaveFileName.AddFileName()

        If My.Computer.FileSystem.FileExists(gstrAutoSaveFileName) Then
            Try
                My.Computer.FileSystem.DeleteFile(gstrAutoSaveFileName)
            Catch ex As Exception
            End Try
        End If

        ' CheckUnit returns 0 to go on silently; 1 to 4 report a communication failure with that
        ' device number, and any other value reports an unknown or mismatched unit. Each failure
        ' asks whether to continue, with No as default.
        intD = CheckUnit()
        Select Case intD
            Case 0
            Case 1, _
                    2, _
                    3, _
                    4
                If (MsgBox("正常に通信ができませんでした。機器No:" & intD & vbCr & vbLf & _
                        "処理を続けますか？", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> vbYes) Then
                    Exit Sub
                End If
            Case Else
                If (MsgBox("単位が不明か、接続された各々のToughGaugeで異なる単位を使用しています。" & vbCr & vbLf & _
                        "処理を続けますか？", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) <> vbYes) Then
                    Exit Sub
                End If
        End Select


        ' The timer is still off here (checked at the top), so each selected channel's port is
        ' opened, sent its command and closed again. The channel is then flagged as measuring, and
        ' cmdStopGraph_Click clears those flags.
        For intN = 0 To 3
            If gaintGraphEnabled(intN) <> 0 And lstDataNo.GetSelected(intN) Then
                'COMMポートを開く
                InitialComm(intN)
                SendCommandSingle(intN, "PRS DISABLE")
                If Not mtmrTimer.Enabled Then
                    CloseComm(intN)
                End If
                mablnMeasureFlag(intN) = True
            End If
        Next

        SetObjectStart(False)
        ' Both data sets are cleared before their unit is set from mbytLastUnit and before
        ' auto-save setup and the scroll reset, so all three start from an empty log.
        mudtGraphDatas.ClearPressData()
        mudtLogDatas.ClearPressData()

        mudtLogDatas.bytUnit = mbytLastUnit
        mudtGraphDatas.bytUnit = mbytLastUnit

        mnuFusenInput.Visible = True
        mnuFusenDelete.Visible = True
        mudtFusenDatas.AllClear()
        ' The graph's X step follows the current zoom.
        mudtGraphDatas.intIncreaseX = mintZoom

        SaveFile_AutoSave_Initialize(mudtLogDatas)

        DrawAllImages()

        ' Ports are opened with -1 before the first poll, mirroring CloseComm(-1) on stop. The
        ' poll handler is then called directly, so the first sample arrives without waiting one
        ' interval.
        InitialComm(-1)
        mtmrTimer_OnElapsed(Nothing, Nothing)

        tmrRepaint.Enabled = True
        mtmrTimer.Enabled = True
        ' With blnClear True the scroll bar restarts at 0 for the emptied log.
        SetObjectScroll(True)
    End Sub

    Private Sub cmdStopGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStopGraph.Click
        Dim i As Int32

        ' Only the selected, enabled channels stop. Example: if channels 0 and 2 are measuring and
        ' only 0 is selected, channel 2 keeps its flag and the loop below leaves polling running.
        For i = 0 To 3
            If gaintGraphEnabled(i) <> 0 And lstDataNo.GetSelected(i) Then
                mablnMeasureFlag(i) = False
            End If
        Next i

        For i = 0 To 3
            If mablnMeasureFlag(i) Then
                Exit Sub
            End If
        Next i

        ' Once no channel is measuring, both timers stop, the value labels show zero and the meter
        ' is redrawn with True.
        mtmrTimer.Enabled = False
        tmrRepaint.Enabled = False

        For i = 0 To 3
            malblPressValue(i).Text = "0.00E+00"
        Next i
        DrawAnalogMeter(True)

        mblnRedrawFlag = False
        DrawAllImages()

        ' Ports close only after the final redraw. The scroll update then runs without clearing,
        ' keeping the collected data in view, and the start-time controls are re-enabled.
        CloseComm(-1)
        SetObjectScroll()
        SetObjectStart(True)
    End Sub

End Class
