' Builds the setup half of a four-channel pressure view form. The constructor copies the
' designer's per-channel labels and meter controls into arrays indexed 0 to 3 and snapshots their
' layout. It then creates the graph and log buffers, a UI-synchronised timer, four serial ports,
' the per-channel pens and the initial display state. The coordinate helpers convert between pixel
' positions on picGraph and time points or pressures. They use a logarithmic scale when
' mintViewMode is 0 and a linear one otherwise, and both read the range
' mintGraphMaxY/mintGraphMinY set here. InitializeComponent must run before anything else, because
' every array is filled from controls it creates.
Imports ElvaVia
Imports System.IO.Ports

Partial Public Class frmNonoView
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The constructor stores mtrElvaVia1 at index 0 and mtrElvaVia2 at index 1 of mamtrElvaVia, so
    ''' declaration order here does not match channel order.
    ''' </summary>
    Public WithEvents mtrElvaVia2 As ElvaVia.ElvaVia
    Public WithEvents mtrElvaVia1 As ElvaVia.ElvaVia
    ''' <summary>
    ''' These feed malblMeterExp, where lblExpValue1 becomes index 0 and lblExpValue4 becomes index
    ''' 3.
    ''' </summary>
    Public WithEvents lblExpValue4 As System.Windows.Forms.Label
    Public WithEvents lblExpValue3 As System.Windows.Forms.Label
    Public WithEvents lblExpValue2 As System.Windows.Forms.Label
    Public WithEvents lblExpValue1 As System.Windows.Forms.Label
    Public WithEvents mnuMenuViewChange As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuMenuViewSplit1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuMenuViewSP As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cmdAdjust As System.Windows.Forms.Button

    ' 接続機器種類
    Private mamscPort(3) As SerialPort

    ' 整数値で表した圧力値
    Private maapenNono(3, 3) As Pen                                         ' 圧力軸本体と目盛り線の色(0=白）
    ''' <summary>
    ''' In every per-channel label array, index i holds the designer control lblPress(i+1)…, so
    ''' index 0 is channel 1. The constructor also paints each channel's label ForeColor with the
    ''' colour of that channel's pens, so the label matches its graph line.
    ''' </summary>
    Private malblPressLabel(3) As Label                                                      ' 圧力軸表示ラベル（9=グラフ表示色）
    Private malblPressValue(3) As Label                                                      ' 圧力及び単位の表示
    Private malblPressStateAlarm(3) As Label                                                 ' アラーム状態ラベル
    Private malblPressStateDeGas(3) As Label                                                 ' デガス状態ラベル
    ''' <summary>
    ''' Each of these labels gets a tooltip in the constructor giving white for off mode and orange
    ''' for tough mode.
    ''' </summary>
    Private malblPressStateTough(3) As Label
    ' 高精度計ステータスラベル
    Private malblPressALM(3) As Label                                                        ' 高精度計ステータスラベル
    Private malblPressEMI(3) As Label                                                        ' 高精度計ステータスラベル
    Private malblPressTM(3) As Label                                                         ' 高精度計ステータスラベル
    Private malblPressDGS(3) As Label                                                        ' 高精度計ステータスラベル
    Private malblPressSP1(3) As Label                                                        ' High設定値ラベル
    Private malblPressSP2(3) As Label                                                        ' Low設定値ラベル
    ''' <summary>
    ''' Unlike the other status and set-value labels, the WNG labels have no saved position or font
    ''' size in the constructor loop.
    ''' </summary>
    Private malblPressWNG(3) As Label                                                        ' High設定値ラベル

    ''' <summary>
    ''' Filled from lblExpValue1..4 in channel order.
    ''' </summary>
    Private malblMeterExp(3) As Label
    ''' <summary>
    ''' Filled from mtrElvaVia1..4 in channel order.
    ''' </summary>
    Private mamtrElvaVia(3) As ElvaVia.ElvaVia

    ''' <summary>
    ''' From here down, the Pos and FontSize arrays hold each channel label's Left, Top and
    ''' Font.Size as laid out by InitializeComponent. They are captured once in the constructor,
    ''' before any runtime change to the controls.
    ''' </summary>
    Private maintPressLabelPosX(3) As Integer
    Private maintPressLabelPosY(3) As Integer                            ' 圧力計ラベルの座標
    Private masngPressLabelFontSize(3) As Single                                      ' 圧力計ラベルのフォントサイズ
    Private maintPressStateAlarmPosX(3) As Integer
    Private maintPressStateAlarmPosY(3) As Integer                       ' 状態表示ラベルの座標
    Private masngPressStateAlarmFontSize(3) As Single                                 ' 状態表示ラベルのフォントサイズ
    Private maintPressStateToughPosX(3) As Integer
    Private maintPressStateToughPosY(3) As Integer                       ' 状態表示ラベルの座標
    Private masngPressStateToughFontSize(3) As Single                                 ' 状態表示ラベルのフォントサイズ
    Private maintPressStateDeGasPosX(3) As Integer
    Private maintPressStateDeGasPosY(3) As Integer                       ' 状態表示ラベルの座標
    Private masngPressStateDeGasFontSize(3) As Single                                 ' 状態表示ラベルのフォントサイズ
    Private maintPressValuePosX(3) As Integer
    Private maintPressValuePosY(3) As Integer                            ' 圧力計圧力表記ラベルの座標
    Private masngPressValueFontSize(3) As Single                                      ' 圧力計圧力表記ラベルのフォントサイズ
    Private maintPressALMPosX(3) As Integer
    Private maintPressALMPosY(3) As Integer                              ' 圧力計ステータス表記ラベルの座標
    Private masngPressALMFontSize(3) As Single                                        ' 圧力計ステータス表記ラベルのフォントサイズ
    Private maintPressEMIPosX(3) As Integer
    Private maintPressEMIPosY(3) As Integer                              ' 圧力計ステータス表記ラベルの座標
    Private masngPressEMIFontSize(3) As Single                                        ' 圧力計ステータス表記ラベルのフォントサイズ
    Private maintPressTMPosX(3) As Integer
    Private maintPressTMPosY(3) As Integer                               ' 圧力計ステータス表記ラベルの座標
    Private masngPressTMFontSize(3) As Single                                         ' 圧力計ステータス表記ラベルのフォントサイズ
    Private maintPressDGSPosX(3) As Integer
    Private maintPressDGSPosY(3) As Integer                              ' 圧力計ステータス表記ラベルの座標
    Private masngPressDGSFontSize(3) As Single                                        ' 圧力計ステータス表記ラベルのフォントサイズ
    Private maintPressSP1PosX(3) As Integer
    Private maintPressSP1PosY(3) As Integer                              ' 圧力計設定値表記ラベルの座標
    Private masngPressSP1FontSize(3) As Single                                        ' 圧力計設定値表記ラベルのフォントサイズ
    Private maintPressSP2PosX(3) As Integer
    Private maintPressSP2PosY(3) As Integer                              ' 圧力計設定値表記ラベルの座標
    Private masngPressSP2FontSize(3) As Single                                        ' 圧力計設定値表記ラベルのフォントサイズ

    ''' <summary>
    ''' mastrLastPress is indexed by channel 0 to 3 like the label arrays.
    ''' </summary>
    Private mastrLastPress(3) As String                                    ' デバッグ用（前回の圧力）
    Private maintLastStatus(3) As Integer
    ''' <summary>
    ''' Set to False for all four channels in the constructor.
    ''' </summary>
    Private mablnMeasureFlag(3) As Boolean

    ' 起動直後のフラグ
    Protected flgStart As Boolean = True

    ''' <summary>
    ''' Runs InitializeComponent first and then wires the control arrays. It snapshots the layout,
    ''' and only then builds the buffers, timer, ports, pens and view state. The label arrays must
    ''' be filled before the layout loop, which reads them.
    ''' </summary>
    Public Sub New()

        Dim colColor As Color

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' 初期化処理は、InitializeComponent() 呼び出しの後で追加してください。
        mintMaxGraphData = 100                                  ' グラフに表示するデータの最大点数
        ' With mintMaxGraphData = 100 this is CInt((100 / 5) * 3) = 60 points, three fifths of the
        ' visible width.
        mintSlideGraphData = CInt((mintMaxGraphData / 5) * 3)   ' 表示をスライドするデータ数

        ' ----------------------------------------------------------------------------------
        malblPressLabel(0) = lblPress1Label
        malblPressLabel(1) = lblPress2Label
        malblPressLabel(2) = lblPress3Label
        malblPressLabel(3) = lblPress4Label
        malblPressValue(0) = lblPress1Value
        malblPressValue(1) = lblPress2Value
        malblPressValue(2) = lblPress3Value
        malblPressValue(3) = lblPress4Value
        malblPressStateAlarm(0) = lblPress1StateAlarm
        malblPressStateAlarm(1) = lblPress2StateAlarm
        malblPressStateAlarm(2) = lblPress3StateAlarm
        malblPressStateAlarm(3) = lblPress4StateAlarm
        malblPressStateTough(0) = lblPress1StateTough
        malblPressStateTough(1) = lblPress2StateTough
        malblPressStateTough(2) = lblPress3StateTough
        malblPressStateTough(3) = lblPress4StateTough
        malblPressStateDeGas(0) = lblPress1StateDeGas
        malblPressStateDeGas(1) = lblPress2StateDeGas
        malblPressStateDeGas(2) = lblPress3StateDeGas
        malblPressStateDeGas(3) = lblPress4StateDeGas
        malblPressALM(0) = lblPress1ALM
        malblPressALM(1) = lblPress2ALM
        malblPressALM(2) = lblPress3ALM
        malblPressALM(3) = lblPress4ALM
        malblPressEMI(0) = lblPress1EMI
        malblPressEMI(1) = lblPress2EMI
        malblPressEMI(2) = lblPress3EMI
        malblPressEMI(3) = lblPress4EMI
        malblPressTM(0) = lblPress1TM
        malblPressTM(1) = lblPress2TM
        malblPressTM(2) = lblPress3TM
        malblPressTM(3) = lblPress4TM
        malblPressDGS(0) = lblPress1DGS
        malblPressDGS(1) = lblPress2DGS
        malblPressDGS(2) = lblPress3DGS
        malblPressDGS(3) = lblPress4DGS
        malblPressSP1(0) = lblPress1SP1
        malblPressSP1(1) = lblPress2SP1
        malblPressSP1(2) = lblPress3SP1
        malblPressSP1(3) = lblPress4SP1
        malblPressSP2(0) = lblPress1SP2
        malblPressSP2(1) = lblPress2SP2
        malblPressSP2(2) = lblPress3SP2
        malblPressSP2(3) = lblPress4SP2
        malblPressWNG(0) = lblPress1WNG
        malblPressWNG(1) = lblPress2WNG
        malblPressWNG(2) = lblPress3WNG
        malblPressWNG(3) = lblPress4WNG

        malblMeterExp(0) = lblExpValue1
        malblMeterExp(1) = lblExpValue2
        malblMeterExp(2) = lblExpValue3
        malblMeterExp(3) = lblExpValue4

        ' mtrElvaVia3 and mtrElvaVia4 are mapped to indexes 2 and 3 alongside the two declared
        ' above.
        mamtrElvaVia(0) = mtrElvaVia1
        mamtrElvaVia(1) = mtrElvaVia2
        mamtrElvaVia(2) = mtrElvaVia3
        mamtrElvaVia(3) = mtrElvaVia4

        ' 圧力計領域の座標、大きさ
        mintPressPosX = fraPress.Left
        ' The pressure frame's bounds are read after InitializeComponent, so they are the designer
        ' values.
        mintPressPosY = fraPress.Top
        mintPressWidth = fraPress.Width
        mintPressHeight = fraPress.Height


        '------- 画面上の圧力計系オブジェクトの位置、大きさを保存 ---------

        For i As Integer = 0 To 3
            ' For each channel, stores the position and font size of every status, value and
            ' set-value label. The values are read before any code here moves or resizes those
            ' labels.
            maintPressLabelPosX(i) = malblPressLabel(i).Left
            ' 圧力計ラベルの座標
            maintPressLabelPosY(i) = malblPressLabel(i).Top
            ' 圧力計ラベルの座標
            masngPressLabelFontSize(i) = malblPressLabel(i).Font.Size                  ' 圧力計ラベルのフォントサイズ

            maintPressStateAlarmPosX(i) = malblPressStateAlarm(i).Left
            ' 状態表示ラベルの座標
            maintPressStateAlarmPosY(i) = malblPressStateAlarm(i).Top
            ' 状態表示ラベルの座標
            masngPressStateAlarmFontSize(i) = malblPressStateAlarm(i).Font.Size        ' 状態表示ラベルのフォントサイズ

            maintPressStateToughPosX(i) = malblPressStateTough(i).Left
            ' 状態表示ラベルの座標
            maintPressStateToughPosY(i) = malblPressStateTough(i).Top
            ' 状態表示ラベルの座標
            masngPressStateToughFontSize(i) = malblPressStateTough(i).Font.Size        ' 状態表示ラベルのフォントサイズ

            maintPressStateDeGasPosX(i) = malblPressStateDeGas(i).Left
            ' 状態表示ラベルの座標
            maintPressStateDeGasPosY(i) = malblPressStateDeGas(i).Top
            ' 状態表示ラベルの座標
            masngPressStateDeGasFontSize(i) = malblPressStateDeGas(i).Font.Size        ' 状態表示ラベルのフォントサイズ


            maintPressValuePosX(i) = malblPressValue(i).Left
            ' 圧力計圧力表記ラベルの座標
            maintPressValuePosY(i) = malblPressValue(i).Top
            ' 圧力計圧力表記ラベルの座標
            masngPressValueFontSize(i) = malblPressValue(i).Font.Size                  ' 圧力計圧力表記ラベルのフォントサイズ

            maintPressALMPosX(i) = malblPressALM(i).Left
            ' 圧力計圧力表記ラベルの座標
            maintPressALMPosY(i) = malblPressALM(i).Top
            ' 圧力計ステータス表記ラベルの座標
            masngPressALMFontSize(i) = malblPressALM(i).Font.Size                    ' 圧力計ステータス表記ラベルのフォントサイズ

            maintPressEMIPosX(i) = malblPressEMI(i).Left
            ' 圧力計圧力表記ラベルの座標
            maintPressEMIPosY(i) = malblPressEMI(i).Top
            ' 圧力計ステータス表記ラベルの座標
            masngPressEMIFontSize(i) = malblPressEMI(i).Font.Size                    ' 圧力計ステータス表記ラベルのフォントサイズ

            maintPressTMPosX(i) = malblPressTM(i).Left
            ' 圧力計圧力表記ラベルの座標
            maintPressTMPosY(i) = malblPressTM(i).Top
            ' 圧力計ステータス表記ラベルの座標
            masngPressTMFontSize(i) = malblPressTM(i).Font.Size                    ' 圧力計ステータス表記ラベルのフォントサイズ

            maintPressDGSPosX(i) = malblPressDGS(i).Left
            ' 圧力計圧力表記ラベルの座標
            maintPressDGSPosY(i) = malblPressDGS(i).Top
            ' 圧力計ステータス表記ラベルの座標
            masngPressDGSFontSize(i) = malblPressDGS(i).Font.Size                    ' 圧力計ステータス表記ラベルのフォントサイズ

            maintPressSP1PosX(i) = malblPressSP1(i).Left
            ' 圧力計設定値表記ラベルの座標
            maintPressSP1PosY(i) = malblPressSP1(i).Top
            ' 圧力計設定値表記ラベルの座標
            masngPressSP1FontSize(i) = malblPressSP1(i).Font.Size                      ' 圧力計設定値表記ラベルのフォントサイズ

            maintPressSP2PosX(i) = malblPressSP2(i).Left
            ' 圧力計設定値表記ラベルの座標
            maintPressSP2PosY(i) = malblPressSP2(i).Top
            ' 圧力計設定値表記ラベルの座標
            masngPressSP2FontSize(i) = malblPressSP2(i).Font.Size                      ' 圧力計設定値表記ラベルのフォントサイズ

        Next

        ' '-------------------------------------------------------------------
        ' ------------------ グラフオブジェクトの初期化----------------------

        '　キャラクタライズした真空度等の保存起用
        mudtLogDatas = New GraphDatas(360000)

        '　グラフオブジェクトの初期化
        mudtGraphDatas = New GraphDatas(mintMaxGraphData)

        ' ---------------------------------- 定周期取得系オブジェクトの初期化
        '         Define Interval Setting
        mtmrTimer = New Timers.Timer()
        '　タイマーの経過時間ごとに発生するイベントの設定
        AddHandler mtmrTimer.Elapsed, AddressOf mtmrTimer_OnElapsed
        '        　繰り返し発生するタイマーかどうかを表す値の設定
        mtmrTimer.AutoReset = True
        ''       　Timer.Elapsed イベントを発生させる間隔、
        mtmrTimer.Interval = gintPressTimer
        '        　タイマーを停止 (Timer.Elapsed イベントが発生しないようにする)
        mtmrTimer.SynchronizingObject = Me
        ' SynchronizingObject = Me raises Elapsed on the form's UI thread, so the handler can
        ' touch controls directly. The timer is created stopped and fires nothing until it is
        ' enabled. AutoReset keeps it repeating at the gintPressTimer interval read at
        ' construction.
        mtmrTimer.Enabled = False

        ' ------------------------------------------------------------------------
        mintZoom = 1

        ' --- tiyoコントロール設定
        For i As Integer = 0 To 3
            ' Each port is configured but not opened. The settings are 38400 baud, no parity, one
            ' stop bit, no handshake and DTR/RTS off, with a carriage return as the NewLine for
            ' ReadLine/WriteLine. PortName comes from gastrCommPort(i) as it stands when the form
            ' is built.
            mamscPort(i) = New System.IO.Ports.SerialPort()
            mamscPort(i).BaudRate = 38400
            mamscPort(i).DtrEnable = False
            mamscPort(i).Handshake = System.IO.Ports.Handshake.None
            mamscPort(i).NewLine = vbCr
            mamscPort(i).Parity = System.IO.Ports.Parity.None
            mamscPort(i).PortName = gastrCommPort(i)
            mamscPort(i).ReadBufferSize = 1024
            ' This is the starting read timeout; SetReceiveTimeouts later overwrites it for
            ' enabled channels only.
            mamscPort(i).ReadTimeout = cIntReadTimeout
            mamscPort(i).RtsEnable = False
            mamscPort(i).StopBits = System.IO.Ports.StopBits.One
            mamscPort(i).WriteBufferSize = 1024
            mamscPort(i).WriteTimeout = 100
        Next

        ' --- 描画ペンオブジェクトの定義
        colColor = Color.FromArgb(255, 255, 0)
        ' Each channel gets its colour at widths 1, 2 and 4 in the second index 0 to 2. The
        ' array's second dimension allows index 3, which the constructor never assigns.
        maapenNono(0, 0) = New Pen(colColor, 1)
        maapenNono(0, 1) = New Pen(colColor, 2)
        maapenNono(0, 2) = New Pen(colColor, 4)
        lblPress1Label.ForeColor = colColor

        ' Channel 2 uses magenta, channel 3 cyan and channel 4 green, each with the same three
        ' widths.
        colColor = Color.FromArgb(255, 64, 255)
        maapenNono(1, 0) = New Pen(colColor, 1)
        maapenNono(1, 1) = New Pen(colColor, 2)
        maapenNono(1, 2) = New Pen(colColor, 4)
        lblPress2Label.ForeColor = colColor

        colColor = Color.FromArgb(0, 255, 255)
        maapenNono(2, 0) = New Pen(colColor, 1)
        maapenNono(2, 1) = New Pen(colColor, 2)
        maapenNono(2, 2) = New Pen(colColor, 4)
        lblPress3Label.ForeColor = colColor

        colColor = Color.FromArgb(0, 255, 0)
        maapenNono(3, 0) = New Pen(colColor, 1)
        maapenNono(3, 1) = New Pen(colColor, 2)
        maapenNono(3, 2) = New Pen(colColor, 4)
        lblPress4Label.ForeColor = colColor

        ' 表示モード初期化
        mintViewMode = 0
        ' mintViewMode 0 selects the logarithmic mapping in PosYToPress and PressToYPoint.
        mblnLogMode = False
        mblnNoDrawFlag = False
        ' 再描画の必要があればTrue
        mblnRedrawFlag = False
        ' notice Graph image Enabled 
        picGraph.Image = New Bitmap(picGraph.Width, picGraph.Height)
        ' Both bitmaps are sized to their picture boxes at construction time and keep that size if
        ' the boxes are later resized.
        picBG.Image = New Bitmap(picBG.Width, picBG.Height)
        ' In log mode these are decimal exponents, so the graph spans 10^2 down to 10^-8, ten
        ' decades.
        mintGraphMaxY = 2
        mintGraphMinY = -8
        '表示範囲の初期化
        cboMaxY.SelectedIndex = 0
        ' The max box starts on its first item and the min box on its last, the widest choice each
        ' list offers.
        cboMinY.SelectedIndex = cboMinY.Items.Count - 1

        ' 表示対象を設定
        For i As Integer = 0 To 3
            ' A channel whose gaintGraphEnabled entry is 0 starts deselected in lstDataNo. Any
            ' other value selects it. This assumes lstDataNo already holds at least four items.
            If gaintGraphEnabled(i) = 0 Then
                lstDataNo.SetSelected(i, False)
            Else
                lstDataNo.SetSelected(i, True)
            End If
        Next

        For i As Integer = 0 To 3
            ' The tooltips list the colours the state labels use: stopped, measuring or alarm; off
            ' or tough mode; normal or degassing.
            ttpGraphData.SetToolTip(malblPressStateAlarm(i), "白=停止 / 緑=測定中 / 赤=アラーム")
            ttpGraphData.SetToolTip(malblPressStateTough(i), "白=オフモード / 橙=タフモード")
            ttpGraphData.SetToolTip(malblPressStateDeGas(i), "白=通常 / 黄色=デガス中")
        Next

        ' 0920　連続測定中フラグ
        For i As Integer = 0 To 3
            mablnMeasureFlag(i) = False
        Next


        ' --------------------------------------------------------------------
        '　メモ内容の保存　機能
        mudtFusenDatas = New FusenDatas(100)

        '　自動ログファイル名保存クラス
        mudtAutoSaveFileName = New AutoSaveFileName()

        '　一時ログオブジェクトの初期化
        mudtTempLogDatas = New GraphDatas(360000)

    End Sub

    '--------------------------------------------------------
    '　tiyoシリアルを用いるために必要　 
    '--------------------------------------------------------

    Private Sub SetReceiveTimeouts(ByVal intTimeoutMS As Integer)

        ' With On Error Resume Next, a failure on one port does not stop the loop, so the other
        ' enabled channels still get the new timeout.
        On Error Resume Next

        For i As Integer = 0 To 3
            ' Channels disabled in gaintGraphEnabled keep whatever ReadTimeout they had.
            If gaintGraphEnabled(CInt(i)) = 0 Then Continue For
            mamscPort(i).ReadTimeout = intTimeoutMS
        Next

    End Sub

    ' Get Time by Position of Graph
    Private Function PosXToPoint(ByVal intX As Integer) As Integer

        ' Maps a pixel X on picGraph to a data point index and then to an X value in
        ' mudtGraphDatas. For example, with a width of 500 and 100 points, each point covers 5 px,
        ' so intX = 123 gives 24.6, which rounds to 25, and the result is intStartX + 25 *
        ' intIncreaseX.
        Dim intPoint As Integer

        ' Math.Round uses banker's rounding, so exact halves such as 2.5 go to the even neighbour
        ' 2.
        intPoint = CInt(Math.Round(intX / (picGraph.Width / mintMaxGraphData)))
        If intPoint < 0 Then intPoint = 0
        ' Clamping keeps clicks outside the graph within 0..mintMaxGraphData, so the result stays
        ' inside the visible window.
        If intPoint > mintMaxGraphData Then intPoint = CInt(mintMaxGraphData)

        Return mudtGraphDatas.intStartX + (intPoint * mudtGraphDatas.intIncreaseX)

    End Function

    ' Get Pressure by Position of Graph human friendly
    Private Function PosYToPress(ByVal intY As Integer) As Double

        ' Inverse of PressToYPoint for a pixel Y. In log mode with a height of 400 and the range 2
        ' to -8, one decade spans 40 px, so Y = 100 gives 2.5 and 2 - 2.5 = -0.5, which returns
        ' 10^-0.5 ≈ 0.316.
        Dim intDiffMaxMin As Integer
        Dim dblPress As Double
        Dim strLabel As String

        If Me.mintViewMode = 0 Then

            intDiffMaxMin = mintGraphMaxY - mintGraphMinY

            ' Critical Zero Divide Bug Avoidance
            If intDiffMaxMin > 0 Then

                ' Get ratio  Y position vs Graph height
                dblPress = CDbl(intY / (picGraph.Height / intDiffMaxMin))

                ' corresponding logarithmic value
                ' Caution  Y position coordinate opposite direction
                dblPress = mintGraphMaxY - dblPress

                Return Math.Pow(10, dblPress)

                ' Divide Critical Bug
            Else
                ' -1 is returned when the max exponent is not above the min, which avoids dividing
                ' by zero. No real pressure in log mode can be negative, so callers can tell this
                ' case apart.
                Return -1

            End If

            ' Linear Value
        Else

            ' Linear mode splits the height into ten bands with the top at 10. With a height of
            ' 400, Y = 100 gives 2.5, so the band value is 7.5.
            dblPress = CDbl(intY / (picGraph.Height / 10))
            dblPress = 10 - dblPress

            strLabel = "1.0E" & (mintGraphMaxY - 1)
            ' Scales by 10^(max - 1). With max = 2 the factor is 10, so the example gives 75 and
            ' the top edge gives 100 = 10^max.
            Return dblPress * CDbl(strLabel)

        End If

    End Function

    ''' <summary>
    ''' Converts a pressure to a pixel Y on picGraph, with larger pressures nearer the top. It
    ''' returns Int32.MinValue when the pressure is 0, or in log mode when the exponent range is 0,
    ''' so those points can be recognised instead of drawn.
    ''' </summary>
    Private Function PressToYPoint(ByVal dblPress As Double) As Integer

        Dim dblY As Double
        Dim intDiffMaxMin As Integer
        Dim intPoint As Integer

        If Me.mintViewMode = 0 Then

            ' Resolve Critical Point Top and Bottom
            intDiffMaxMin = mintGraphMaxY - mintGraphMinY
            If (intDiffMaxMin = 0) Or (dblPress = 0) Then Return System.Int32.MinValue

            ' Log example with a height of 401 (400 usable) and the range 2 to -8: 40 px per
            ' decade. A pressure of 1e-3 gives 40 * -3 = -120. Subtracting 40 * -8 gives 200, and
            ' the flip below returns 400 - 200 = 200.
            intPoint = CInt((picGraph.Height - 1) / intDiffMaxMin * Math.Log10(dblPress))

            intPoint = CInt(intPoint - ((picGraph.Height - 1) / intDiffMaxMin * mintGraphMinY))
            ' Pixel rows grow downward, so the offset from the bottom is turned into a row
            ' measured from the top.
            intPoint = picGraph.Height - 1 - intPoint

            Return intPoint

        Else

            If dblPress = 0 Then Return System.Int32.MinValue
            ' Linear mode maps 10^mintGraphMaxY to the full usable height. With max = 2 and 400
            ' px, a pressure of 50 gives 400 / 100 * 50 = 200.
            dblY = (picGraph.Height - 1) / CDbl("1.0E" & mintGraphMaxY) * dblPress
            ' Very large or very small results are clamped to the 16-bit range -32768..32767
            ' before conversion, so CInt never sees a huge value.
            If dblY > 32767 Or dblY < -32768 Then
                If dblY > 32767 Then
                    intPoint = 32767
                Else
                    intPoint = -32768
                End If
            Else
                intPoint = CInt(dblY)
            End If

            ' The flip to top-down rows is the same as in log mode, so the example above returns
            ' 400 - 200 = 200.
            intPoint = picGraph.Height - 1 - intPoint
            Return intPoint

        End If

    End Function

    '--------------------------------------------
    '　圧力関連操作
    '-------------------------------------------

    ' 定周期の圧力取得


    '-------------------------------
    ' データログ関連
    '---------------------------------

    '   データログ保存用オブジェクト

    '   グラフ配列　
    '   [描画配列番号], [描画平均化区分], [タイムエクスレイ番号]

    '   グラフ縦軸目盛用　リスト表示コントロール
    Private mlstGraph As ListBox


    '--------------------------------------------------
    '　実験メモ機能
    '-------------------------------------------------

    '   前回メモを参照した時刻
    Private mintTimeLastShowFusen As Integer

    '実験メモ現在選択位置
    Private mintFusenPressedNum As Integer

    '--------------------------------------------------------------------------
    '　オートセーブ機能
    '--------------------------------------------------------------------------

    '　自動ログファイル名を生成するオブジェクト
    Private WithEvents mudtAutoSaveFileName As AutoSaveFileName

    '--------------------------------------------------------------------------
    '時刻
    '--------------------------------------------------------------------------

    '　一時的にグラフに用いるデータを保持する。

End Class
