' 起動とメーター描画のテスト
Public Class StartTests

    <Test>
    Public Sub MainShowsTheMainWindow()
        Dim objShown As TGDView.frmNonoView = Nothing
        Dim blnDefault As Boolean
        ' This Timer fires on the message loop that Main runs, so Tick comes after the window is
        ' up; closing the form lets Main return.
        Dim objTimer As New Timer With {.Interval = 500}
        AddHandler objTimer.Tick, Sub()
                                      objTimer.Stop()
                                      objShown = Application.OpenForms.OfType(Of TGDView.frmNonoView)().FirstOrDefault()
                                      ' コマンドラインの周期を設定したフォーム(調整画面の通信先)が動いている
                                      blnDefault = objShown Is TGDView.My.MyProject.Forms.frmNonoView
                                      objShown.Close()
                                  End Sub
        objTimer.Start()
        ' Blocks until the timer closes the window.
        TGDView.modPublic.Main(New String() {"2000"})
        Assert.That(objShown, [Is].Not.Null)
        Assert.That(blnDefault, [Is].True)
    End Sub

    ''' <summary>
    ''' 5.5 points the needle straight up (cos 0, sin 1); 20 and -3 point 18° above horizontal on
    ''' either side (cos ±0.951, sin 0.309).
    ''' </summary>
    <TestCase(5.5, 0, 1)>
    <TestCase(20.0, 0.951, 0.309)>
    <TestCase(-3.0, -0.951, 0.309)>
    Public Sub MeterNeedlePointsAtValue(dblValue As Double, dblCos As Double, dblSin As Double)
        Dim objMeter As New ElvaVia.ElvaVia With {.Size = New Size(200, 150)}
        objMeter.Value = dblValue
        ' 原点(100,132)、半径80の針上の点
        Dim objBitmap As Bitmap = CType(objMeter.Image, Bitmap)
        ' Samples 50 px from the origin along the needle direction; y is subtracted because bitmap
        ' y grows downward.
        Dim objPixel As Color = objBitmap.GetPixel(CInt(100 + dblCos * 50), CInt(132 - dblSin * 50))
        ' A red needle pixel is expected: high red, low green.
        Assert.That(objPixel.R, [Is].GreaterThan(200))
        Assert.That(objPixel.G, [Is].LessThan(60))
    End Sub

End Class
