''' <summary>
''' Lets the user choose up to four serial ports, three channel flags and a press timer, reading
''' them from and writing them back to the shared globals gastrCommPort, gTGChannel and
''' gintPressTimer. A caller fills the form with LoadCommPort before showing it. OK copies the
''' control values back into those globals and returns DialogResult.OK, while Cancel leaves them
''' unchanged. Two radio buttons switch the layout between one port with channel checkboxes and four
''' ports without them.
''' </summary>
Public Class frmCommPort

    ''' <summary>
    ''' Rebuilds all four port lists from astrPort and preselects each saved port. "(NO USE)" is
    ''' always item 0, so it is the fallback whenever FindStringExact returns -1. For example, with
    ''' astrPort {"COM1","COM3"} and a saved "COM3", the port list gets index 2, while a saved
    ''' "COM9" falls back to index 0.
    ''' </summary>
    Public Sub LoadCommPort(ByVal astrPort() As String)
        '------------------------------------------------------------------------------------------------------------------
        '機能
        '   Commポートコンボボックスに取得したPORTを表示する
        '
        '引数
        '   astrPort()   :取得したPORT
        '
        '戻り値
        '   なし
        '------------------------------------------------------------------------------------------------------------------
        Dim lngIndex1 As Integer
        Dim lngCnt1 As Integer

        cboNo1Port.Items.Clear()
        cboNo2Port.Items.Clear()
        cboNo3Port.Items.Clear()
        cboNo4Port.Items.Clear()

        cboNo1Port.Items.Add("(NO USE)")
        cboNo2Port.Items.Add("(NO USE)")
        cboNo3Port.Items.Add("(NO USE)")
        cboNo4Port.Items.Add("(NO USE)")

        '取得したPORTをCOMボックスに表示する
        For lngIndex1 = LBound(astrPort) To UBound(astrPort)
            cboNo1Port.Items.Add(astrPort(lngIndex1))
            cboNo2Port.Items.Add(astrPort(lngIndex1))
            cboNo3Port.Items.Add(astrPort(lngIndex1))
            cboNo4Port.Items.Add(astrPort(lngIndex1))
        Next

        '設定がある場合は、そのPortを選択する。
        lngCnt1 = cboNo1Port.FindStringExact(gastrCommPort(0))
        If lngCnt1 >= 0 Then
            cboNo1Port.SelectedIndex = lngCnt1
        Else
            cboNo1Port.SelectedIndex = 0
        End If

        lngCnt1 = cboNo2Port.FindStringExact(gastrCommPort(1))
        If lngCnt1 >= 0 Then
            cboNo2Port.SelectedIndex = lngCnt1
        Else
            cboNo2Port.SelectedIndex = 0
        End If

        lngCnt1 = cboNo3Port.FindStringExact(gastrCommPort(2))
        If lngCnt1 >= 0 Then
            cboNo3Port.SelectedIndex = lngCnt1
        Else
            cboNo3Port.SelectedIndex = 0
        End If

        lngCnt1 = cboNo4Port.FindStringExact(gastrCommPort(3))
        If lngCnt1 >= 0 Then
            cboNo4Port.SelectedIndex = lngCnt1
        Else
            cboNo4Port.SelectedIndex = 0
        End If

        ' Checking rbTgd applies the single-port layout through its CheckedChanged handler, but
        ' that event fires only if the value actually changes.
        rbTgd.Checked = True

        ' A stored value of exactly 1 means checked, and any other value leaves the box unchecked.
        If gTGChannel(0) = 1 Then
            cbChannel1.Checked = True
        Else
            cbChannel1.Checked = False
        End If
        If gTGChannel(1) = 1 Then
            cbChannel2.Checked = True
        Else
            cbChannel2.Checked = False
        End If
        If gTGChannel(2) = 1 Then
            cbChannel3.Checked = True
        Else
            cbChannel3.Checked = False
        End If

        ' gintPressTimer is kept in milliseconds and shown in seconds. CInt rounds halves to even,
        ' so 2500 shows as 2 and 3500 as 4. The assignment throws if the result lies outside the
        ' control's Minimum/Maximum.
        nudTimer.Value = CInt(gintPressTimer / 1000)


    End Sub

    Private Sub frmCommPort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        '------------------------------------------------------------------------------------------------------------------
        '機能
        '   選択されているcommポートを取得し、設定を更新する。
        '
        '引数
        '   sender  :イベント発行コントロール(補足参照)
        '   e       :イベントの発生要因
        '
        '戻り値
        '   なし
        '------------------------------------------------------------------------------------------------------------------
        '選択されたPortを取得する
        gastrCommPort(0) = cboNo1Port.Text()
        ' Text is stored verbatim, so an unused port is saved as "(NO USE)". Ports 2–4 are saved
        ' even while the single-port layout hides them.
        gastrCommPort(1) = cboNo2Port.Text()
        gastrCommPort(2) = cboNo3Port.Text()
        gastrCommPort(3) = cboNo4Port.Text()
        ' The seconds value is converted back to milliseconds, so 3 becomes 3000.
        gintPressTimer = nudTimer.Value * 1000
        ' Each channel flag is written as 1 or 0, the same encoding LoadCommPort reads.
        If cbChannel1.Checked = True Then
            gTGChannel(0) = 1
        Else
            gTGChannel(0) = 0
        End If
        If cbChannel2.Checked = True Then
            gTGChannel(1) = 1
        Else
            gTGChannel(1) = 0
        End If
        If cbChannel3.Checked = True Then
            gTGChannel(2) = 1
        Else
            gTGChannel(2) = 0
        End If
        ' Callers of ShowDialog read this value to decide whether the globals were updated.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        '------------------------------------------------------------------------------------------------------------------
        '機能
        '   フォームを閉じる。
        '
        '引数
        '   sender  :イベント発行コントロール(補足参照)
        '   e       :イベントの発生要因
        '
        '戻り値
        '   なし
        '------------------------------------------------------------------------------------------------------------------

        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub rbTgd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTgd.CheckedChanged
        ' Shrinks the form and moves the timer row up, since ports 2–4 are hidden in this layout.
        Me.Height = 199
        lblTimerLabel.Location = New Point(6, 55)
        nudTimer.Location = New Point(86, 52)
        lblTimerUnitLabel.Location = New Point(142, 55)
        lblTimerLabel.Location = New Point(6, 113)
        nudTimer.Location = New Point(86, 111)
        lblTimerUnitLabel.Location = New Point(142, 113)

        cboNo2Port.Visible = False
        cboNo3Port.Visible = False
        cboNo4Port.Visible = False
        lblNo2Label.Visible = False
        lblNo3Label.Visible = False
        lblNo4Label.Visible = False
        cbChannel1.Visible = True
        cbChannel2.Visible = True
        cbChannel3.Visible = True
    End Sub

    ''' <summary>
    ''' Applies the four-port layout without reading rbTg.Checked. It enlarges the form so the timer
    ''' row fits below port 4 and hides the channel checkboxes, whose states are still saved on OK.
    ''' </summary>
    Private Sub rbTg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTg.CheckedChanged
        Me.Height = 277
        lblTimerLabel.Location = New Point(6, 191)
        nudTimer.Location = New Point(86, 187)
        lblTimerUnitLabel.Location = New Point(142, 191)

        cboNo2Port.Visible = True
        cboNo3Port.Visible = True
        cboNo4Port.Visible = True
        lblNo2Label.Visible = True
        lblNo3Label.Visible = True
        lblNo4Label.Visible = True
        cbChannel1.Visible = False
        cbChannel2.Visible = False
        cbChannel3.Visible = False
    End Sub
End Class
