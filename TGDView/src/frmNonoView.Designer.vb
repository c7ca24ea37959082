<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNonoView
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMeterMask As System.Windows.Forms.Label
    Friend WithEvents lblPress1ALM As System.Windows.Forms.Label
    Friend WithEvents lblPress1DGS As System.Windows.Forms.Label
    Friend WithEvents lblPress1EMI As System.Windows.Forms.Label
    Friend WithEvents lblPress1TM As System.Windows.Forms.Label
    Friend WithEvents lblPress3TM As System.Windows.Forms.Label
    Friend WithEvents lblPress3EMI As System.Windows.Forms.Label
    Friend WithEvents lblPress3DGS As System.Windows.Forms.Label
    Friend WithEvents lblPress3ALM As System.Windows.Forms.Label
    Friend WithEvents lblPress2TM As System.Windows.Forms.Label
    Friend WithEvents lblPress2EMI As System.Windows.Forms.Label
    Friend WithEvents lblPress2DGS As System.Windows.Forms.Label
    Friend WithEvents lblPress2ALM As System.Windows.Forms.Label
    Friend WithEvents lblPress4TM As System.Windows.Forms.Label
    Friend WithEvents lblPress4EMI As System.Windows.Forms.Label
    Friend WithEvents lblPress4DGS As System.Windows.Forms.Label
    Friend WithEvents lblPress4ALM As System.Windows.Forms.Label
    Friend WithEvents mnuGrphRight As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuFusenInput As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFusenDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblPress1SP2 As System.Windows.Forms.Label
    Friend WithEvents lblPress1SP1 As System.Windows.Forms.Label
    Friend WithEvents lblPress2SP2 As System.Windows.Forms.Label
    Friend WithEvents lblPress2SP1 As System.Windows.Forms.Label
    Friend WithEvents lblPress3SP2 As System.Windows.Forms.Label
    Friend WithEvents lblPress3SP1 As System.Windows.Forms.Label
    Friend WithEvents lblPress4SP1 As System.Windows.Forms.Label
    Friend WithEvents lblPress4SP2 As System.Windows.Forms.Label
    Friend WithEvents lblPress3WNG As System.Windows.Forms.Label
    Friend WithEvents lblPress2WNG As System.Windows.Forms.Label
    Friend WithEvents lblPress1WNG As System.Windows.Forms.Label
    Friend WithEvents lblPress4WNG As System.Windows.Forms.Label

End Class
