' Renders a pressure graph for four channels into PictureBox bitmaps and manages the serial ports
' that feed it. DrawAllImages builds new off-screen bitmaps and passes each one ByRef through the
' Draw* layers in turn. It then swaps each bitmap into its box and disposes the old one.
' DrawAddData instead draws onto the image already shown. All drawing shares mintViewMode,
' mintGraphMaxY/mintGraphMinY, mintMaxGraphData, mudtGraphDatas and the pen table maapenNono.
' DrawGraduation, when in mode 0, reloads the Y range from the combo boxes, so it must run before
' DrawLines and the trace layers.
Imports System.IO.Ports

Partial Public Class frmNonoView
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Draws the X and Y unit captions into new bitmaps. With bytXUnit other than 1, the X caption
	''' shows gintPressTimer in whole seconds using CInt rounding: 5000 gives "1Point = 5sec", and
	''' 2500 gives 2 because halves round to even. View modes above 1 blank the X caption.
	''' </summary>
	Private Sub DrawUnits(Optional ByVal bytYUnit As Byte = 0, Optional ByVal bytXUnit As Byte = 0)

		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If

		Dim pen As New Pen(Color.Black)
		Dim fontDraw As New Font("MS UI Gothic", 10)
		Dim drawFormat As New StringFormat
		drawFormat.Alignment = StringAlignment.Center
		drawFormat.LineAlignment = StringAlignment.Center

		Dim bmpUnit As Image
		Dim imgBefore As Image
		Dim g As Graphics

		'X軸
		bmpUnit = New Bitmap(picXUnit.Width, picXUnit.Height)
		g = Graphics.FromImage(bmpUnit)

		If mintViewMode <= 1 Then
			Select Case bytXUnit
				Case 1
					g.DrawString("Time(s)", fontDraw, System.Drawing.Brushes.Black, bmpUnit.Width / 2, bmpUnit.Height / 2, drawFormat)
				Case Else
					g.DrawString("1Point = " & CStr(CInt(gintPressTimer / 1000)) & "sec", fontDraw, System.Drawing.Brushes.Black, bmpUnit.Width / 2, bmpUnit.Height / 2, drawFormat)
			End Select
		Else
			g.DrawString("", fontDraw, System.Drawing.Brushes.Black, bmpUnit.Width / 2, bmpUnit.Height / 2, drawFormat)
		End If

		' Assign the new bitmap before disposing the old one, so the box never holds a disposed
		' image.
		imgBefore = picXUnit.Image
		picXUnit.Image = bmpUnit
		If Not IsNothing(imgBefore) Then imgBefore.Dispose()
		g.Dispose()

		'Y軸
		bmpUnit = New Bitmap(picYUnit.Width, picYUnit.Height)
		g = Graphics.FromImage(bmpUnit)

		' After a 270° rotation, a drawing point (x, y) lands at device (y, -x). The center (W/2,
		' H/2) is therefore reached with x = -H/2 and y = W/2, which is what the DrawString calls
		' below pass, and the text runs bottom to top.
		g.RotateTransform(270)

		' Values 0, 1 and 2 select Pa, Torr and mbar; any other value prints empty parentheses.
		Select Case bytYUnit
			Case 0
				g.DrawString("圧力 (Pa)", fontDraw, System.Drawing.Brushes.Black, -(bmpUnit.Height / 2), bmpUnit.Width / 2, drawFormat)
			Case 1
				g.DrawString("圧力 (Torr)", fontDraw, System.Drawing.Brushes.Black, -(bmpUnit.Height / 2), bmpUnit.Width / 2, drawFormat)
			Case 2
				g.DrawString("圧力 (mbar)", fontDraw, System.Drawing.Brushes.Black, -(bmpUnit.Height / 2), bmpUnit.Width / 2, drawFormat)
			Case Else
				g.DrawString("圧力 ()", fontDraw, System.Drawing.Brushes.Black, -(bmpUnit.Height / 2), bmpUnit.Width / 2, drawFormat)
		End Select

		imgBefore = picYUnit.Image
		picYUnit.Image = bmpUnit
		If Not IsNothing(imgBefore) Then imgBefore.Dispose()
		g.Dispose()

		pen.Dispose()
		fontDraw.Dispose()
		drawFormat.Dispose()

		picYUnit.Refresh()
		picXUnit.Refresh()

	End Sub

	''' <summary>
	''' Writes axis labels onto the background bitmap. A null bitmap is replaced by a picBG-sized
	''' one that the caller receives through ByRef. A zero width or height falls back to picGraph's
	''' size.
	''' </summary>
	Private Sub DrawGraduation(ByRef imgBitMap As System.Drawing.Image, Optional ByVal intGraphWidth As Integer = 0, Optional ByVal intGraphHeight As Integer = 0, Optional ByVal bytYUnit As Byte = 0, Optional ByVal bytXUnit As Byte = 0)

		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If

		If IsNothing(imgBitMap) Then
			imgBitMap = New Bitmap(picBG.Width, picBG.Height)
		End If

		If intGraphWidth = 0 Then
			intGraphWidth = picGraph.Width
		End If

		If intGraphHeight = 0 Then
			intGraphHeight = picGraph.Height
		End If

		Dim g As Graphics = System.Drawing.Graphics.FromImage(imgBitMap)
		Dim pen As New Pen(Color.White)
		Dim fontDraw As New Font("MS UI Gothic", 10)
		Dim drawFormat As New System.Drawing.StringFormat
		drawFormat.Alignment = StringAlignment.Center
		Dim intYCount As Integer
		Dim i As Integer
		Dim intX As Integer
		Dim intY As Integer
		Dim intLabelXOffsetY As Integer
		Dim strDrawText As String

		' Each of the cintDevideXLines+1 gridlines gets a point-index label. For example, with 10
		' divisions, mintMaxGraphData 100, intIncreaseX 2 and intStartX 0, the labels are 0, 20,
		' …, 200.
		For i = 0 To cintDevideXLines
			intX = CInt((intGraphWidth - 1) / cintDevideXLines * i)
			Select Case bytXUnit
				Case 1
					' Unit 1 turns the point index into seconds by multiplying by
					' gintPressTimer/1000.
					strDrawText = CStr((i * (mintMaxGraphData / cintDevideXLines) * mudtGraphDatas.intIncreaseX + mudtGraphDatas.intStartX) * gintPressTimer / 1000)
				Case Else
					strDrawText = CStr(i * (mintMaxGraphData / cintDevideXLines) * mudtGraphDatas.intIncreaseX + mudtGraphDatas.intStartX)
			End Select
			' Long labels alternate between two vertical offsets on even and odd i, so that
			' neighbouring labels do not overlap.
			If strDrawText.Length > cintLabelXMaxLength Then
				If i Mod 2 = 0 Then
					intLabelXOffsetY = cintLabelXOffsetY1st
				Else
					intLabelXOffsetY = cintLabelXOffsetY2nd
				End If
			Else
				intLabelXOffsetY = cintLabelXOffsetY1st
			End If
			g.DrawString(strDrawText, fontDraw, System.Drawing.Brushes.White, cintLabelXOffsetX + intX, picBG.Height - intLabelXOffsetY, drawFormat)
		Next

		' Log mode: this branch overwrites mintGraphMaxY/mintGraphMinY from the combo text, and
		' DrawLines uses the new values afterwards. For example, "+5" and "-10" give 15 decades
		' and 16 labels. If min ≥ max, no Y labels are drawn.
		If mintViewMode = 0 Then
			mintGraphMaxY = CInt(cboMaxY.Text)
			mintGraphMinY = CInt(cboMinY.Text)
			intYCount = mintGraphMaxY - mintGraphMinY
			If intYCount > 0 Then
				For i = 0 To intYCount
					intY = CInt((intGraphHeight - 1) / intYCount * i)
					' cboAllY lists the same exponents as cboMaxY from index 0. SelectedIndex+i
					' therefore gives exponent max−i, and the last index reached is 5−min, which
					' stays within the list for min down to -10.
					g.DrawString("1.0E" & cboAllY.Items(cboMaxY.SelectedIndex + i).ToString, fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
				Next
			End If
		Else
			' Other modes use a linear scale over one decade. With max = 2, the labels read 100,
			' 90, 80, …, 10 and then 0, at tenths of the height.
			intY = CInt((intGraphHeight - 1) / 10 * 0)
			g.DrawString("1.0E" & CStr(mintGraphMaxY), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 1)
			g.DrawString("9.0E" & CStr(mintGraphMaxY - 1), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 2)
			g.DrawString("8.0E" & CStr(mintGraphMaxY - 1), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 3)
			g.DrawString("7.0E" & CStr(mintGraphMaxY - 1), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 4)
			g.DrawString("6.0E" & CStr(mintGraphMaxY - 1), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 5)
			g.DrawString("5.0E" & CStr(mintGraphMaxY - 1), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 6)
			g.DrawString("4.0E" & CStr(mintGraphMaxY - 1), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 7)
			g.DrawString("3.0E" & CStr(mintGraphMaxY - 1), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 8)
			g.DrawString("2.0E" & CStr(mintGraphMaxY - 1), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 9)
			g.DrawString("1.0E" & CStr(mintGraphMaxY - 1), fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
			intY = CInt((intGraphHeight - 1) / 10 * 10)
			g.DrawString("0.0", fontDraw, System.Drawing.Brushes.White, cintLabelYOffsetX, cintLabelYOffsetY + intY)
		End If

		g.Dispose()
		pen.Dispose()
		fontDraw.Dispose()
		drawFormat.Dispose()

	End Sub

	''' <summary>
	''' Draws the grid onto the graph bitmap. The left and bottom edges are solid. The right and top
	''' edges and the inner lines are dotted. In log mode, short 3-pixel ticks are added on the left
	''' edge.
	''' </summary>
	Private Sub DrawLines(ByRef imgBitMap As System.Drawing.Image)

		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If

		If IsNothing(imgBitMap) Then
			imgBitMap = New Bitmap(picGraph.Width, picGraph.Height)
		End If

		Dim g As Graphics = Graphics.FromImage(imgBitMap)
		Dim pen As New Pen(Color.White)
		Dim intYCount, i, intY As Integer

		pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
		g.DrawLine(pen, 0, 0, 0, picGraph.Height - 1)
		pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
		g.DrawLine(pen, picGraph.Width - 1, 0, picGraph.Width - 1, picGraph.Height - 1)

		'縦線
		For i = 1 To cintDevideXLines - 1
			' Despite its name, intY holds an X coordinate for the vertical lines here.
			intY = CInt((picGraph.Width - 1) / cintDevideXLines * i)
			g.DrawLine(pen, intY, 0, intY, picGraph.Height)
		Next

		'最後の外枠のライン
		pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
		g.DrawLine(pen, 0, picGraph.Height - 1, picGraph.Width - 1, picGraph.Height - 1)

		'横線
		pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
		g.DrawLine(pen, 0, 0, picGraph.Width - 1, 0)

		If mintViewMode = 0 Then

			intYCount = mintGraphMaxY - mintGraphMinY
			' A range of one decade or less draws no inner horizontal lines.
			For i = 1 To intYCount - 1
				intY = CInt((picGraph.Height - 1) / intYCount * i)
				g.DrawLine(pen, 0, intY, picGraph.Width - 1, intY)
			Next

		Else

			For i = 1 To 9
				intY = CInt((picGraph.Height - 1) / 10 * i)
				g.DrawLine(pen, 0, intY, picGraph.Width - 1, intY)
			Next

		End If

		If mintViewMode = 0 Then

			pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
			For i = mintGraphMinY To mintGraphMaxY - 1

				' The tick value is built by parsing text: i = -3 gives "2.0E-3", which is 0.002.
				' Ticks sit at 2, 4, 6 and 8 times each decade.
				intY = Me.PressToYPoint(CDbl("2.0E" & CStr(i)))
				g.DrawLine(pen, 0, intY, 2, intY)

				intY = Me.PressToYPoint(CDbl("4.0E" & CStr(i)))
				g.DrawLine(pen, 0, intY, 2, intY)

				intY = Me.PressToYPoint(CDbl("6.0E" & CStr(i)))
				g.DrawLine(pen, 0, intY, 2, intY)

				intY = Me.PressToYPoint(CDbl("8.0E" & CStr(i)))
				g.DrawLine(pen, 0, intY, 2, intY)

			Next

		End If

		g.Dispose()
		pen.Dispose()

	End Sub

	''' <summary>
	''' For each of the four channels, joins consecutive samples. X is width/mintMaxGraphData·j, so
	''' width 500, max 100 and j = 7 give x = 35. A zero pressure is treated as a missing reading:
	''' it gets an Int32.MinValue point, and every segment that touches it is skipped, which leaves
	''' a gap.
	''' </summary>
	Private Sub DrawGraph(ByRef imgBitMap As System.Drawing.Image)

		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If

		If IsNothing(imgBitMap) Then
			imgBitMap = New Bitmap(picGraph.Width, picGraph.Height)
		End If

		Dim g As Graphics = Graphics.FromImage(imgBitMap)
		Dim i, j, k, m As Integer
		Dim ptNow As Drawing.Point
		Dim ptBefore As Drawing.Point

		For i = 0 To 3
			' A channel with no samples draws nothing.
			If mudtGraphDatas.intNumber > 0 Then
				If mudtGraphDatas.GetPressDouble(i, 0) <> 0 Then
					ptNow.X = 0
					ptNow.Y = Me.PressToYPoint(mudtGraphDatas.GetPressDouble(i, 0))
					k = mudtGraphDatas.GetStatus(i, 0)
				Else
					ptNow.X = System.Int32.MinValue
					ptNow.Y = System.Int32.MinValue
					k = -1
				End If
				For j = 1 To mudtGraphDatas.intNumber
					' ptBefore and m keep the previous sample's point and status, so that each
					' segment can be judged by both of its ends.
					ptBefore = ptNow
					m = k
					If mudtGraphDatas.GetPressDouble(i, j) <> 0 Then
						ptNow.X = CInt((picGraph.Width / mintMaxGraphData) * j)
						ptNow.Y = Me.PressToYPoint(mudtGraphDatas.GetPressDouble(i, j))
						k = mudtGraphDatas.GetStatus(i, j)
					Else
						ptNow.X = System.Int32.MinValue
						ptNow.Y = System.Int32.MinValue
						k = -1
					End If
					If ptBefore.X <> Int32.MinValue And ptBefore.Y <> Int32.MinValue And ptNow.X <> Int32.MinValue And ptNow.Y <> Int32.MinValue Then
						' Status bit &H40 (degassing) wins over bit &H20 (tough mode), and a segment
						' takes the stronger pen if either of its two ends carries the bit. A status
						' of -1 marks a missing reading and never matches.
						If (k <> -1 And (k And &H40) <> 0) Or (m <> -1 And (m And &H40) <> 0) Then
							g.DrawLine(maapenNono(i, 2), ptBefore, ptNow)
						ElseIf (k <> -1 And (k And &H20) <> 0) Or (m <> -1 And (m And &H20) <> 0) Then
							g.DrawLine(maapenNono(i, 1), ptBefore, ptNow)
						Else
							g.DrawLine(maapenNono(i, 0), ptBefore, ptNow)
						End If
					End If
				Next

			End If
		Next

		g.Dispose()

	End Sub

	''' <summary>
	''' Draws memo markers from mudtFusenDatas. Data is split into 100 buckets, and bucket i covers
	''' indexes from (i−1)·intIncreaseX+intStartX up to one less than i·intIncreaseX+intStartX. With
	''' start 0 and increase 10, bucket 1 is 0–9. A bucket with memos gets a green marker at the
	''' bottom, followed by each memo's text at its own pressure height.
	''' </summary>
	Private Sub DrawFusen(ByRef imgBitMap As System.Drawing.Image)

		Dim i As Integer
		Dim j As Integer
		Dim intCount As Integer

		' Missing memo data ends the call before any bitmap is created.
		If IsNothing(mudtFusenDatas) Then Exit Sub

		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If

		If IsNothing(imgBitMap) Then
			imgBitMap = New Bitmap(picGraph.Width, picGraph.Height)
		End If

		Dim g As Graphics = Graphics.FromImage(imgBitMap)
		Dim fontDraw As New Font("MS UI Gothic", 10)
		Dim brushMemo As New System.Drawing.SolidBrush(Color.Red)

		Dim intStart As Integer, intEnd As Integer
		Dim intMemList() As Integer

		intEnd = mudtGraphDatas.intStartX
		For i = 1 To 100

			intStart = intEnd
			intEnd = i * mudtGraphDatas.intIncreaseX + mudtGraphDatas.intStartX

			intCount = mudtFusenDatas.IsSaveMemoCount(intStart, intEnd - 1)

			If intCount <> 0 Then

				' The −7 shifts the marker glyph left so that it sits roughly centred on the
				' bucket's start x.
				g.DrawString("▼", fontDraw, System.Drawing.Brushes.DarkGreen, CInt((picGraph.Width / mintMaxGraphData) * (i - 1)) - 7, picGraph.Height - 10)

				' The array is sized to the count, and GetSaveMemoPoints is given its last index,
				' intCount−1.
				ReDim intMemList(intCount - 1)
				mudtFusenDatas.GetSaveMemoPoints(intStart, intEnd - 1, intMemList, intCount - 1)

				Dim intBrushColor As Integer
				Dim strMemo As String
				Dim dbValue As Double
				Dim intYPoint As Integer

				For j = 0 To intCount - 1
					strMemo = Nothing
					intBrushColor = 0
					dbValue = 0
					'付箋データの抽出
					If mudtFusenDatas.GetMemo(intMemList(j), strMemo, intBrushColor, dbValue) Then
						'点の割り出し
						intYPoint = Me.PressToYPoint(dbValue)
						' An intYPoint of either Int32.MinValue or -1 skips the text.
						If intYPoint <> Int32.MinValue Then
							'メモの描画
							brushMemo.Color = System.Drawing.Color.FromArgb(intBrushColor)
							If intYPoint <> -1 Then
								g.DrawString(strMemo, fontDraw, brushMemo, CInt((picGraph.Width / mintMaxGraphData) * (i - 1)), intYPoint)
							End If
						End If
					End If
				Next

			End If
		Next

		brushMemo.Dispose()
		fontDraw.Dispose()
		g.Dispose()

	End Sub

	''' <summary>
	''' Draws full-width horizontal reference lines for each channel. Attack/release pair 0 uses
	''' Dash, pair 1 Dot and pair 2 DashDot, each in the channel's base colour. A value of zero
	''' means the line is not set.
	''' </summary>
	Private Sub DrawARPoint(ByRef imgBitMap As System.Drawing.Image)

		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If

		If IsNothing(imgBitMap) Then
			imgBitMap = New Bitmap(picGraph.Width, picGraph.Height)
		End If

		Dim i As Integer
		Dim g As Graphics = Graphics.FromImage(imgBitMap)
		Dim pen As System.Drawing.Pen
		Dim ptEnd, ptStart As Drawing.Point

		For i = 0 To 3

			' Cloning leaves the shared pen in maapenNono unchanged. Each clone is disposed after
			' its pair of lines is drawn.
			pen = DirectCast(maapenNono(i, 0).Clone, System.Drawing.Pen)
			pen.DashStyle = Drawing2D.DashStyle.Dash
			If mudtGraphDatas.GetAtackPointDouble(i, 0) <> 0 Then
				ptStart.X = 0
				ptStart.Y = PressToYPoint(mudtGraphDatas.GetAtackPointDouble(i, 0))
				ptEnd.X = picGraph.Width
				ptEnd.Y = PressToYPoint(mudtGraphDatas.GetAtackPointDouble(i, 0))
				g.DrawLine(pen, ptStart, ptEnd)
			End If
			If mudtGraphDatas.GetReleasePointDouble(i, 0) <> 0 Then
				ptStart.X = 0
				ptStart.Y = PressToYPoint(mudtGraphDatas.GetReleasePointDouble(i, 0))
				ptEnd.X = picGraph.Width
				ptEnd.Y = PressToYPoint(mudtGraphDatas.GetReleasePointDouble(i, 0))
				g.DrawLine(pen, ptStart, ptEnd)
			End If
			pen.Dispose()

			pen = DirectCast(maapenNono(i, 0).Clone, System.Drawing.Pen)
			pen.DashStyle = Drawing2D.DashStyle.Dot
			If mudtGraphDatas.GetAtackPointDouble(i, 1) <> 0 Then
				ptStart.X = 0
				ptStart.Y = PressToYPoint(mudtGraphDatas.GetAtackPointDouble(i, 1))
				ptEnd.X = picGraph.Width
				ptEnd.Y = PressToYPoint(mudtGraphDatas.GetAtackPointDouble(i, 1))
				g.DrawLine(pen, ptStart, ptEnd)
			End If
			If mudtGraphDatas.GetReleasePointDouble(i, 1) <> 0 Then
				ptStart.X = 0
				ptStart.Y = PressToYPoint(mudtGraphDatas.GetReleasePointDouble(i, 1))
				ptEnd.X = picGraph.Width
				ptEnd.Y = PressToYPoint(mudtGraphDatas.GetReleasePointDouble(i, 1))
				g.DrawLine(pen, ptStart, ptEnd)
			End If
			pen.Dispose()

			pen = maapenNono(i, 0).Clone
			pen.DashStyle = Drawing2D.DashStyle.DashDot
			If mudtGraphDatas.GetAtackPointDouble(i, 2) <> 0 Then
				ptStart.X = 0
				ptStart.Y = PressToYPoint(mudtGraphDatas.GetAtackPointDouble(i, 2))
				ptEnd.X = picGraph.Width
				ptEnd.Y = PressToYPoint(mudtGraphDatas.GetAtackPointDouble(i, 2))
				g.DrawLine(pen, ptStart, ptEnd)
			End If
			If mudtGraphDatas.GetReleasePointDouble(i, 2) <> 0 Then
				ptStart.X = 0
				ptStart.Y = PressToYPoint(mudtGraphDatas.GetReleasePointDouble(i, 2))
				ptEnd.X = picGraph.Width
				ptEnd.Y = PressToYPoint(mudtGraphDatas.GetReleasePointDouble(i, 2))
				g.DrawLine(pen, ptStart, ptEnd)
			End If
			pen.Dispose()

		Next

		g.Dispose()

	End Sub

	''' <summary>
	''' Replaces both images with blank bitmaps of the current size, disposing the old images only
	''' after the swap.
	''' </summary>
	Private Sub DeleteAllImages()

		Dim imgTemp As System.Drawing.Image

		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If

		imgTemp = picGraph.Image
		picGraph.Image = New Bitmap(picGraph.Width, picGraph.Height)
		If Not IsNothing(imgTemp) Then imgTemp.Dispose()
		imgTemp = picBG.Image
		picBG.Image = New Bitmap(picBG.Width, picBG.Height)
		If Not IsNothing(imgTemp) Then imgTemp.Dispose()

	End Sub

	''' <summary>
	''' Full redraw. Lines, reference lines, traces and memos are painted in that order, so each
	''' later layer covers the earlier ones. Building off-screen means the visible box is never
	''' shown half-drawn. Only the Y unit is passed to DrawUnits, so the X caption takes the default
	''' form.
	''' </summary>
	Private Sub DrawAllImages()

		Dim imgTemp As System.Drawing.Image
		Dim imgNew As System.Drawing.Image

		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If

		DrawUnits(mudtGraphDatas.bytUnit)
		imgTemp = picBG.Image
		imgNew = New Bitmap(picBG.Width, picBG.Height)
		DrawGraduation(imgNew)
		picBG.Image = imgNew
		If Not IsNothing(imgTemp) Then imgTemp.Dispose()
		imgTemp = picGraph.Image
		imgNew = New Bitmap(picGraph.Width, picGraph.Height)
		DrawLines(imgNew)
		DrawARPoint(imgNew)
		DrawGraph(imgNew)
		DrawFusen(imgNew)
		picGraph.Image = imgNew
		If Not IsNothing(imgTemp) Then imgTemp.Dispose()
		picGraph.Refresh()
		picBG.Refresh()
	End Sub

	''' <summary>
	''' Draws only the segment ending at intIndex onto the image already shown. By default this is
	''' the newest one: intNumber = 5 draws from sample 3 to sample 4. picGraph.Image must already
	''' exist, for example from DrawAllImages, because Graphics.FromImage needs it.
	''' </summary>
	Private Sub DrawAddData(Optional ByVal intIndex As Integer = -1)

		If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
			Exit Sub
		End If

		If intIndex < 0 Then intIndex = mudtGraphDatas.intNumber - 1
		' Index 0 has no earlier sample, so there is no segment to draw.
		If intIndex <= 0 Then Exit Sub

		Dim g As Graphics = Graphics.FromImage(picGraph.Image)
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim ptNow As Drawing.Point
		Dim ptBefore As Drawing.Point

		For i = 0 To 3
			If mudtGraphDatas.intNumber > intIndex Then

				If mudtGraphDatas.GetPressDouble(i, intIndex - 1) <> 0 Then
					ptBefore.X = CInt((picGraph.Width / mintMaxGraphData) * (intIndex - 1))
					ptBefore.Y = PressToYPoint(mudtGraphDatas.GetPressDouble(i, intIndex - 1))
					j = mudtGraphDatas.GetStatus(i, intIndex - 1)
				Else
					ptBefore.X = Int32.MinValue
					ptBefore.Y = Int32.MinValue
					j = -1
				End If
				If mudtGraphDatas.GetPressDouble(i, intIndex) <> 0 Then
					ptNow.X = CInt((picGraph.Width / mintMaxGraphData) * intIndex)
					ptNow.Y = PressToYPoint(mudtGraphDatas.GetPressDouble(i, intIndex))
					k = mudtGraphDatas.GetStatus(i, intIndex)
				Else
					ptNow.X = Int32.MinValue
					ptNow.Y = Int32.MinValue
					k = -1
				End If
				If ptBefore.X <> Int32.MinValue And ptBefore.Y <> Int32.MinValue And ptNow.X <> Int32.MinValue And ptNow.Y <> Int32.MinValue Then
					' Same pen choice as DrawGraph: bit &H40 on either end takes precedence, then
					' bit &H20, and -1 never matches.
					If (j <> -1 And (j And &H40) <> 0) Or (k <> -1 And (k And &H40) <> 0) Then
						g.DrawLine(maapenNono(i, 2), ptBefore, ptNow)
					ElseIf (j <> -1 And (j And &H20) <> 0) Or (k <> -1 And (k And &H20) <> 0) Then
						g.DrawLine(maapenNono(i, 1), ptBefore, ptNow)
					Else
						g.DrawLine(maapenNono(i, 0), ptBefore, ptNow)
					End If
				End If
			End If
		Next

		g.Dispose()
		picGraph.Refresh()

	End Sub

	''' <summary>
	''' Splits each channel's last pressure into mantissa and exponent. 0.000123 formats as
	''' "1.23E-04", so the meter gets 1.23 and the label "-04". When initializing, on status -1, or
	''' on non-numeric text, the label shows "---" and the meter value is 1.
	''' </summary>
	Private Sub DrawAnalogMeter(Optional ByVal blnInitialize As Boolean = False)

		Dim i As Integer
		Dim adValue As Double
		Dim asValue() As String
		Dim strWork As String
		Dim strFormat As String

		For i = 0 To 3
			strWork = "---"
			adValue = 1
			If Not blnInitialize Then
				If maintLastStatus(i) <> -1 Then
					If IsNumeric(mastrLastPress(i)) Then
						strFormat = Format(CDbl(mastrLastPress(i)), "0.00E+00")
						asValue = Split(strFormat, "E")
						' UBound = 1 ensures the formatted text split into exactly two parts
						' around "E".
						If UBound(asValue) = 1 Then
							If IsNumeric(asValue(0)) Then
								adValue = CDbl(asValue(0))
								strWork = asValue(1)
							End If
						End If
					End If
				End If
			End If
			malblMeterExp(i).Text = strWork
			mamtrElvaVia(i).Value = adValue
		Next

	End Sub

	''' <summary>
	''' Refills the exponent combo boxes: Max runs +5 to -9, Min +4 to -10, and All +5 to -10. The
	''' defaults are max +5 and min -10, a 15-decade range. It then redraws the units and all
	''' images.
	''' </summary>
	Private Sub SetPressUnits(Optional ByRef bytYUnit As Byte = 0, Optional ByRef bytXUnit As Byte = 0, Optional ByVal intVersion As Integer = cintVersionTG100)

		' mblnNoDrawFlag stays raised while the combo items and selections change, and is cleared
		' before the redraw below.
		mblnNoDrawFlag = True

		cboMaxY.Items.Clear()
		cboMinY.Items.Clear()
		cboAllY.Items.Clear()

		cboMaxY.Items.Add("+5")
		cboMaxY.Items.Add("+4")
		cboMaxY.Items.Add("+3")
		cboMaxY.Items.Add("+2")
		cboMaxY.Items.Add("+1")
		cboMaxY.Items.Add("00")
		cboMaxY.Items.Add("-1")
		cboMaxY.Items.Add("-2")
		cboMaxY.Items.Add("-3")
		cboMaxY.Items.Add("-4")
		cboMaxY.Items.Add("-5")
		cboMaxY.Items.Add("-6")
		cboMaxY.Items.Add("-7")
		cboMaxY.Items.Add("-8")
		cboMaxY.Items.Add("-9")

		cboMinY.Items.Add("+4")
		cboMinY.Items.Add("+3")
		cboMinY.Items.Add("+2")
		cboMinY.Items.Add("+1")
		cboMinY.Items.Add("00")
		cboMinY.Items.Add("-1")
		cboMinY.Items.Add("-2")
		cboMinY.Items.Add("-3")
		cboMinY.Items.Add("-4")
		cboMinY.Items.Add("-5")
		cboMinY.Items.Add("-6")
		cboMinY.Items.Add("-7")
		cboMinY.Items.Add("-8")
		cboMinY.Items.Add("-9")
		cboMinY.Items.Add("-10")

		cboAllY.Items.Add("+5")
		cboAllY.Items.Add("+4")
		cboAllY.Items.Add("+3")
		cboAllY.Items.Add("+2")
		cboAllY.Items.Add("+1")
		cboAllY.Items.Add("00")
		cboAllY.Items.Add("-1")
		cboAllY.Items.Add("-2")
		cboAllY.Items.Add("-3")
		cboAllY.Items.Add("-4")
		cboAllY.Items.Add("-5")
		cboAllY.Items.Add("-6")
		cboAllY.Items.Add("-7")
		cboAllY.Items.Add("-8")
		cboAllY.Items.Add("-9")
		cboAllY.Items.Add("-10")

		cboMaxY.SelectedIndex = 0
		cboMinY.SelectedIndex = cboMinY.Items.Count - 1
		mintGraphMaxY = CInt(cboMaxY.Text)
		mintGraphMinY = CInt(cboMinY.Text)

		mblnNoDrawFlag = False

		DrawUnits(bytYUnit, bytXUnit)
		DrawAllImages()

	End Sub

	''' <summary>
	''' For each of the four slots where gaintGraphEnabled(i) is set, opens mamscPort(intPortNo) if
	''' it is closed. An error in that statement resumes at Continue For, so a failure ends only
	''' that iteration.
	''' </summary>
	Private Sub InitialComm(Optional ByVal intPortNo As Integer = -1)

		Dim intEndNo As Integer = 3

		intPortNo = 0
		intEndNo = 4

		For i As Integer = 0 To intEndNo - 1
			On Error GoTo L2
			If gaintGraphEnabled(i) And mamscPort(intPortNo).IsOpen = False Then mamscPort(intPortNo).Open()
			Continue For
L2:
			Resume Next
		Next
		On Error GoTo 0

	End Sub

	Private Sub DebugComm()

	End Sub

	''' <summary>
	''' Renames a port in slots 0–3. PortName cannot be changed while a SerialPort is open, so the
	''' port is closed first and reopened only if it was open before. A failed reopen shows the
	''' 1-based device number.
	''' </summary>
	Public Sub ChangeCommPort(ByVal intNo As Integer, ByVal strCommPort As String)

		Dim blnOpen As Boolean = False

		If intNo < 0 Or 3 < intNo Then
			Exit Sub
		End If

		If mamscPort(intNo).IsOpen Then
			mamscPort(intNo).Close()
			blnOpen = True
		End If

		mamscPort(intNo).PortName = strCommPort

		If blnOpen Then
			On Error GoTo L0
			mamscPort(intNo).Open()
		End If

		Exit Sub

L0:
		MsgBox("ポートのオープンに失敗しました。機器No=" & CStr(intNo + 1) & " / 使用ポート=" & strCommPort)

	End Sub

	''' <summary>
	''' Closes the port in one slot, or in every slot when intPortNo is negative.
	''' </summary>
	Private Sub CloseComm(Optional ByVal intPortNo As Integer = -1)

		Dim intEndNo As Integer = 0
		Dim intStartNo As Integer = 0

		intEndNo = 4
		intStartNo = 0

		For i As Integer = 0 To intEndNo - 1
			On Error GoTo L0
			If (intPortNo < 0 Or intPortNo = i) AndAlso mamscPort(i).IsOpen Then mamscPort(i).Close()
L0:
			' Clearing the error state here lets the handler trap a fresh error in the next
			' iteration.
			On Error GoTo -1
		Next

	End Sub

End Class
