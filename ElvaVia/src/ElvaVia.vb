' Draws a semicircular analog meter, scaled 1 to 10, into the control's own bitmap, with a red
' needle at the current value. Setting Value or resizing calls DrawAllImages. That computes origin
' and radius from the control size, swaps in a fresh bitmap, draws arc, hub, ticks and labels,
' then the needle. dblValue is the only state kept between redraws.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing

<ToolboxBitmap(GetType(System.Windows.Forms.PictureBox))>
Public Class ElvaVia
    Inherits System.Windows.Forms.PictureBox

    '--- 定数
    Private Const cintTopMargin As Integer = 24 '上側マージン
    Private Const cintBottomMargin As Integer = 18 '下側マージン
    Private Const cintRightLeftMargin As Integer = 20 '左右マージン
    Private Const cintGraduationLength As Integer = 4 '目盛の長さ
    Private Const cintGraduationLabelMargin As Integer = 12 '目盛ラベルのマージン
    Private Const cintValuePlus As Integer = 4 '値のプラス方向

    '--- フィールド / プロパティ
    Private Const cintValueMinus As Integer = 16
    'AnalogMeterの値
    Private dblValue As Double

    'コンストラクタ
    Public Sub New()
        MyBase.New()

        Me.MinimumSize = New System.Drawing.Size(41, 43)
    End Sub

    'Image
    <Browsable(False)>
    Public Shadows Property Image As Image
        Get
            Return MyBase.Image
        End Get
        Set(ByVal Value As Image)
            MyBase.Image = Value
        End Set
    End Property

    '最小サイズ
    Public Overrides Property MinimumSize As System.Drawing.Size
        Get
            Return MyBase.MinimumSize
        End Get
        Set(ByVal Value As System.Drawing.Size)
            ' Widths of 40 or less and heights of 42 or less are raised, so Size(10, 100) becomes
            ' (41, 100).
            If Value.Width <= 40 Then
                Value.Width = 41
            End If
            If Value.Height <= 42 Then
                Value.Height = 43
            End If
            MyBase.MinimumSize = Value
        End Set
    End Property

    'メーター値
    <DefaultValue(1.0)>
    <Description("メーターの値を設定します。")>
    Public Property Value() As Double
        Get
            Return dblValue
        End Get
        Set(ByVal Value As Double)
            ' The stored value is not clamped; only the drawn needle is limited to 1..10.
            dblValue = Value
            '再描画
            DrawAllImages()
        End Set
    End Property

    '=== 各種Function
    '--- DEG2Radian
    'すべての描画に使用する度数法から弧度法への変換関数
    Private Function DEG2RAD(ByVal dblDegree As Double) As Double
        Return Math.PI * dblDegree / 180
    End Function

    '--- DEG2Point
    Private Function DEG2Point(ByVal dblDegree As Double, ByVal O As System.Drawing.Point, ByVal r As Integer) As System.Drawing.Point
        Dim P As New System.Drawing.Point
        P.X = CInt(O.X + Math.Cos(DEG2RAD(dblDegree)) * r)
        ' Y is subtracted because screen Y grows downward, so 90 degrees with r = 50 lands 50
        ' pixels straight above O.
        P.Y = CInt(O.Y - Math.Sin(DEG2RAD(dblDegree)) * r)
        Return P
    End Function

    '--- 原点、半径のセット
    Private Sub SetParameters(ByRef O As System.Drawing.Point, ByRef r As Integer)
        ' The origin sits at bottom centre, and the radius is whichever room is smaller. For a
        ' 200x150 control, O = (100, 132), width room 80, height room 108, so r = 80.
        O.X = CInt(Me.Width / 2)
        O.Y = Me.Height - cintBottomMargin
        Dim intWidth As Integer = O.X - cintRightLeftMargin
        Dim intHeight As Integer = O.Y - cintTopMargin
        If intWidth < intHeight Then
            r = intWidth
        Else
            r = intHeight
        End If
    End Sub

    '--- Initial AnalogMeter
    Private Sub InitialAnalogMeter()
        Dim Origin As New System.Drawing.Point '原点の座標
        Dim radius As Integer '半径
        Call SetParameters(Origin, radius)
        Dim imgBitmap As Image = New Bitmap(Me.Width, Me.Height)
        Dim imgOld As Image = Me.Image
        ' The new bitmap is assigned before the old one is disposed, so the control never points
        ' at a disposed image.
        Me.Image = imgBitmap
        If Not IsNothing(imgOld) Then
            imgOld.Dispose()
        End If
        Call InitialAnalogMeter(Origin, radius)
    End Sub

    Private Sub InitialAnalogMeter(ByVal O As System.Drawing.Point, ByVal r As Integer)
        ' Very small controls give r <= 0, leaving a blank bitmap.
        If r <= 0 Then Exit Sub
        Dim G As Graphics = Graphics.FromImage(Me.Image)
        Dim myPen As New System.Drawing.Pen(Color.Black)
        Dim myFont As New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, 12)
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        myPen.Width = 2
        ' The sweep from 198 to 342 degrees (clockwise, screen angles) is the upper arc between
        ' 162 and 18 degrees counter-clockwise, matching the first and last ticks.
        G.DrawArc(myPen, O.X - r, O.Y - r, 2 * r, 2 * r, 198, 144)
        myPen.Width = 1
        ' A 32-pixel upper half-circle centred on O forms the hub whose edge the needle stops at.
        G.DrawPie(myPen, O.X - cintValueMinus, O.Y - cintValueMinus, 32, 32, 180, 180)
        myPen.Width = 2
        For i As Integer = 1 To 10
            ' Ticks fall 16 degrees apart: i = 1 gives 162, i = 10 gives 18.
            Dim intDegree As Integer = 178 - (i * cintValueMinus)
            G.DrawLine(myPen, DEG2Point(intDegree, O, r + cintValuePlus), DEG2Point(intDegree, O, r - cintValuePlus))
            Dim P As Point = DEG2Point(intDegree, O, r + cintGraduationLabelMargin)
            G.DrawString(CStr(i), myFont, Brushes.Black, P.X, P.Y, sf)
        Next
        myPen.Dispose()
        myFont.Dispose()
        sf.Dispose()
        G.Dispose()
    End Sub

    '--- Draw AnalogMeter Value
    Private Sub DrawAnalogMeterValue(ByVal dblValue As Double)
        Dim O As New System.Drawing.Point '原点の座標
        Dim r As Integer '半径
        Call SetParameters(O, r)
        Call DrawAnalogMeterValue(dblValue, O, r)
    End Sub

    Private Sub DrawAnalogMeterValue(ByVal dblValue As Double, ByVal O As System.Drawing.Point, ByVal r As Integer)
        '値を1～10の範囲に収める
        If dblValue < 1 Then dblValue = 1
        If dblValue > 10 Then dblValue = 10

        'メーターを描き直す
        Call InitialAnalogMeter()

        '半径が0以下の場合は何もしない（エラー防止）
        If r <= 0 Then Exit Sub

        Dim myPen As New Pen(Color.Red) With {.Width = 3}
        Dim G As Graphics = Graphics.FromImage(Me.Image)
        ' The same mapping as the ticks, so 5.5 gives 178 - 88 = 90, straight up. The line runs
        ' from just outside the arc to the hub edge.
        Dim dblDegree As Double = 178 - (16 * dblValue)
        Dim P1 As Point = DEG2Point(dblDegree, O, r + cintValuePlus)
        Dim P2 As Point = DEG2Point(dblDegree, O, cintValueMinus)
        G.DrawLine(myPen, P1, P2)
        myPen.Dispose()
        G.Dispose()
    End Sub

    '--- Draw All Images
    Public Sub DrawAllImages()
        Call DrawAnalogMeterValue(dblValue)
    End Sub

    '--- OnResize
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        ' The bitmap is rebuilt at the new size; otherwise the old-size image would remain.
        MyBase.OnResize(e)
        '再描画
        DrawAllImages()
    End Sub

End Class
