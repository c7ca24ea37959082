''' <summary>
''' Draws a semicircular gauge with a 1 to 10 scale into a PictureBox's bitmap and overlays a red
''' needle for a value. SetParameters derives the center (bottom middle, raised by the bottom
''' margin) and the radius from the control's size, and the drawing routines recompute both from the
''' PictureBox on each call. The single-argument InitialAnalogMeter must run first, because the
''' other routines draw onto picImage.Image. Each needle draw repaints the whole face, which erases
''' the previous needle.
''' </summary>
Module modAnalogMeter
    Public Const cintAnalogMeterBottomMargin As Integer = 18
    Public Const cintAnalogMeterRightLeftMargin As Integer = 20
    Public Const cintAnalogMeterGraduationLength As Integer = 4
    Public Const cintAnalogMeterGraduationLabelMargin As Integer = 12
    Public Const cintAnalogMeterValuePlus As Integer = 4
    Public Const cintAnalogMeterValueMinus As Integer = 16

    Public Function DEG2RAD(ByVal dblDegree As Double) As Double
        Return Math.PI * dblDegree / 180.0#
    End Function

    Public Function DEG2Point(ByVal dblDegree As Double, ByVal O As Point, _
            ByVal r As Integer) As Point
        Dim p As New Point

        ' Y is subtracted because screen Y grows downward, so angles run counterclockwise from the
        ' right; for example, 90 degrees gives a point r pixels straight above O.
        p.X = O.X + Math.Cos(DEG2RAD(dblDegree)) * r
        p.Y = O.Y - Math.Sin(DEG2RAD(dblDegree)) * r
        Return p
    End Function

    Public Sub SetParameters(ByVal picImage As PictureBox, _
            ByRef O As Point, ByRef r As Integer)
        ' For example, a 200 by 120 box gives O = (100, 102) and r = 80.
        O.X = picImage.Width / 2.0#
        O.Y = picImage.Height - cintAnalogMeterBottomMargin
        r = O.X - cintAnalogMeterRightLeftMargin
    End Sub

    Public Sub InitialAnalogMeter(ByRef picImage As PictureBox)
        Dim O As Point
        Dim img As Image
        Dim imgOld As Image
        Dim r As Integer

        Call SetParameters(picImage, O, r)
        img = New Bitmap(picImage.Width, picImage.Height)
        imgOld = picImage.Image
        picImage.Image = img
        ' The old bitmap is disposed only after the new one is assigned, so the control never
        ' shows a disposed image.
        If Not IsNothing(imgOld) Then imgOld.Dispose()
        Call InitialAnalogMeter(picImage, O, r)
    End Sub

    Public Sub InitialAnalogMeter(ByRef picImage As PictureBox, ByVal O As Point, _
            ByVal r As Integer)
        Dim g As Graphics
        Dim p As Pen
        Dim fnt As Font
        Dim deg As Integer
        Dim i As Integer
        Dim pMark As Point
        Dim sf As StringFormat

        Call SetParameters(picImage, O, r)
        g = Graphics.FromImage(picImage.Image)
        ' Clearing to transparent wipes any earlier needle before the face is redrawn.
        g.Clear(Color.Transparent)
        p = New Pen(Color.Black)
        fnt = New Font("MS UI Gothic", 12.0#)
        sf = New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        'draw circle
        p.Width = 2
        ' GDI+ measures angles clockwise because Y points down, so 198 to 342 degrees is the upper
        ' arc, matching the 162 to 18 degree span of the marks.
        g.DrawArc(p, O.X - r, O.Y - r, 2 * r, 2 * r, 198, 144)
        p.Width = 1
        g.DrawPie(p, O.X - cintAnalogMeterValueMinus, O.Y - cintAnalogMeterValueMinus, _
            2 * cintAnalogMeterValueMinus, 2 * cintAnalogMeterValueMinus, 180, 180)
        'draw graduation
        p.Width = 2
        For i = 1 To 10
            ' Marks step 16 degrees: i = 1 gives 162 degrees (left) and i = 10 gives 18 degrees
            ' (right).
            deg = 178 - i * cintAnalogMeterValueMinus
            g.DrawLine(p, DEG2Point(deg, O, r + cintAnalogMeterGraduationLength), _
                DEG2Point(deg, O, r - cintAnalogMeterGraduationLength))
            pMark = DEG2Point(deg, O, r + cintAnalogMeterGraduationLabelMargin)
            g.DrawString(i, fnt, Brushes.Black, pMark.X, pMark.Y, sf)
        Next
        'dispose
        p.Dispose()
        fnt.Dispose()
        sf.Dispose()
        g.Dispose()
    End Sub

    Public Sub DrawAnalogMeterValue(ByRef picImage As PictureBox, ByVal dblValue As Double)
        Dim O As Point
        Dim r As Integer

        Call SetParameters(picImage, O, r)
        Call DrawAnalogMeterValue(picImage, dblValue, O, r)
    End Sub

    Public Sub DrawAnalogMeterValue(ByRef picImage As PictureBox, ByVal dblValue As Double, _
            ByVal O As Point, ByVal r As Integer)
        Dim p As Pen
        Dim deg As Double
        Dim g As Graphics
        Dim p1 As Point
        Dim p2 As Point

        ' Clamping keeps the needle within the drawn scale.
        If dblValue < 1.0# Then dblValue = 1.0#
        If dblValue > 10 Then dblValue = 10
        Call InitialAnalogMeter(picImage, O, r)
        p = New Pen(Color.Red)
        p.Width = 3
        g = Graphics.FromImage(picImage.Image)
        ' For example, a value of 5.5 gives 178 - 88 = 90 degrees, pointing straight up.
        deg = 178 - cintAnalogMeterValueMinus * dblValue
        p1 = DEG2Point(deg, O, r + cintAnalogMeterValuePlus)
        ' The needle starts at the edge of the hub (radius 16) and ends 4 pixels past the arc.
        p2 = DEG2Point(deg, O, cintAnalogMeterValueMinus)
        g.DrawLine(p, p1, p2)
        'dispose
        p.Dispose()
        g.Dispose()
    End Sub
End Module
