' Menu and button handlers for the data viewer form. File Open loads a log file (".NNV" or
' auto-save format) into mudtLogDatas and mudtFusenDatas, then redraws. Save and Write export that
' data, either directly or, when the auto-save set spans several files, one segment at a time:
' each segment is loaded into mudtLogDatas, then the data is restored from a clone kept in
' mudtTempLogDatas. View items forward to the zoom, view-mode and set-point buttons. Help polls
' each enabled channel for its version. The memo (fusen) items edit mudtFusenDatas and record each
' change in the matching auto-save file.
Option Strict Off
Option Explicit On

Partial Public Class frmNonoView
    Inherits System.Windows.Forms.Form

#Region "Fileメニューオープン押下"
    Private Sub mnuMenuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuFileOpen.Click
        If dlgOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Option Strict Off lets the integer count act as a condition: any nonzero intNumber
            ' means data is already loaded, so the user must confirm before it is discarded.
            If mudtLogDatas.intNumber Then
                If MsgBox("現データが廃棄されます。処理を続けますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
            End If
            Dim blnReturn As Boolean
            ' The auto-save file list is cleared before loading, so the opened file replaces any
            ' earlier multi-file set.
            mudtAutoSaveFileName.AllClear()

            ' UCase makes the extension test case-insensitive. Any other extension is read with
            ' the auto-save loader.
            If UCase(System.IO.Path.GetExtension(dlgOpen.FileName)) = ".NNV" Then
                blnReturn = LoadLogFile(dlgOpen.FileName, mudtLogDatas, mudtFusenDatas)
            Else
                Dim rc As Integer = LoadFile_AutoSave(dlgOpen.FileName, mudtLogDatas, mudtFusenDatas)
                ' ヘッダ不正(1)と読込エラー(cintInvalidPosition)は開けない
                If (rc And (1 Or cintInvalidPosition)) = 0 Then
                    blnReturn = True
                Else
                    blnReturn = False
                End If
            End If

            If blnReturn = False Then
                MsgBox("エラー。開けませんでした。")
            Else
                mnuFusenInput.Visible = True
                mnuFusenDelete.Visible = True
                ' A successful load fixes the version to cintVersionTG102C before units are set
                ' from the loaded bytUnit. Calling the scroll handler with Nothing refreshes the
                ' graph position before the full redraw.
                mintVersion = cintVersionTG102C
                Call SetPressUnits(mudtLogDatas.bytUnit, 0, mintVersion)
                Call SetObjectScroll(True)
                Call hsbGraph_ValueChanged(Nothing, Nothing)
                DrawAllImages()
                MsgBox("ロード完了")
            End If

        Else
            Exit Sub
        End If

    End Sub
#End Region

#Region "Fileメニューセーブ押下"
    Private Sub mnuMenuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuFileSave.Click
        Dim intCount As Integer
        Dim intMAxFileCount As Integer

        If dlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            intMAxFileCount = mudtAutoSaveFileName.GetMaxFileCount

            ' A count of 0 or 1 means everything fits in one file, so the in-memory data is saved
            ' directly.
            If intMAxFileCount <= 1 Then

                If SaveLogFile(dlgSave.FileName, mudtLogDatas, mudtFusenDatas) = False Then
                    MsgBox("エラー。保存できませんでした。")
                Else
                    MsgBox("セーブ完了")
                End If

            Else

                Dim intMsgBox As Integer
                Dim strFileName As String
                If MsgBox("取得した圧力データが多いため複数のファイルに分割され保存されます。" & vbCrLf & intMAxFileCount & "件のNNVファイルが保存されます。よろしでしょうか？", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then
                    Exit Sub
                Else

                    '上書き警告
                    For intCount = 0 To intMAxFileCount - 1
                        ' Segment names insert a three-digit index before the extension, e.g.
                        ' "data.nnv" becomes "data000.nnv", "data001.nnv" and so on.
                        strFileName = System.IO.Path.GetDirectoryName(dlgSave.FileName) + "\\" + System.IO.Path.GetFileNameWithoutExtension(dlgSave.FileName) + Format(intCount, "000") + System.IO.Path.GetExtension(dlgSave.FileName)
                        If System.IO.File.Exists(strFileName) = True Then
                            frmFileSaveMsgBox.lblMessage.Text = System.IO.Path.GetFileName(strFileName) & "が既に存在します。" & vbCrLf & "上書きしてもよろしいですか？"
                            intMsgBox = frmFileSaveMsgBox.ShowDialog()
                            ' An OK result ends the overwrite checks for the remaining files, and
                            ' No cancels the whole save. Any other result moves on to check the
                            ' next name.
                            If intMsgBox = Windows.Forms.DialogResult.OK Then
                                Exit For
                            ElseIf intMsgBox = Windows.Forms.DialogResult.No Then
                                Exit Sub
                            End If
                        End If
                    Next

                    mudtTempLogDatas.ClearPressData()
                    ' The current data is cloned into mudtTempLogDatas because the loop below
                    ' overwrites mudtLogDatas with each segment. It is restored from this clone
                    ' afterwards.
                    mudtTempLogDatas = mudtLogDatas.Clone()

                    ' Memos for each segment are read into this separate 100-entry buffer, so
                    ' mudtFusenDatas is not overwritten.
                    Dim objFusenTempDatas As New FusenDatas(100)

                    For intCount = 0 To intMAxFileCount - 1
                        strFileName = System.IO.Path.GetDirectoryName(dlgSave.FileName) + "\\" + System.IO.Path.GetFileNameWithoutExtension(dlgSave.FileName) + Format(intCount, "000") + System.IO.Path.GetExtension(dlgSave.FileName)
                        ' Each auto-save file is loaded into mudtLogDatas and then saved under its
                        ' indexed name. The return value of LoadFile_AutoSave is not checked here.
                        LoadFile_AutoSave(mudtAutoSaveFileName.GetFileName(intCount), mudtLogDatas, objFusenTempDatas)
                        If SaveLogFile(strFileName, mudtLogDatas, objFusenTempDatas) = False Then
                            MsgBox("エラー。保存できませんでした。")
                            Exit For
                        End If
                    Next

                    mudtLogDatas = mudtTempLogDatas.Clone

                    ' After a full loop, the counter equals the file count (e.g. 3 after indexes 0
                    ' to 2). An Exit For leaves it lower, so the completion message is shown only
                    ' when every segment was saved.
                    If intCount = intMAxFileCount Then
                        MsgBox("セーブ完了")
                    End If
                End If
            End If
        Else
            Exit Sub
        End If

    End Sub
#End Region

#Region "Fileメニューライト押下"
    Private Sub mnuMenuFileWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuFileWrite.Click
        Dim intCount As Integer
        Dim intMAxFileCount As Integer

        If dlgWrite.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            intMAxFileCount = mudtAutoSaveFileName.GetMaxFileCount
            If intMAxFileCount <= 1 Then

                If WriteLogFile(dlgWrite.FileName, mudtLogDatas, mudtFusenDatas, OpenMode.Output) = False Then
                    MsgBox("エラー。保存できませんでした。")
                Else
                    MsgBox("保存完了")
                End If

            Else

                mudtTempLogDatas.ClearPressData()
                mudtTempLogDatas = mudtLogDatas.Clone

                Dim objFusenTempDatas As New FusenDatas(100)

                ' The first segment opens the output file in Output mode, and later segments use
                ' Append. All segments therefore end up in the single file chosen in the dialog.
                Dim objOpenMode As OpenMode = OpenMode.Output
                For intCount = 0 To intMAxFileCount - 1
                    LoadFile_AutoSave(mudtAutoSaveFileName.GetFileName(intCount), mudtLogDatas, objFusenTempDatas)
                    If WriteLogFile(dlgWrite.FileName, mudtLogDatas, mudtFusenDatas, objOpenMode) = False Then
                        MsgBox("エラー。保存できませんでした。")
                        Exit For
                    End If
                    objOpenMode = OpenMode.Append
                Next

                ' The original data is restored whether or not every segment was written.
                mudtLogDatas = mudtTempLogDatas.Clone

                If intCount = intMAxFileCount Then
                    MsgBox("保存完了")
                End If
            End If
        Else
            Exit Sub
        End If
    End Sub
#End Region

#Region "Fileメニュー終了押下"
    Private Sub mnuMenuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuFileExit.Click
        Call cmdClose_Click(Nothing, Nothing)
    End Sub
#End Region

#Region "Viewメニュー拡大押下"
    Private Sub mnuMenuViewWide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuViewWide.Click
        Call cmdZoomP_Click(Nothing, Nothing)
    End Sub
#End Region

#Region "Viewメニュー縮小押下"
    Private Sub mnuMenuViewNarrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuViewNarrow.Click
        Call cmdZoomM_Click(Nothing, Nothing)
    End Sub
#End Region

#Region "Viewメニュー標準押下"
    Private Sub mnuMenuViewNormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuViewNormal.Click
        Call cmdZoomN_Click(Nothing, Nothing)
    End Sub
#End Region

#Region "Helpメニューバージョン情報押下"
    Private Sub mnuMenuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuHelpAbout.Click
        Dim intCount As Integer
        Dim strMsg As String
        Dim strVersion As String

        strMsg = System.Windows.Forms.Application.ProductName & vbCrLf & _
                "Ver " & System.Windows.Forms.Application.ProductVersion & vbCrLf & _
                "(c)2007-2009 " & System.Windows.Forms.Application.CompanyName & vbCrLf

        ' Channels are indexed 0 to 2 but shown as 1 to 3. A disabled channel gets "NO USE" and is
        ' never contacted.
        For intCount = 0 To 2
            If gaintGraphEnabled(intCount) = 0 Then
                strMsg = strMsg + vbCrLf & _
                    "Channel." & intCount + 1 & " : NO USE"
                Continue For
            End If

            Call InitialComm(intCount)
            strVersion = SendCommandSingle(intCount, "VER")
            ' The port opened for the query is closed only when mtmrTimer is stopped. While the
            ' timer runs, the port stays open.
            If mtmrTimer.Enabled = False Then
                Call CloseComm(intCount)
            End If

            ' A reply such as "VER v1.2" plus CR/LF becomes "Ver1.2". An empty reply is reported
            ' as "Unknown".
            strVersion = strVersion.Replace(vbCr, "")
            strVersion = strVersion.Replace(vbLf, "")
            strVersion = strVersion.Replace("VER ", "")
            strVersion = strVersion.Replace("v", "Ver")

            If Len(strVersion) > 0 Then
                strMsg = strMsg + vbCrLf & _
                "Channel." & intCount + 1 & " : " & strVersion
            Else
                strMsg = strMsg + vbCrLf & _
                "Channel." & intCount + 1 & " : Unknown"
            End If

        Next
        MsgBox(strMsg)
    End Sub
#End Region

#Region "表示切り替えボタンクリック"
    Private Sub cmdViewMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewMode.Click

        fraPress.Visible = False

        ' The view mode cycles through 0 to 3 normally but only 0 and 1 in log mode, so the values
        ' wrap, e.g. 3 becomes 0 and 1 becomes 0. The frame is hidden while the view is rebuilt.
        If mblnLogMode = False Then
            mintViewMode = (mintViewMode + 1) Mod 4
        Else
            mintViewMode = (mintViewMode + 1) Mod 2
        End If
        Call SetObjectView()
        DrawAllImages()

        fraPress.Visible = True

    End Sub
#End Region

#Region "Viewメニュー表示変更押下"
    Private Sub mnuMenuViewChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuViewChange.Click
        Call cmdViewMode_Click(Nothing, Nothing)
    End Sub
#End Region

#Region "Viewメニュー設定値押下"
    Private Sub mnuMenuViewSP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuViewSP.Click

        Call cmdSetPoint_Click(Nothing, Nothing)

    End Sub
#End Region

#Region "ログ用フォーム表示"
    Public Sub viewTGForm()

        Dim intCount As Integer

        'データ番号コントロール
        lstDataNo.Items.Clear()
        ' Four entries are added, the fourth blank. Each one's selection follows gaintGraphEnabled
        ' at the same index.
        lstDataNo.Items.AddRange(New Object() {"1", "2", "3", ""})
        For intCount = 0 To 3
            If gaintGraphEnabled(intCount) = 0 Then
                lstDataNo.SetSelected(intCount, False)
            Else
                lstDataNo.SetSelected(intCount, True)
            End If
        Next
        '圧力ラベル
        lblPress1Label.Text = "ch.1"
        lblPress2Label.Text = "ch.2"
        lblPress3Label.Text = "ch.3"
        '流量ラベル
        lblMeterNo1Label.Text = "ch.1"
        lblMeterNo2Label.Text = "ch.2"
        lblMeterNo3Label.Text = "ch.3"
        '不要箇所削除
        lblPress4Label.Visible = False
        lblPress4StateAlarm.Visible = False
        lblPress4StateDeGas.Visible = False
        lblPress4StateTough.Visible = False
        lblPress4Value.Visible = False
        lblMeterMask.Visible = True
    End Sub
#End Region

#Region "付箋メニュー追加"
    Private Sub mnuFusenInput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFusenInput.Click
        Dim strMemo As String = Nothing
        Dim intColor As Integer = 0
        Dim dblYPoint As Double = 0
        ' A full memo table blocks input before the dialog opens, even when editing an existing
        ' memo at this point.
        If mudtFusenDatas.IsFull = True Then
            MsgBox("付箋メモの登録最大サイズを超えていますのでメモは登録できません。")
            Exit Sub
        End If

        frmFusen.Text = "メモ入力（POINT=" & frmFusen.intPoint & ")"
        frmFusen.TextMemo.Text = ""
        ' If a memo already exists at the current point, its text and colour are loaded into the
        ' dialog so it can be edited.
        If mudtFusenDatas.GetMemo(frmFusen.intPoint, strMemo, intColor, dblYPoint) = True Then
            frmFusen.TextMemo.Text = strMemo
            frmFusen.TextMemo.ForeColor = Color.FromArgb(intColor)
        End If
        If frmFusen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The memo is recorded in the auto-save file that holds this point. If no file
            ' matches, the current auto-save file name is used.
            Dim strFileName As String = mudtAutoSaveFileName.GetPointToFileName(frmFusen.intPoint)
            If strFileName = "" Then
                strFileName = gstrAutoSaveFileName
            End If
            ' Clearing the text deletes the memo. The auto-save call is given code 2 for a
            ' deletion and code 1 for a set, along with the point, text, Y position and ARGB
            ' colour.
            If frmFusen.TextMemo.Text.Length = 0 Then
                mudtFusenDatas.DelMemo(frmFusen.intPoint)
                SaveFile_AutoSave_AddFusen(strFileName, 2, frmFusen.intPoint, "", 0, 0)
            Else
                mudtFusenDatas.SetMemo(frmFusen.intPoint, frmFusen.TextMemo.Text, frmFusen.dblYPoint, frmFusen.TextMemo.ForeColor.ToArgb())
                SaveFile_AutoSave_AddFusen(strFileName, 1, frmFusen.intPoint, frmFusen.TextMemo.Text, frmFusen.dblYPoint, frmFusen.TextMemo.ForeColor.ToArgb())
            End If

            DrawAllImages()
        End If
    End Sub
#End Region

#Region "付箋メニュー削除"
    Private Sub mnuFusenDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFusenDelete.Click
        ' Deletion removes the memo at the dialog's current point without confirmation, records it
        ' with code 2 in the matching auto-save file, and redraws.
        mudtFusenDatas.DelMemo(frmFusen.intPoint)
        Dim strFileName As String = mudtAutoSaveFileName.GetPointToFileName(frmFusen.intPoint)
        If strFileName = "" Then
            strFileName = gstrAutoSaveFileName
        End If
        SaveFile_AutoSave_AddFusen(strFileName, 2, frmFusen.intPoint, "", 0, 0)
        DrawAllImages()
    End Sub
#End Region

End Class
