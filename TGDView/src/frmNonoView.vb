' Holds the fixed layout numbers for the axis labels, a read timeout in milliseconds, and the
' per-instance state of the graph view, including graph, log and buffer data, zoom, view mode and
' a timer.
Option Strict On
Option Explicit On
Partial Public Class frmNonoView
#Region "定数宣言"
    '全分割数
    Private Const cintDevideXLines As Integer = 10
    '目盛位置の調整値
    '目盛(X)
    Private Const cintLabelXOffsetX As Integer = 64
    ''' <summary>
    ''' X labels take two separate vertical offsets, one marked 1st and one 2nd, while Y labels use
    ''' a single vertical offset.
    ''' </summary>
    Private Const cintLabelXOffsetY1st As Integer = 32
    Private Const cintLabelXOffsetY2nd As Integer = 16
    '目盛(Y)
    Private Const cintLabelYOffsetX As Integer = 10
    Private Const cintLabelYOffsetY As Integer = 10
    '目盛文字列長
    Private Const cintLabelXMaxLength As Integer = 4
    ''' <summary>
    ''' These are Single because System.Drawing font sizes are floating-point values.
    ''' </summary>
    Private Const csngLabelFontSizePressValue As Single = 40
    Private Const csngLabelFontSizeMagnification As Single = 2
    '圧力値読み込みタイムアウト値(ms)
    Private Const cIntReadTimeout As Integer = 360
#End Region
#Region "構造体・列挙体定義"
#End Region
#Region "変数定義"
    ''' <summary>
    ''' These two counts are Public, so code outside the form can read and set them, unlike the
    ''' Private fields below.
    ''' </summary>
    Public mintMaxGraphData As Integer      'グラフの最大表示データ数
    Public mintSlideGraphData As Integer    'グラフのスライド数
    Private mblnLogMode As Boolean          'ログモード
    Private mudtLogDatas As GraphDatas            'ログデータ
    Private mudtGraphDatas As GraphDatas          'グラフ用データ
    Private mblnNoDrawFlag As Boolean       'グラフ描画中フラグ
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so a handler that touches the
    ''' form's controls must marshal back to the UI thread.
    ''' </summary>
    Private mtmrTimer As System.Timers.Timer          'タイマーコントロール 2013/9/12
    Private mintGraphMaxY As Integer
    Private mintGraphMinY As Integer
    Private mblnRedrawFlag As Boolean
    Private mintZoom As Integer         'ズーム
    Private mintViewMode As Integer

    Private mintPressPosX As Integer
    Private mintPressPosY As Integer
    Private mintPressWidth As Integer
    Private mintPressHeight As Integer

    Private mbytLastUnit As Byte
    Private mintVersion As Integer

    Private mudtFusenDatas As FusenDatas 'DB付箋位置
    Private mudtTempLogDatas As GraphDatas       'バッファ用

#End Region
End Class
