Option Explicit On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports System.Xml.Serialization


''' <summary>
''' Shares constants, global state, data containers and file helpers for a four-channel pressure log
''' viewer. Main copies port, channel and timer settings from My.Settings into the module globals,
''' enables graphs, sets the auto-save path and runs the main form. GraphDatas keeps pressure text
''' and status words in a sliding window whose absolute X is intStartX plus the slot, and FusenDatas
''' keeps memos keyed by that X. Logs go to disk as an appendable shift_jis text file (one
''' initialize call, then data and memo lines), as comma text, as XML or as binary, with the binary
''' loader reading GraphDatas and then FusenDatas.
''' </summary>
Module modPublic

    '----------------------------------------------------------
    ' 定数宣言
    '----------------------------------------------------------
    Public Const cintMaxLogData As Integer = 360000 ' ログファイル数
    Public Const cintMaxGraphData As Integer = 100 ' データ表示数
    ''' <summary>
    ''' Count of gauge channels; LoadFile_AutoSave sizes its per-line buffers from it and needs at
    ''' least twice this many comma fields on a data line, e.g. 8 fields for 4 channels.
    ''' </summary>
    Public Const cintMaxGraphNo As Integer = 4 ' グラフ表示数
    Public Const cstrNonoViewSettingsHeader As String = "NonoView Settings ～ののびゅー せってぃんぐ～"
    Public Const cstrNonoViewGraphDatasHeader As String = "NonoView GraphDatas ～ののびゅー ぐらふでーた～"
    ''' <summary>
    ''' Must be the exact first line of an auto-save file: SaveFile_AutoSave_Initialize writes it,
    ''' and LoadFile_AutoSave returns flag 1 without reading further when the first line differs.
    ''' </summary>
    Public Const cstrNonoViewAutoSaveFileHeader As String = "NonoView GraphDatas Auto Save Text File Format"
    ''' <summary>
    ''' Status held by an empty or cleared slot; written through Hex it becomes FFFFFFFF, which the
    ''' hex parse in LoadFile_AutoSave reads back as -1.
    ''' </summary>
    Public Const cintInvalidStatus As Integer = -1
    ''' <summary>
    ''' ORed into LoadFile_AutoSave's result when a runtime error occurs, so the sign bit marks
    ''' failure and the result turns negative while the lower flag bits stay.
    ''' </summary>
    Public Const cintInvalidPosition As Integer = Integer.MinValue
    ''' <summary>
    ''' A FusenDatas built with this value gets slots 0 to 100, 101 in all, because its constructor
    ''' uses the number as the upper array bound.
    ''' </summary>
    Public Const cintMaxFusenData As Integer = 100 ' 付箋ログデータ保存数

    '' Device Version
    Public Const cintVersionTG100 As Integer = &H1010000
    Public Const cintVersionTG101 As Integer = &H1010100
    Public Const cintVersionTG102S As Integer = &H1010200
    Public Const cintVersionTG102C As Integer = &H1010201
    Public Const cintVersionTG200C As Integer = &H1020001
    Public Const cintVersionCCTG100S As Integer = &H2010000
    Public Const cintVersionCCTG200 As Integer = &H2020000
    Public Const cintVersionTG200P As Integer = &H1020002
    Public Const cintVersionTG200 As Integer = &H1020000
    Public Const cintVersionTG201C As Integer = &H1020100
    Public Const cintVersionTG201P As Integer = &H1020101
    Public Const cintVersionTG300C As Integer = &H1030000
    Public Const cintVersionTG300P As Integer = &H1030001
    Public Const cintVersionTG301C As Integer = &H1030100

    '----------------------------------------------------------
    ' 変数宣言
    '----------------------------------------------------------
    Public gintPressTimer As Integer ' 圧力取得タイマー間隔

    ''' <summary>
    ''' Main marks a graph enabled when its stored TG channel equals this value; SaveMySettings also
    ''' writes a literal 1 to the TGDisplay setting.
    ''' </summary>
    Public Const gTGDisplay As Integer = 1 ' TG上で表示？
    ''' <summary>
    ''' Four entries, 0 to 3; Main sets only 0 to 2, to CInt(True), which is -1, or CInt(False),
    ''' which is 0, so index 3 keeps its default of 0.
    ''' </summary>
    Public gaintGraphEnabled(3) As Integer ' グラフ表示制御
    ''' <summary>
    ''' Main creates a Settings instance for indices 0 to 2 only; index 3 is not filled there.
    ''' </summary>
    Public gaudtSetting(3) As TGDView.modPublic.Settings ' TG設定
    ''' <summary>
    ''' Four port names, copied to and from strCommPort01 to strCommPort04 by LoadMySettings and
    ''' SaveMySettings.
    ''' </summary>
    Public gastrCommPort(3) As String ' ポート
    ''' <summary>
    ''' Three entries, 0 to 2, loaded from TGChannel1 to TGChannel3; Main compares each one with
    ''' gTGDisplay.
    ''' </summary>
    Public gTGChannel(2) As Integer ' Channel
    Public Const GAS_USER_SETTING_INDEX As Integer = 3

    ''' <summary>
    ''' Main sets this to NONOLOG.TXT in the application's startup folder; the auto-save initialize
    ''' and add-data writers append to it.
    ''' </summary>
    Public gstrAutoSaveFileName As String ' オートセーブ用のファイル名
    Public gfrmLog As TGDView.frmNonoView ' ログモニター

    '----------------------------------------------------------
    ' クラス定義
    '----------------------------------------------------------
    ''' <summary>
    ''' 設定内容を保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class Settings
        ' ファイルヘッダー
        Public strHeader As String = cstrNonoViewSettingsHeader
        ' メジャーバージョン
        Public intMajorVersion As Integer = My.Application.Info.Version.Major
        ' マイナーバージョン
        Public intMinorVersion As Integer = My.Application.Info.Version.Minor
        '' メジャーリビジョン
        Public shtMajorRevision As Short = My.Application.Info.Version.MajorRevision
        '' マイナーリビジョン
        Public shtMinorRevision As Short = My.Application.Info.Version.MinorRevision

        '' TGのバージョン
        Public intTGVer As Integer = -1

        ''' <summary>
        ''' Fields from here start at the defaults shown; the header and the four version fields
        ''' above take the running application's version each time an instance is created.
        ''' </summary>
        Public blnIsEmission As Boolean = False

        Public bytUnit As Byte = 0  ' 圧力表示単位
        Public shtToughModeTemp As Short = 0   ' 温度
        Public dblSP1AtackPoint As Double = 0  ' グラフ表示用1
        Public dblSP1ReleasePoint As Double = 0  ' グラフ表示用2
        Public dblSP2AtackPoint As Double = 0  ' グラフ表示用3
        Public dblSP2ReleasePoint As Double = 0  ' グラフ表示用4
        Public dbloldSP1AtackPoint As Double      ' SP1のAtackPoint 戻されるまでの格納用
        Public dbloldSP1ReleasePoint As Double    ' SP1のReleasePoint 戻されるまでの格納用
        Public dbloldSP2AtackPoint As Double      ' SP2のAtackPoint 戻されるまでの格納用
        Public dbloldSP2ReleasePoint As Double    ' SP2のReleasePoint 戻されるまでの格納用
        Public dblSP3AtackPoint As Double
        Public dblSP3ReleasePoint As Double
        Public bytGas As Byte = 0       ' 測定ガス
        Public dblIon As Double = 0     ' イオンゲージ
        Public dblPirani As Double = 0  ' ピラニー
        Public strName As String = ""   ' 名前
        Public shtEmission As Short     ' エミッション
        Public bytAnalog As Byte = 0    ' アナログ出力(Analog1)
        Public bytAnalog2 As Byte = 0    ' アナログ出力(Analog2)
        Public bytDischargeTrigger As Byte = 0    ' 放電時のトリガー
        Public shtDispAngle As Short = 0    ' ディスプレイの回転
        Public shtLog As Short = 0    ' ログ保存時間
        Public bytDegas As Byte = 0    ' 脱ガス
        Public bytSensor As Byte = 0    ' センサー種別選択
        Public bytCombination As Byte = 0    ' コンビネーションゲージの設定
        Public bytCombinationType As Byte = 0    ' コンビネーションゲージのQMS用区分
        Public dblCombiLinFullscale As Double = 10    ' コンビネーションゲージの直線領域
        Public dblCombiLogParameter As Double = 3.572    ' コンビネーションゲージLog補正係数A
        Public dblCombiLogmultiplier As Double = 0.778    ' コンビネーションゲージLog補正係数A
        Public bytSP2Signal As Byte = 0    ' SP2 Analog Output Signal
        Public bytSP2Logic As Byte = 0    ' SP2 Analog Output Logic
        Public dblTempSensorAdjust As Double = 0   ' TG用温度センサー補正
        Public dblFullScaleAdjust As Double = 1   ' TG用フルスケール調整 0.8～1.2
        Public dblZeroOffsetAdjust As Double = 0.2   ' TG用ゼロオフセット調整 -1.8V～ 1.8V

        Public bytMeasureControl As Byte = 0    ' 測定制御
        Public bytAverageNumberIndex As Byte = 0    ' 測定制御
        Public shtAverageNumberUser As Integer = 1    ' 測定制御
        Public intBaudRate As Integer    ' 通信速度
        Public dblUserSensitivity As Double = 1   ' BA用感度設定
        Public dblFactrySensitivity As Double    ' BA用感度
        Public bytMeasON As Byte = 0    ' BA Measure ON
        Public dblUserSensitivityFil1 As Double = -1
        Public dblUserSensitivityFil2 As Double = -1
        Public bytFilamentSP1 As Byte = 9
        Public bytFilamentSP2 As Byte = 9
    End Class

    ''' <summary>
    ''' Holds only the header and the four version fields, with the same names as the first fields
    ''' of GraphDatas but no defaults.
    ''' </summary>
    <Serializable()> _
    Public Class GraphDatasVersion
        Public strHeader As String
        Public intMajorVersion As Integer
        Public intMinorVersion As Integer
        Public shtMajorRevision As Short
        Public shtMinorRevision As Short
    End Class
    ''' <summary>
    ''' ログデータを保持するクラス
    ''' </summary>
    <Serializable()> _
    Public Class GraphDatas
        ' ファイルヘッダー
        Public strHeader As String = cstrNonoViewGraphDatasHeader
        ' メジャーバージョン
        Public intMajorVersion As Integer = My.Application.Info.Version.Major
        ' マイナーバージョン
        Public intMinorVersion As Integer = My.Application.Info.Version.Minor
        '' メジャーリビジョン
        Public shtMajorRevision As Short = My.Application.Info.Version.MajorRevision
        '' マイナーリビジョン
        Public shtMinorRevision As Short = My.Application.Info.Version.MinorRevision

        ' 単位
        Public bytUnit As Byte
        ' データの開始位置
        Public intStartX As Integer
        ' 1データの増分
        Public intIncreaseX As Integer
        ' 予約領域
        Public intReserved As Integer
        ' データの最大保持数(インデックス)
        Public intMaxIndex As Integer
        ''' <summary>
        ''' Count of filled slots per channel, and so the slot the next Add call writes; the
        ''' absolute X of slot i is intStartX + i.
        ''' </summary>
        Public intNumber As Integer
        ' データ（圧力)
        Public aastrPress(,) As String
        ' ステータス
        Public aaintStatus(,) As Integer
        '' データ（A.P)
        Public aastrAPoint(3, 2) As String
        '' データ（R.P)
        Public aastrRPoint(3, 2) As String

        ''' <summary>
        ''' コンスタラクタ
        ''' </summary>
        ''' <param name="intMaxDataNo"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal intMaxDataNo As Integer)
            ' Arrays use intMaxIndex as their upper bound, so each of the four channels holds
            ' intMaxIndex + 1 slots; ClearPressData fills every slot and therefore must run after
            ' the ReDim.
            intMaxIndex = intMaxDataNo
            ReDim aastrPress(3, intMaxIndex)
            ReDim aaintStatus(3, intMaxIndex)
            ClearPressData()
        End Sub

        ''' <summary>
        ''' 自分自身のクローンを生成する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As GraphDatas
            ' The copy is built with the same size and already cleared by its constructor; the
            ' loops below then overwrite every pressure and status slot of all four channels.
            Dim ud As New GraphDatas(Me.intMaxIndex)
            Dim intIndex As Integer
            Dim i As Integer

            ud.bytUnit = Me.bytUnit
            ud.intStartX = Me.intStartX
            ud.intIncreaseX = Me.intIncreaseX
            ud.intReserved = Me.intReserved
            ud.intMaxIndex = Me.intMaxIndex
            ud.intNumber = Me.intNumber
            For i = 0 To 3
                For intIndex = 0 To Me.intMaxIndex
                    ud.aastrPress(i, intIndex) = Me.aastrPress(i, intIndex)
                    ud.aaintStatus(i, intIndex) = Me.aaintStatus(i, intIndex)
                Next
                ud.aastrAPoint(i, 0) = Me.aastrAPoint(i, 0)
                ud.aastrRPoint(i, 0) = Me.aastrRPoint(i, 0)
                ud.aastrAPoint(i, 1) = Me.aastrAPoint(i, 1)
                ud.aastrRPoint(i, 1) = Me.aastrRPoint(i, 1)
                ' When the source's point arrays stop at a second index below 2, the copy's third
                ' attack and release points get the zero text instead of being read.
                If UBound(Me.aastrAPoint, 2) >= 2 Then
                    ud.aastrAPoint(i, 2) = Me.aastrAPoint(i, 2)
                    ud.aastrRPoint(i, 2) = Me.aastrRPoint(i, 2)
                Else
                    ud.aastrAPoint(i, 2) = "0.00E+00"
                    ud.aastrRPoint(i, 2) = "0.00E+00"
                End If
            Next

            Return ud
        End Function
        ''' <summary>
        ''' 指定されたサイズに配列をリサイズする
        ''' </summary>
        ''' <param name="intMaxDataNo"></param>
        ''' <remarks></remarks>
        Public Sub Resize(ByVal intMaxDataNo As Integer)
            ' ReDim Preserve may change only the last dimension, which is the slot index here, so
            ' existing slots keep their values. When shrinking, intNumber is clamped so it never
            ' points past the new end; growing leaves the new slots as Nothing with status 0, not
            ' the cleared values.
            intMaxIndex = intMaxDataNo
            ReDim Preserve aastrPress(3, intMaxIndex)
            ReDim Preserve aaintStatus(3, intMaxIndex)
            If intNumber > intMaxIndex Then intNumber = intMaxIndex
        End Sub

        ''' <summary>
        ''' ログデータをクリアする
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearPressData()
            Dim intIndex As Integer
            Dim i As Integer

            ' Resets the window to empty: X starts at 0 with step 1, no slots are filled, and
            ' every pressure gets the zero text and every status cintInvalidStatus, slot
            ' intMaxIndex included.
            bytUnit = 0
            intStartX = 0
            intIncreaseX = 1
            intReserved = 0
            intNumber = 0
            For i = 0 To 3
                For intIndex = 0 To intMaxIndex
                    aastrPress(i, intIndex) = "0.00E+00"
                    aaintStatus(i, intIndex) = cintInvalidStatus
                Next
                aastrAPoint(i, 0) = "0.00E+00"
                aastrRPoint(i, 0) = "0.00E+00"
                aastrAPoint(i, 1) = "0.00E+00"
                aastrRPoint(i, 1) = "0.00E+00"
                aastrAPoint(i, 2) = "0.00E+00"
                aastrRPoint(i, 2) = "0.00E+00"
            Next
        End Sub

        ''' <summary>
        ''' intSlideGraphData単位ずつにデータをスライドさせる。
        ''' </summary>
        ''' <param name="intSlideGraphData">スライド数。省略時は表示数の3/5</param>
        ''' <remarks></remarks>
        Public Sub SlidePressData(Optional ByVal intSlideGraphData As Integer = -1)
            Dim intI As Integer
            Dim intIndex As Integer

            ' A negative count selects the default of three fifths of intMaxIndex, e.g. 100 gives
            ' CInt(100 / 5 * 3) = 60.
            If intSlideGraphData < 0 Then
                intSlideGraphData = CInt(intMaxIndex / 5 * 3)
            End If
            ' データスライド
            For intIndex = 0 To intMaxIndex - intSlideGraphData
                For intI = 0 To 3
                    aastrPress(intI, intIndex) = aastrPress(intI, intIndex + intSlideGraphData)
                    aaintStatus(intI, intIndex) = aaintStatus(intI, intIndex + intSlideGraphData)
                Next
            Next
            ' データスライド後のクリア
            For intIndex = intMaxIndex - intSlideGraphData + 1 To intMaxIndex
                For intI = 0 To 3
                    aastrPress(intI, intIndex) = "0.00E+00"
                    aaintStatus(intI, intIndex) = cintInvalidStatus
                Next
            Next
            ' データ表示位置の設定
            intNumber = intNumber - intSlideGraphData
            intStartX = intStartX + intSlideGraphData
        End Sub

        ''' <summary>
        ''' 最後にデータを追加
        ''' </summary>
        ''' <param name="astrPress">４つの測定器データ</param>
        ''' <param name="aintStatus">４つの測定器状態データ</param>
        ''' <param name="intSlideGraphData">スライド数。省略時は、表示数の３／５とする</param>
        ''' <returns>一杯でスライドした場合は、Trueを返す。</returns>
        ''' <remarks></remarks>
        Public Function AddPressString(ByVal astrPress() As String, ByVal aintStatus() As Integer, _
                            Optional ByVal intSlideGraphData As Integer = -1) As Boolean
            Dim bolFull As Boolean = False
            Dim intI As Integer

            ' データがいっぱいだったら
            If intNumber >= intMaxIndex Then
                SlidePressData(intSlideGraphData)
                bolFull = True
            End If
            ' Each channel starts as the zero text. A missing or non-numeric value keeps that text
            ' and leaves the slot's status as it was, while a numeric one is stored as given
            ' together with its status, so aintStatus must reach every index that is used.
            For intI = 0 To 3
                aastrPress(intI, intNumber) = "0.00E+00"
                If intI <= UBound(astrPress) Then
                    If (IsNumeric(astrPress(intI))) Then
                        aastrPress(intI, intNumber) = astrPress(intI)
                        aaintStatus(intI, intNumber) = aintStatus(intI)
                    End If
                End If
            Next
            ' The return value is True only when a slide happened during this call.
            intNumber = intNumber + 1

            Return bolFull
        End Function

        ''' <summary>
        ''' 最後にデータを追加
        ''' </summary>
        ''' <param name="adblValue">４つの測定器データ</param>
        ''' <param name="aintStatus">４つの測定器状態データ</param>
        ''' <returns>一杯でスライドした場合は、Trueを返す。</returns>
        ''' <remarks></remarks>
        Public Function AddPressDouble(ByVal adblValue() As Double, ByVal aintStatus() As Integer) As Boolean
            ' Same flow as AddPressString, but it always slides by the default three fifths and
            ' formats every value to 0.00E+00 text, e.g. 0.000123 becomes 1.23E-04; entries beyond
            ' the array keep the zero text.
            Dim bolFull As Boolean = False
            Dim intI As Integer

            ' データがいっぱいだったら
            If intNumber >= intMaxIndex Then
                SlidePressData()
                bolFull = True
            End If
            For intI = 0 To 3
                aastrPress(intI, intNumber) = "0.00E+00"
                If intI <= UBound(adblValue) Then
                    aastrPress(intI, intNumber) = Format(adblValue(intI), "0.00E+00")
                    aaintStatus(intI, intNumber) = aintStatus(intI)
                End If
            Next
            intNumber = intNumber + 1

            Return bolFull
        End Function

        ''' <summary>
        ''' データを設定する
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="intIndex">インデックス(0-10)</param>
        ''' <param name="strPress">データ(文字列)</param>
        ''' <remarks></remarks>
        Public Sub SetPressString(ByVal intNo As Integer, ByVal intIndex As Integer, ByVal strPress As String)
            ' An out-of-range channel or slot is ignored without effect; a non-numeric string is
            ' stored as the zero text.
            If intNo >= 0 And intNo < 4 Then
                If intIndex >= 0 And intIndex <= intMaxIndex Then
                    If IsNumeric(strPress) Then
                        aastrPress(intNo, intIndex) = strPress
                    Else
                        aastrPress(intNo, intIndex) = "0.00E+00"
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' データを設定する
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="intIndex">インデックス(0-10)</param>
        ''' <param name="dblValue">データ</param>
        ''' <remarks></remarks>
        Public Sub SetPressDouble(ByVal intNo As Integer, ByVal intIndex As Integer, ByVal dblValue As Double)
            If intNo >= 0 And intNo < 4 Then
                If intIndex >= 0 And intIndex <= intMaxIndex Then
                    ' Formats to the same 0.00E+00 text that the string setters and the Add
                    ' methods store, so both kinds of setter leave values of the same shape.
                    aastrPress(intNo, intIndex) = Microsoft.VisualBasic.Format(dblValue, "0.00E+00")

                End If
            End If
        End Sub


        ''' <summary>
        ''' ステータスを設定する
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="intIndex">インデックス(0-10)</param>
        ''' <param name="intStatus">ステータス</param>
        ''' <remarks></remarks>
        Public Sub SetStatus(ByVal intNo As Integer, ByVal intIndex As Integer, ByVal intStatus As Integer)
            If intNo >= 0 And intNo < 4 Then
                If intIndex >= 0 And intIndex <= intMaxIndex Then
                    aaintStatus(intNo, intIndex) = intStatus
                End If
            End If
        End Sub

        ''' <summary>
        ''' アタックポイントを設定する
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="bytAP">AP No</param>
        ''' <param name="strAPoint">AP</param>
        ''' <remarks></remarks>
        Public Sub SetAtackPointString(ByVal intNo As Integer, ByVal bytAP As Byte, ByVal strAPoint As String)
            ' Only the channel is checked; bytAP is used unchecked as the second index, so it must
            ' be 0 to 2.
            If intNo >= 0 And intNo < 4 Then
                If IsNumeric(strAPoint) Then
                    aastrAPoint(intNo, bytAP) = strAPoint
                Else
                    aastrAPoint(intNo, bytAP) = "0.00E+00"
                End If
            End If
        End Sub

        ''' <summary>
        ''' アタックポイントを設定する
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="bytAP">AP No</param>
        ''' <param name="dblValue">AP</param>
        ''' <remarks></remarks>
        Public Sub SetAtackPointDouble(ByVal intNo As Integer, ByVal bytAP As Byte, ByVal dblValue As Double)
            ' As in SetAtackPointString, bytAP must be 0 to 2; the value is stored as 0.00E+00
            ' text.
            If intNo >= 0 And intNo < 4 Then
                aastrAPoint(intNo, bytAP) = Microsoft.VisualBasic.Format(dblValue, "0.00E+00")
            End If
        End Sub

        ''' <summary>
        ''' リリースポイントを設定する
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="bytRP">RP No</param>
        ''' <param name="strRPoint">RP</param>
        ''' <remarks></remarks>
        Public Sub SetReleasePointString(ByVal intNo As Integer, ByVal bytRP As Byte, ByVal strRPoint As String)
            ' Mirrors SetAtackPointString for release points; bytRP must be 0 to 2.
            If intNo >= 0 And intNo < 4 Then
                If IsNumeric(strRPoint) Then
                    aastrRPoint(intNo, bytRP) = strRPoint
                Else
                    aastrRPoint(intNo, bytRP) = "0.00E+00"
                End If
            End If
        End Sub

        ''' <summary>
        ''' リリースポイントを設定する
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="bytRP">RP No</param>
        ''' <param name="dblValue">RP</param>
        ''' <remarks></remarks>
        Public Sub SetReleasePointDouble(ByVal intNo As Integer, ByVal bytRP As Byte, ByVal dblValue As Double)
            If intNo >= 0 And intNo < 4 Then
                aastrRPoint(intNo, bytRP) = Microsoft.VisualBasic.Format(dblValue, "0.00E+00")
            End If
        End Sub

        ''' <summary>
        ''' データを返す(文字列)
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="intIndex">インデックス(0-10)</param>
        ''' <returns>データ</returns>
        ''' <remarks></remarks>
        Public Function GetPressString(ByVal intNo As Integer, ByVal intIndex As Integer) As String
            ' Returns String.Empty rather than the zero text for an out-of-range channel or slot,
            ' so an invalid request can be told apart from a stored zero.
            If intNo >= 0 And intNo < 4 Then
                If intIndex >= 0 And intIndex <= intMaxIndex Then
                    Return aastrPress(intNo, intIndex)
                End If
            End If
            Return (String.Empty)
        End Function

        ''' <summary>
        ''' データを返す(数字)
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="intIndex">インデックス(0-10)</param>
        ''' <returns>データ(数字)</returns>
        ''' <remarks></remarks>
        Public Function GetPressDouble(ByVal intNo As Integer, ByVal intIndex As Integer) As Double
            If intNo >= 0 And intNo < 4 Then
                ' AndAlso keeps IsNumeric from reading a slot that is out of range; out-of-range
                ' or non-numeric slots give 0.
                If intIndex >= 0 And intIndex <= intMaxIndex AndAlso IsNumeric(aastrPress(intNo, intIndex)) Then
                    Return CDbl(aastrPress(intNo, intIndex))
                End If
            End If
            Return 0
        End Function

        ''' <summary>
        ''' ステータスを返す
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="intIndex">インデックス(0-10)</param>
        ''' <returns>ステータス</returns>
        ''' <remarks></remarks>
        Public Function GetStatus(ByVal intNo As Integer, ByVal intIndex As Integer) As Integer
            ' Out-of-range requests return cintInvalidStatus, the same value a cleared slot holds.
            If intNo >= 0 And intNo < 4 Then
                If intIndex >= 0 And intIndex <= intMaxIndex Then
                    Return aaintStatus(intNo, intIndex)
                End If
            End If

            Return cintInvalidStatus
        End Function

        ''' <summary>
        ''' アタックポイントを返す
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="bytAP">アタックポイントNo</param>
        ''' <returns>アタックポイント</returns>
        ''' <remarks></remarks>
        Public Function GetAtackPointString(ByVal intNo As Integer, ByVal bytAP As Byte) As String
            ' bytAP must be 0 to 2; an invalid channel gives String.Empty.
            If intNo >= 0 And intNo < 4 Then
                Return aastrAPoint(intNo, bytAP)
            End If
            Return (String.Empty)
        End Function

        ''' <summary>
        ''' アタックポイントを返す
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="bytAP">アタックポイントNo</param>
        ''' <returns>アタックポイント</returns>
        ''' <remarks></remarks>
        Public Function GetAtackPointDouble(ByVal intNo As Integer, ByVal bytAP As Byte) As Double
            ' Non-numeric point text gives 0.0, as does an invalid channel; bytAP must be 0 to 2.
            If intNo >= 0 And intNo < 4 Then
                If IsNumeric(aastrAPoint(intNo, bytAP)) Then
                    Return CDbl(aastrAPoint(intNo, bytAP))
                End If
            End If
            Return 0.0
        End Function

        ''' <summary>
        ''' リリースポイントを返す
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="bytRP">リリースポイントNo</param>
        ''' <returns>リリースポイント</returns>
        ''' <remarks></remarks>
        Public Function GetReleasePointString(ByVal intNo As Integer, ByVal bytRP As Byte) As String
            If intNo >= 0 And intNo < 4 Then
                Return aastrRPoint(intNo, bytRP)
            End If
            Return (String.Empty)
        End Function

        ''' <summary>
        ''' リリースポイントを返す
        ''' </summary>
        ''' <param name="intNo">測定器番号(0-3)</param>
        ''' <param name="bytRP">リリースポイントNo</param>
        ''' <returns>リリースポイント</returns>
        ''' <remarks></remarks>
        Public Function GetReleasePointDouble(ByVal intNo As Integer, ByVal bytRP As Byte) As Double
            If intNo >= 0 And intNo < 4 Then
                If IsNumeric(aastrRPoint(intNo, bytRP)) Then
                    Return CDbl(aastrRPoint(intNo, bytRP))
                End If
            End If
            Return 0.0
        End Function
    End Class

    ''' <summary>
    ''' 付箋データを保持するクラス
    ''' </summary>
    <Serializable()> _
    Public Class FusenDatas
        ' データの位置
        Public intMemoPoint() As Integer
        ' メモ
        Public strMemoData() As String
        ' データの保持状態
        Public intMemoStatus() As Boolean
        ' データ数
        Public intMaxIndex As Integer
        ' データのY軸
        Public dblYPoint() As Double
        ' 付箋色
        Public intFontColor() As Integer

        ''' <summary>
        ''' コンスタラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal intMaxFusenNo As Integer)
            ' All five arrays are parallel and use intMaxFusenNo as their upper bound, so there
            ' are intMaxFusenNo + 1 slots; a slot is in use only while its intMemoStatus entry is
            ' True.
            ReDim intMemoPoint(intMaxFusenNo)
            ReDim strMemoData(intMaxFusenNo)
            ReDim intMemoStatus(intMaxFusenNo)
            intMaxIndex = intMaxFusenNo
            ReDim dblYPoint(intMaxFusenNo)
            ReDim intFontColor(intMaxFusenNo)
        End Sub

        ''' <summary>
        ''' メモのセット
        ''' </summary>
        ''' <param name="intPoint"></param>
        ''' <param name="strMemo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SetMemo(ByVal intPoint As Integer, ByVal strMemo As String, ByVal dblYPos As Double, ByVal intFntClr As Integer) As Boolean
            Dim intI As Integer

            ' 既に設定されているポイントが指定されたなら、後のデータは消去
            For intI = 0 To intMaxIndex
                If intMemoStatus(intI) And (intMemoPoint(intI) = intPoint) Then
                    strMemoData(intI) = strMemo
                    dblYPoint(intI) = dblYPos
                    intFontColor(intI) = intFntClr
                    Return True
                End If
            Next
            ' 新規に追加されるなら、取り合えず，後ろに追加
            For intI = 0 To intMaxIndex
                If Not intMemoStatus(intI) Then
                    intMemoPoint(intI) = intPoint
                    strMemoData(intI) = strMemo
                    intMemoStatus(intI) = True
                    dblYPoint(intI) = dblYPos
                    intFontColor(intI) = intFntClr
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' メモの取得
        ''' </summary>
        ''' <param name="intPoint"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetMemo(ByVal intPoint As Integer, ByRef strMemo As String, Optional ByRef intFntClr As Integer = -1, _
        Optional ByRef dblYPos As Double = -1) As Boolean
            Dim intI As Integer

            ' The optional ByRef arguments work as requests: color and Y are copied out only when
            ' the caller passed a value other than -1, so a two-argument call, as in WriteLogFile,
            ' receives just the text. strMemo is left unchanged when no memo matches.
            For intI = 0 To intMaxIndex
                If intMemoStatus(intI) And (intMemoPoint(intI) = intPoint) Then
                    strMemo = strMemoData(intI)
                    If Not (intFntClr = -1) Then intFntClr = intFontColor(intI)
                    If Not (dblYPos = -1) Then dblYPos = dblYPoint(intI)
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' メモの削除
        ''' </summary>
        ''' <param name="intPoint"></param>
        ''' <remarks></remarks>
        Public Sub DelMemo(ByVal intPoint As Integer)
            Dim intI As Integer

            ' Frees every live slot at the point; its text and other fields stay in the arrays but
            ' are ignored once the status is False.
            For intI = 0 To intMaxIndex
                If intMemoStatus(intI) And (intMemoPoint(intI) = intPoint) Then
                    intMemoStatus(intI) = False
                End If
            Next
        End Sub

        ''' <summary>
        ''' 指定されたデータポイントと指定数だけを返す関数。
        ''' </summary>
        ''' <param name="intStartPoint">開始位置</param>
        ''' <param name="intEndPoint">終了位置</param>
        ''' <param name="intSavePoint">ポイント保存先配列</param>
        ''' <param name="intSaveMaxPoint">保存先の最大数</param>
        ''' <returns>ポイント数</returns>
        ''' <remarks></remarks>
        Public Function GetSaveMemoPoints(ByVal intStartPoint As Integer, ByVal intEndPoint As Integer, _
        ByRef intSavePoint() As Integer, ByVal intSaveMaxPoint As Integer) As Integer
            Dim intI As Integer, intIndex As Integer

            ' Collects points of live memos inside the inclusive range. intSavePoint must reach
            ' index intSaveMaxPoint because the stop test runs after storing: with intSaveMaxPoint
            ' 2, three points are stored and 3 is returned.
            intIndex = 0
            For intI = 0 To intMaxIndex
                ' 有効なデータポイントなら
                If intMemoStatus(intI) And intStartPoint <= intMemoPoint(intI) And intMemoPoint(intI) <= intEndPoint Then
                    intSavePoint(intIndex) = intMemoPoint(intI)
                    intIndex = intIndex + 1
                    ' 最大数以上とったら返す
                    If intIndex > intSaveMaxPoint Then
                        ' Slot order is not point order, so only the filled part is sorted
                        ' ascending before returning.
                        Array.Sort(Of Integer)(intSavePoint, 0, intIndex)
                        Return intIndex
                    End If
                End If
            Next
            Array.Sort(Of Integer)(intSavePoint, 0, intIndex)
            Return intIndex
        End Function

        ''' <summary>
        ''' 指定された範囲にデータポイントがいくつあるか？
        ''' </summary>
        ''' <param name="intStartPoint">開始位置</param>
        ''' <param name="intEndPoint">終了位置</param>
        ''' <returns>データポイント数</returns>
        ''' <remarks></remarks>
        Public Function IsSaveMemoCount(ByVal intStartPoint As Integer, ByVal intEndPoint As Integer) As Integer
            Dim intI As Integer, intIndex As Integer

            intIndex = 0
            ' Uses the same inclusive range test as GetSaveMemoPoints, but counts without any
            ' limit and stores nothing.
            For intI = 0 To intMaxIndex
                ' 有効なデータポイントなら
                If intMemoStatus(intI) And intStartPoint <= intMemoPoint(intI) And intMemoPoint(intI) <= intEndPoint Then
                    intIndex = intIndex + 1
                End If
            Next
            Return intIndex
        End Function
        ' 全てのメモをクリアする
        Public Sub AllClear()
            Dim intI As Integer

            ' Only the in-use flags are cleared; texts, points and colors stay until SetMemo
            ' overwrites them.
            For intI = 0 To intMaxIndex
                intMemoStatus(intI) = False
            Next
        End Sub

        ' 配列がいっぱいかどうか？
        Public Function IsFull() As Boolean
            Dim intI As Integer

            ' True only when no slot is free, which is exactly when SetMemo with a point that has
            ' no memo yet returns False.
            For intI = 0 To intMaxIndex
                If Not intMemoStatus(intI) Then
                    Return False
                End If
            Next
            Return True
        End Function
    End Class

    ''' <summary>
    ''' オートセーブファイル名を保持するクラス
    ''' </summary>
    <Serializable()> _
    Public Class AutoSaveFileName
        ''' <summary>
        ''' ファイル名
        ''' </summary>
        ''' <remarks></remarks>
        Public strAutoFileName() As String

        ' ファイル名の開始ポイント
        Public intStartPoint() As Integer
        ' ファイル名の終了ポイント
        Public intEndPoint() As Integer
        ' ファイルの数
        Public intFileCount As Integer

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' The arrays stay unallocated until the first AddFileName call; the count is the only
            ' state set here.
            intFileCount = 0
        End Sub

        ''' <summary>
        ''' ファイル名の追加
        ''' </summary>
        ''' <returns>追加後のファイル名</returns>
        ''' <remarks></remarks>
        Public Function AddFileName() As String
            Dim strFileName As String

            ' The name comes from the current time to the second, so two calls within the same
            ' second give the same name. File n covers points n * 360000 to n * 360000 + 359999,
            ' e.g. the second file (n = 1) covers 360000 to 719999.
            strFileName = IO.Path.Combine(Application.StartupPath, "NV_" & Format(Now(), "yyyyMMddHHmmss") & ".TXT")
            ' ReDim Preserve grows each parallel array by one, keeping earlier names and ranges.
            ReDim Preserve strAutoFileName(intFileCount)
            ReDim Preserve intStartPoint(intFileCount)
            ReDim Preserve intEndPoint(intFileCount)
            strAutoFileName(intFileCount) = strFileName
            intStartPoint(intFileCount) = intFileCount * cintMaxLogData
            intEndPoint(intFileCount) = intStartPoint(intFileCount) + cintMaxLogData - 1
            intFileCount = intFileCount + 1
            Return strFileName
        End Function

        Public Function GetFileName(ByVal intCurrentNo As Integer) As String
            ' An index at or past the count gives an empty string.
            If intCurrentNo < intFileCount Then
                Return strAutoFileName(intCurrentNo)
            End If
            Return ""
        End Function

        Public Function GetMaxFileCount() As Integer
            Return intFileCount
        End Function

        Public Function GetPointToFileName(ByVal intPoint As Integer) As String
            Dim intI As Integer

            ' Linear search over the contiguous ranges; a point outside every file, such as a
            ' negative one, gives an empty string.
            For intI = 0 To intFileCount - 1
                If intStartPoint(intI) <= intPoint And intPoint <= intEndPoint(intI) Then
                    Return strAutoFileName(intI)
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' すべてのファイル名をクリア
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub AllClear()
            ' The arrays are reset to a single empty element rather than released, and the count
            ' goes back to 0, so the next AddFileName reuses index 0 and restarts ranges at point
            ' 0.
            intFileCount = 0
            ReDim strAutoFileName(intFileCount)
            ReDim intStartPoint(intFileCount)
            ReDim intEndPoint(intFileCount)
            intFileCount = 0
        End Sub
    End Class

    '----------------------------------------------------------
    ' 関数定義
    '----------------------------------------------------------
    ''' <summary>
    ''' Pascal(Pa)をTorr(torr)へ変換する。
    ''' </summary>
    ''' <param name="dblPascal">圧力(Pa)</param>
    ''' <returns>圧力(torr)</returns>
    ''' <remarks></remarks>
    Public Function Pascal2Torr(ByVal dblPascal As Double) As Double
        ' Dividing by 101325 / 760 Pa per Torr, written as a multiplier; 101325 Pa gives about 760
        ' Torr.
        Return (CDbl(dblPascal * 0.007500616827041697))
    End Function

    ''' <summary>
    ''' Pascal(Pa)をmBar(mbar)へ変換する。
    ''' </summary>
    ''' <param name="dblPascal">圧力(Pa)</param>
    ''' <returns>圧力(mbar)</returns>
    ''' <remarks></remarks>
    Public Function Pascal2MBar(ByVal dblPascal As Double) As Double
        ' 1 mbar is 100 Pa, so 101325 Pa gives 1013.25 mbar.
        Return (CDbl(dblPascal / 100))
    End Function

    ''' <summary>
    ''' Torr(torr)をPascal(Pa)へ変換する。
    ''' </summary>
    ''' <param name="dblTorr">圧力(torr)</param>
    ''' <returns>圧力(Pa)</returns>
    ''' <remarks></remarks>
    Public Function Torr2Pascal(ByVal dblTorr As Double) As Double
        ' Uses 101325 / 760 Pa per Torr, so 1 Torr gives about 133.32 Pa.
        Return (CDbl(dblTorr * 133.32236842105263))
    End Function

    ''' <summary>
    ''' Torr(torr)をmBar(mbar)へ変換する。
    ''' </summary>
    ''' <param name="dblTorr">圧力(torr)</param>
    ''' <returns>圧力(mbar)</returns>
    ''' <remarks></remarks>
    Public Function Torr2MBar(ByVal dblTorr As Double) As Double
        ' Same factor divided by 100, since 1 mbar is 100 Pa.
        Return (CDbl(dblTorr * 1.3332236842105263))
    End Function

    ''' <summary>
    ''' mBar(mbar)をPas(Pa)へ変換する。
    ''' </summary>
    ''' <param name="dblMBar">圧力(mbar)</param>
    ''' <returns>圧力(Pa)</returns>
    ''' <remarks></remarks>
    Public Function MBar2Pascal(ByVal dblMBar As Double) As Double
        Return (CDbl(dblMBar * 100))
    End Function

    ''' <summary>
    ''' mBar(mbar)をTorr(torr)へ変換する。
    ''' </summary>
    ''' <param name="dblMBar">圧力(mbar)</param>
    ''' <returns>圧力(torr)</returns>
    ''' <remarks></remarks>
    Public Function MBar2Torr(ByVal dblMBar As Double) As Double
        ' Reciprocal of Torr2MBar's factor; 1013.25 mbar gives about 760 Torr.
        Return (CDbl(dblMBar * 0.7500616827041697))
    End Function

    ''' <summary>
    ''' Ap,Rpの値を変換する
    ''' </summary>
    ''' <param name="nudARM">NumericUpDown Mantissa</param>
    ''' <param name="nudARE">NumericUpDown Exponent</param>
    ''' <returns>Double値</returns>
    ''' <remarks></remarks>
    Public Function SaveARPoint(ByRef nudARM As NumericUpDown, ByVal nudARE As NumericUpDown) As Double
        ' Joins the two control values into scientific-notation text and parses it, e.g. mantissa
        ' 1.5 and exponent -3 give 1.5E-3, which is 0.0015.
        Return CDbl(CStr(nudARM.Value) & "E" & CStr(nudARE.Value))
    End Function
    Public Function ConvertARPoint(ByVal dblARPoint As Double, ByVal intConvert As Integer) As Double
        ' Each code carries the source unit in the upper 16 bits and the target unit in the lower
        ' 16, with 0 Pa, 1 Torr and 2 mbar as the case comments show; any other code, same-unit
        ' pairs such as 0 or &H10001 included, returns the value unchanged.
        Select Case intConvert
            Case &H1 ' Pa → Torr
                Return Pascal2Torr(dblARPoint)
            Case &H2 ' Pa → mbar
                Return Pascal2MBar(dblARPoint)
            Case &H10000 ' Torr → Pa
                Return Torr2Pascal(dblARPoint)
            Case &H10002 ' Torr → mbar
                Return Torr2MBar(dblARPoint)
            Case &H20000 ' mbar → Pa
                Return MBar2Pascal(dblARPoint)
            Case &H20001 ' mbar → Torr
                Return MBar2Torr(dblARPoint)
            Case Else
                Return dblARPoint
        End Select
    End Function

    ''' <summary>
    ''' AP,RPを設定する
    ''' </summary>
    ''' <param name="nudARM">NumericUpDown Mantissa</param>
    ''' <param name="nudARE">NumericUpDown Exponent</param>
    ''' <param name="dblARPoint">設定する値(Double)</param>
    ''' <remarks></remarks>
    Public Sub LoadARPoint(ByRef nudARM As NumericUpDown, ByVal nudARE As NumericUpDown, ByVal dblARPoint As Double)
        Dim strValue As String
        Dim strArray() As String

        ' The value is split into mantissa and exponent text, e.g. 0.00153 formats to 1.53E-03 and
        ' splits into 1.53 and -03, and each part is then compared with its control's Decimal
        ' limits.
        strValue = Format(dblARPoint, "0.00E+00")
        strArray = Split(strValue, "E")
        If UBound(strArray) = 1 Then
            ' A mantissa outside the control range is pinned to the nearer limit.
            If (strArray(0) > nudARM.Maximum) Or (strArray(0) < nudARM.Minimum) Then
                If (strArray(0) > nudARM.Maximum) Then
                    nudARM.Value = nudARM.Maximum
                Else
                    nudARM.Value = nudARM.Minimum
                End If
            Else
                nudARM.Value = CDec(strArray(0))
            End If

            ' An exponent past either limit pins both controls to that side, so the shown value
            ' saturates at the largest or smallest the pair can show instead of pairing a pinned
            ' exponent with an unrelated mantissa.
            If (strArray(1) > nudARE.Maximum) Or (strArray(1) < nudARE.Minimum) Then
                If (strArray(1) > nudARE.Maximum) Then
                    nudARM.Value = nudARM.Maximum
                    nudARE.Value = nudARE.Maximum
                Else
                    nudARM.Value = nudARM.Minimum
                    nudARE.Value = nudARE.Minimum
                End If
            Else
                nudARE.Value = CDec(strArray(1))
            End If
        End If
    End Sub

    ''' <summary>
    ''' 下位バイトから２文字ずつ１６進数文字列に変換する。
    ''' </summary>
    ''' <param name="intValue">変換対象</param>
    ''' <param name="intLength">文字列の長さ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IntToHexString(ByVal intValue As Integer, Optional ByVal intLength As Integer = 0) As String
        Dim strBuff As String

        ' Hex gives two's complement digits for negatives, e.g. -1 gives FFFFFFFF. With a length,
        ' the text is left-padded with zeros and cut to its last intLength characters, so 0x1234
        ' with length 2 gives 34, the low byte, and 255 with length 8 gives 000000FF.
        strBuff = Hex(intValue)
        If intLength > 0 Then
            strBuff = New String("0"c, intLength) & strBuff
            strBuff = strBuff.Substring(strBuff.Length - intLength, intLength)
        End If

        Return strBuff
    End Function

    ''' <summary>
    ''' 設定の保存
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveMySettings()
        ' 設定の保存
        My.Settings.intPressTimer = gintPressTimer
        My.Settings.strCommPort01 = gastrCommPort(0)
        My.Settings.strCommPort02 = gastrCommPort(1)
        My.Settings.strCommPort03 = gastrCommPort(2)
        My.Settings.strCommPort04 = gastrCommPort(3)
        ' TGDisplay is always saved as 1 and is not taken from any variable.
        My.Settings.TGDisplay = 1

        My.Settings.TGChannel1 = gTGChannel(0)
        My.Settings.TGChannel2 = gTGChannel(1)
        My.Settings.TGChannel3 = gTGChannel(2)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' 設定の読み込み
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadMySettings()
        ' 設定の読み込み
        My.Settings.Reload()
        ' Reload first discards unsaved in-memory changes, so the globals receive the values last
        ' stored.
        gintPressTimer = My.Settings.intPressTimer
        gastrCommPort(0) = My.Settings.strCommPort01
        gastrCommPort(1) = My.Settings.strCommPort02
        gastrCommPort(2) = My.Settings.strCommPort03
        gastrCommPort(3) = My.Settings.strCommPort04

        gTGChannel(0) = My.Settings.TGChannel1
        gTGChannel(1) = My.Settings.TGChannel2
        gTGChannel(2) = My.Settings.TGChannel3
    End Sub

    ''' <summary>
    ''' 設定の読み込み
    ''' </summary>
    ''' <param name="strFileName">入力ファイル名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadLogFileXML(ByVal strFileName As String, ByRef udtLogDatas As GraphDatas) As Boolean
        On Error GoTo Err
        ' Any error jumps to Err and returns False without touching udtLogDatas, which is assigned
        ' only after deserialization succeeds.
        Dim fs As New System.IO.FileStream(strFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        ' XMLシリアライザのオブジェクトを作成
        Dim serializer As New XmlSerializer(GetType(GraphDatas))
        ' DTDと外部エンティティは受け付けない
        Dim xmlSettings As New XmlReaderSettings()
        xmlSettings.DtdProcessing = DtdProcessing.Prohibit
        xmlSettings.XmlResolver = Nothing
        Dim reader As XmlReader = XmlReader.Create(fs, xmlSettings)
        'シリアル化するオブジェクトを作成
        Dim obj As GraphDatas
        '読み込んで逆シリアル化する
        obj = DirectCast _
            (serializer.Deserialize(reader), GraphDatas)
        '閉じる
        fs.Close()

        udtLogDatas = obj

        Return True
Err:
        ' Either object may still be Nothing here when the error came before it was created.
        If reader IsNot Nothing Then reader.Close()
        If fs IsNot Nothing Then fs.Close()
        Return False
    End Function

    ''' <summary>
    '''XMLファイルで保存する()
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="udtLogDatas"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveLogFileXML(ByVal strFileName As String, ByRef udtLogDatas As GraphDatas) As Boolean
        On Error GoTo Err

        ' FileMode.Create truncates an existing file before the XML is written.
        Dim fs As New System.IO.FileStream(strFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        ' XMLシリアライザのオブジェクトを作成
        Dim serializer As New XmlSerializer(GetType(GraphDatas))
        '書き込んでシリアル化する
        serializer.Serialize(fs, udtLogDatas)
        '閉じる
        fs.Close()

        Return True
Err:
        Return False
    End Function

    ''' <summary>
    ''' オートセーブファイルからデータを読み込む
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="udtGraphData"></param>
    ''' <param name="udtMemo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadFile_AutoSave(ByVal strFileName As String, ByRef udtGraphData As GraphDatas, ByRef udtMemo As FusenDatas) As Integer
        ' The result is a set of bit flags: 1 wrong header with nothing else read, 2 an unreadable
        ' or newer version field, 4 a bad unit reset to 0, 8 a bad start X, 16 non-numeric step
        ' text, 32 a bad or oversized max index; Err adds the sign bit, and 0 means a clean load.
        On Error GoTo Err

        Dim strPress(cintMaxGraphNo - 1) As String, aintStatus(cintMaxGraphNo - 1) As Integer
        Dim strLine As String, strWork() As String
        Dim intVersion As Integer = Nothing
        Dim intI As Integer, intJ As Integer, intK As Integer
        Dim intResult As Integer = 0
        Dim objFileReader As StreamReader

        ' Both containers are cleared first, so after a failure they hold only what was read
        ' before it.
        udtGraphData.ClearPressData()
        udtMemo.AllClear()

        ' Read as shift_jis, the same encoding all the auto-save writers use.
        objFileReader = New StreamReader(strFileName, System.Text.Encoding.GetEncoding("shift_jis"))
        strLine = objFileReader.ReadLine
        If strLine <> cstrNonoViewAutoSaveFileHeader Then
            objFileReader.Close()
            Return (intResult Or 1)
        End If

        ' ここからバージョンチェック
        strLine = objFileReader.ReadLine()
        ' Four version lines follow, written by SaveFile_AutoSave_Initialize as major, minor,
        ' major revision and minor revision.
        If Not IsNumeric(strLine) Then
            ' メジャーバージョンエラー
            intResult = intResult Or 2
            GoTo yyy1
        End If
        intVersion = CInt(strLine)
        ' Major 2 matches its own case first and goes on to the minor line. Otherwise a newer
        ' major sets flag 2 and an older one does not, but both jump to yyy1 to skip the remaining
        ' version lines; an equal major continues.
        Select Case intVersion
            Case 2
            Case Is > My.Application.Info.Version.Major
                ' メジャーバージョンエラー
                intResult = intResult Or 2
                GoTo yyy1 ' intResult
            Case Is < My.Application.Info.Version.Major
                GoTo yyy1 ' True
            Case Else
                ' ;//最後のバージョンと同じなら抜ける。
        End Select

        strLine = objFileReader.ReadLine()
        If Not IsNumeric(strLine) Then
            ' マイナーバージョンエラー
            intResult = intResult Or 2
            GoTo yyy2
        End If
        ' Minor 0 continues to the next line; otherwise the same rule applies, a newer value sets
        ' flag 2 and both newer and older jump to yyy2.
        intVersion = CInt(strLine)
        Select Case intVersion
            Case 0
            Case Is > My.Application.Info.Version.Minor
                ' マイナーバージョンエラー
                intResult = intResult Or 2
                GoTo yyy2 ' intResult
            Case Is < My.Application.Info.Version.Minor
                GoTo yyy2 ' True
            Case Else
                ' ;//最後のバージョンと同じなら抜ける。
        End Select
        strLine = objFileReader.ReadLine()
        If Not IsNumeric(strLine) Then
            ' マイナーバージョンエラー
            intResult = intResult Or 2
            GoTo yyy3
        End If
        ' Major revision 1 continues; otherwise the same rule applies with yyy3.
        intVersion = CInt(strLine)
        Select Case intVersion
            Case 1
            Case Is > My.Application.Info.Version.MajorRevision
                ' マイナーバージョンエラー
                intResult = intResult Or 2
                GoTo yyy3 ' intResult
            Case Is < My.Application.Info.Version.MajorRevision
                GoTo yyy3 ' True
            Case Else
                ' ;//最後のバージョンと同じなら抜ける。
        End Select
        strLine = objFileReader.ReadLine()
        If Not IsNumeric(strLine) Then
            ' マイナーバージョンエラー
            intResult = intResult Or 2
            GoTo yyy
        End If
        intVersion = CInt(strLine)
        ' Every minor revision outcome ends at yyy; only a newer value, or non-numeric text, sets
        ' flag 2.
        Select Case intVersion
            Case 0
                GoTo yyy
            Case Is > My.Application.Info.Version.MinorRevision
                ' マイナーバージョンエラー
                intResult = intResult Or 2
                GoTo yyy ' intResult
            Case Is < My.Application.Info.Version.MinorRevision
                GoTo yyy ' True
            Case Else
                ' ;//最後のバージョンと同じなら抜ける。
        End Select
        GoTo yyy
' The labels fall through, so each entry point reads exactly the version lines not yet read: yyy1
' reads three, yyy2 two, yyy3 one, leaving the reader before the unit line each time. A file with
' major 1 under an application with major 3 jumps here and skips minor and both revisions.
yyy1:
        strLine = objFileReader.ReadLine()
yyy2:
        strLine = objFileReader.ReadLine()
yyy3:
        strLine = objFileReader.ReadLine()
yyy:
        ' ここまでバージョンチェック

        ' ここから情報保存
        strLine = objFileReader.ReadLine()
        ' Only units 0, 1 and 2 are accepted; anything else becomes 0 and sets flag 4.
        If Not IsNumeric(strLine) Then
            intResult = intResult Or 4
            udtGraphData.bytUnit = 0
        Else
            intI = CInt(strLine)
            Select Case intI
                Case 0, 1, 2
                    udtGraphData.bytUnit = CByte(intI)
                Case Else
                    intResult = intResult Or 4
                    udtGraphData.bytUnit = 0
            End Select
        End If
        strLine = objFileReader.ReadLine()
        If Not IsNumeric(strLine) Then
            intResult = intResult Or 8
            udtGraphData.intStartX = 0
        Else
            intI = CInt(strLine)
            udtGraphData.intStartX = intI
        End If
        strLine = objFileReader.ReadLine()
        ' A step of zero or less becomes 1 without a flag; only non-numeric text sets flag 16.
        If Not IsNumeric(strLine) Then
            intResult = intResult Or 16
            udtGraphData.intIncreaseX = 1
        Else
            intI = CInt(strLine)
            If intI <= 0 Then
                udtGraphData.intIncreaseX = 1
            Else
                udtGraphData.intIncreaseX = intI
            End If
        End If
        ' The stored max index is only checked against this container's size and never applied; a
        ' larger stored size sets flag 32.
        strLine = objFileReader.ReadLine()
        If Not IsNumeric(strLine) Then
            intResult = intResult Or 32
        End If
        intI = CInt(strLine)
        If udtGraphData.intMaxIndex < intI Then
            intResult = intResult Or 32
        End If
        ' Skips the filled-count line, the attack point line, the release point line and the fixed
        ' text line the initializer writes, so stored points and count are not restored; the data
        ' lines below rebuild the count.
        strLine = objFileReader.ReadLine()
        strLine = objFileReader.ReadLine()
        strLine = objFileReader.ReadLine()
        strLine = objFileReader.ReadLine()
        ' ここまで情報保存

        ' ここからデータ保存
        Do While Not objFileReader.EndOfStream
            strLine = objFileReader.ReadLine
            strWork = Split(strLine, ",")
            ' Memo lines replay in file order, so a DEL after an INS at the same point removes
            ' that memo; an INS turns tabs back into the commas the writer replaced, with field 3
            ' as the Y position and field 4 as the color.
            If strWork(0) = "DEL" Then
                udtMemo.DelMemo(CInt(strWork(1)))
            ElseIf strWork(0) = "INS" Then
                strLine = strWork(2).Replace(vbTab, ",")
                udtMemo.SetMemo(CInt(strWork(1)), strLine, CDbl(strWork(3)), CInt(strWork(4)))
            ElseIf UBound(strWork) >= (cintMaxGraphNo * 2 - 1) Then
                For intJ = 0 To (cintMaxGraphNo - 1)
                    strPress(intJ) = Trim(strWork(intJ * 2))
                    ' Status text is parsed as hex, so a padded FFFFFFFF yields -1, which is
                    ' cintInvalidStatus; unparsable text also gives cintInvalidStatus.
                    If Int32.TryParse(Trim(strWork(intJ * 2 + 1)), System.Globalization.NumberStyles.HexNumber, Nothing, intK) Then
                        aintStatus(intJ) = intK
                    Else
                        aintStatus(intJ) = cintInvalidStatus
                    End If
                Next
                ' Rows go through AddPressString with the default slide, so a file longer than the
                ' window keeps only its latest part, with intStartX advanced past the dropped
                ' rows.
                udtGraphData.AddPressString(strPress, aintStatus)
            End If
        Loop
        If Not IsNothing(objFileReader) Then
            objFileReader.Close()
            objFileReader.Dispose()
            objFileReader = Nothing
        End If
        Return intResult
' Any runtime error lands here; the reader is closed and the flags gathered so far are returned
' with Integer.MinValue ORed in, making the result negative.
Err:
        If Not IsNothing(objFileReader) Then
            objFileReader.Close()
            objFileReader.Dispose()
            objFileReader = Nothing
        End If
        ' ;//エラーはCフラグ
        Return intResult Or cintInvalidPosition

    End Function

    ''' <summary>
    ''' オートセーブファイルへ初期化保存する。
    ''' </summary>
    ''' <param name="udtGraphData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveFile_AutoSave_Initialize(ByRef udtGraphData As GraphDatas) As Boolean
        On Error GoTo Err
        Dim objFileWriter As System.IO.StreamWriter
        Dim intI As Integer

        ' Opened with append True, so text is added after any existing content; LoadFile_AutoSave
        ' accepts the file only when this header is its first line.
        objFileWriter = New StreamWriter(gstrAutoSaveFileName, True, System.Text.Encoding.GetEncoding("shift_jis"))
        objFileWriter.WriteLine(cstrNonoViewAutoSaveFileHeader)
        ' ログファイルのバージョン番号を書き込む。
        objFileWriter.WriteLine(CStr(udtGraphData.intMajorVersion))
        objFileWriter.WriteLine(CStr(udtGraphData.intMinorVersion))
        objFileWriter.WriteLine(CStr(udtGraphData.shtMajorRevision))
        objFileWriter.WriteLine(CStr(udtGraphData.shtMinorRevision))
        ' 単位
        objFileWriter.WriteLine(CStr(udtGraphData.bytUnit))
        ' スタート番号
        objFileWriter.WriteLine(CStr(udtGraphData.intStartX))
        ' 増分
        objFileWriter.WriteLine(CStr(udtGraphData.intIncreaseX))
        ' データ数
        objFileWriter.WriteLine(CStr(udtGraphData.intMaxIndex))
        ' 現在のデータ個数
        objFileWriter.WriteLine(CStr(udtGraphData.intNumber))

        ' Writes one line with three attack points per channel, each right-aligned to 10
        ' characters and comma-separated, then the same for release points; Right keeps only the
        ' last 10 characters of a longer text.
        For intI = 0 To UBound(udtGraphData.aastrAPoint)
            If intI <> 0 Then objFileWriter.Write(",")
            objFileWriter.Write(Right(Space(10) & udtGraphData.aastrAPoint(intI, 0), 10))
            objFileWriter.Write(",")
            objFileWriter.Write(Right(Space(10) & udtGraphData.aastrAPoint(intI, 1), 10))
            objFileWriter.Write(",")
            objFileWriter.Write(Right(Space(10) & udtGraphData.aastrAPoint(intI, 2), 10))
        Next
        objFileWriter.WriteLine()
        For intI = 0 To UBound(udtGraphData.aastrAPoint)
            If intI <> 0 Then objFileWriter.Write(",")
            objFileWriter.Write(Right(Space(10) & udtGraphData.aastrRPoint(intI, 0), 10))
            objFileWriter.Write(",")
            objFileWriter.Write(Right(Space(10) & udtGraphData.aastrRPoint(intI, 1), 10))
            objFileWriter.Write(",")
            objFileWriter.Write(Right(Space(10) & udtGraphData.aastrRPoint(intI, 2), 10))
        Next
        objFileWriter.WriteLine()
        ' A fixed text line ends the header block; the loader skips it together with the two point
        ' lines.
        objFileWriter.WriteLine("L'homme n'est qu'un roseau, le plus faible de la nature ; mais c'est un roseau pensant.")

        If Not IsNothing(objFileWriter) Then
            objFileWriter.Flush()
            objFileWriter.Close()
            objFileWriter.Dispose()
            objFileWriter = Nothing
        End If
        Return True
Err:
        If Not IsNothing(objFileWriter) Then
            objFileWriter.Flush()
            objFileWriter.Close()
            objFileWriter.Dispose()
            objFileWriter = Nothing
        End If
        ' ;//エラーはCフラグ
        Return False
    End Function

    ''' <summary>
    ''' パラメータのデータをオートセーブファイルへ書き込む
    ''' </summary>
    ''' <param name="astrPress">出力する圧力文字列</param>
    ''' <param name="aintStatus">出力するステータス情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveFile_AutoSave_AddData(ByVal astrPress() As String, ByVal aintStatus() As Integer) As Boolean
        On Error GoTo Err

        Dim objFileWriter As System.IO.StreamWriter
        Dim intI As Integer

        ' Each call opens the file, appends one line and closes it, so every row reaches disk
        ' before the next call.
        objFileWriter = New StreamWriter(gstrAutoSaveFileName, True, System.Text.Encoding.GetEncoding("shift_jis"))
        ' Arrays of different length are rejected before anything is written.
        If UBound(astrPress) <> UBound(aintStatus) Then
            Return False
        End If
        ' Each channel writes its pressure right-aligned to 10 characters, then two spaces and the
        ' status as eight hex digits, e.g. 1.23E-05 with status 3 gives "  1.23E-05,  00000003";
        ' four channels give the eight fields the loader requires.
        For intI = 0 To UBound(astrPress)
            If intI <> 0 Then objFileWriter.Write(",")
            objFileWriter.Write(Right(Space(10) & astrPress(intI), 10))
            objFileWriter.Write(",")
            objFileWriter.Write(Space(2) & Right("00000000" & Hex(aintStatus(intI)), 8))
        Next
        objFileWriter.WriteLine()
        If Not IsNothing(objFileWriter) Then
            objFileWriter.Flush()
            objFileWriter.Close()
            objFileWriter.Dispose()
            objFileWriter = Nothing
        End If
        Return True
Err:
        If Not IsNothing(objFileWriter) Then
            objFileWriter.Flush()
            objFileWriter.Close()
            objFileWriter.Dispose()
            objFileWriter = Nothing
        End If
        ' ;//エラーはCフラグ
        Return False
    End Function

    ''' <summary>
    ''' 付箋データを追加記録する。
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="intAction">処理番号. 1:Insert, 2:削除</param>
    ''' <param name="intPoint"></param>
    ''' <param name="strMemo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveFile_AutoSave_AddFusen(ByVal strFileName As String, ByVal intAction As Integer, ByVal intPoint As Integer, ByVal strMemo As String, ByVal dblYPos As Double, ByVal intFntClr As Integer) As Boolean
        On Error GoTo Err
        Dim strBuff As String
        Dim objFileWriter As System.IO.StreamWriter

        ' Commas in the memo become tabs so the line keeps exactly five fields; LoadFile_AutoSave
        ' turns them back.
        strBuff = strMemo.Replace(",", vbTab)

        objFileWriter = New StreamWriter(strFileName, True, System.Text.Encoding.GetEncoding("shift_jis"))
        ' Action 1 writes INS; any other value writes DEL.
        If intAction = 1 Then
            objFileWriter.Write("INS")
        Else
            objFileWriter.Write("DEL")
        End If
        objFileWriter.Write(",")
        objFileWriter.Write(CStr(intPoint))
        objFileWriter.Write(",")
        objFileWriter.Write(strBuff)
        objFileWriter.Write(",")
        ' dblYPos is written with the writer's default number formatting and read back with CDbl.
        objFileWriter.Write(dblYPos)
        objFileWriter.Write(",")
        objFileWriter.Write(CStr(intFntClr))
        objFileWriter.WriteLine()
        If Not IsNothing(objFileWriter) Then
            objFileWriter.Flush()
            objFileWriter.Close()
            objFileWriter.Dispose()
            objFileWriter = Nothing
        End If
        Return True
Err:
        If Not IsNothing(objFileWriter) Then
            objFileWriter.Flush()
            objFileWriter.Close()
            objFileWriter.Dispose()
            objFileWriter = Nothing
        End If
        ' ;//エラーはCフラグ
        Return False
    End Function

    ''' <summary>
    ''' Writes the log as comma-separated text through the VB file functions; intOpenMode Append
    ''' adds to an existing file, while the default Output replaces it.
    ''' </summary>
    Public Function WriteLogFile(ByVal strFileName As String, ByRef udtLogDatas As GraphDatas, _
                                ByRef udtFusenDatas As FusenDatas, Optional ByVal intOpenMode As OpenMode = OpenMode.Output) As Boolean
        On Error GoTo Err
        Dim intI As Integer, intJ As Integer
        Dim strString As String = ""

        ' FreeFile supplies an unused file number, which is closed again on both the normal and
        ' the error path.
        intI = FreeFile()
        ' ファイルを開く
        FileOpen(intI, strFileName, intOpenMode, OpenAccess.Write)
        ' One record per filled slot: the absolute X (slot plus intStartX), then pressure and
        ' eight-digit hex status for each of the four channels, and last the memo at that X or an
        ' empty string. Write adds the quotes and commas, and WriteLine ends the record.
        For intJ = 0 To udtLogDatas.intNumber - 1
            ' 日付を書き込む
            Write(intI, CStr(intJ + udtLogDatas.intStartX))
            Write(intI, udtLogDatas.GetPressString(0, intJ))
            Write(intI, IntToHexString(udtLogDatas.GetStatus(0, intJ), 8))
            Write(intI, udtLogDatas.GetPressString(1, intJ))
            Write(intI, IntToHexString(udtLogDatas.GetStatus(1, intJ), 8))
            Write(intI, udtLogDatas.GetPressString(2, intJ))
            Write(intI, IntToHexString(udtLogDatas.GetStatus(2, intJ), 8))
            Write(intI, udtLogDatas.GetPressString(3, intJ))
            Write(intI, IntToHexString(udtLogDatas.GetStatus(3, intJ), 8))
            If Not udtFusenDatas.GetMemo(intJ + udtLogDatas.intStartX, strString) Then
                strString = ""
            End If
            WriteLine(intI, strString)
        Next
        FileClose(intI)
        Return True
Err:
        FileClose(intI)

        Return False
    End Function
    ''' <summary>
    ''' ラベルのフォントをサイズを変更する。
    ''' </summary>
    ''' <param name="lblLabel">変更するラベル</param>
    ''' <param name="sngFontSize">新しいフォントサイズ</param>
    ''' <remarks></remarks>
    Public Sub ChangeFontSize(ByRef lblLabel As Label, ByVal sngFontSize As Single)
        ' A Font cannot be changed in place, so a new one is built that keeps the family and
        ' style.
        lblLabel.Font = New System.Drawing.Font(lblLabel.Font.FontFamily, sngFontSize, lblLabel.Font.Style)
    End Sub

    ''' <summary>
    ''' ログファイルの読み込み
    ''' </summary>
    ''' <param name="strFileName">入力ファイル名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadLogFile(ByVal strFileName As String, ByRef udtLogDatas As GraphDatas, ByRef udtFusenDatas As FusenDatas) As Boolean
        On Error GoTo Err
        ' Any error, including a type the binder rejects, jumps to Err and returns False.
        Dim fs As New System.IO.FileStream(strFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        '読み込むBinaryFormatterオブジェクトを作成する
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        ' ログのクラス以外は作らない
        bf.Binder = New LogFileBinder()

        '逆シリアル化して読み込む
        udtLogDatas = DirectCast(bf.Deserialize(fs), GraphDatas)

        ' The memo container is cleared before the version check, so a file holding only
        ' GraphDatas leaves it empty; when the stored major version is above 2, a FusenDatas is
        ' read next from the same stream and replaces the passed instance.
        udtFusenDatas.AllClear()
        ' もし古いバージョンの場合は、ログデータ数が変わるので、無視する。
        If udtLogDatas.intMajorVersion > 2 Then
            udtFusenDatas = DirectCast(bf.Deserialize(fs), FusenDatas)
        End If
        '閉じる
        fs.Close()

        Return True
Err:
        If fs IsNot Nothing Then fs.Close()
        Return False
    End Function

    ''' <summary>
    ''' ログファイルの読み込みで、GraphDatas と FusenDatas 以外のクラスを拒む
    ''' </summary>
    ''' <remarks></remarks>
    Private Class LogFileBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' Only the two log classes are bound, matched by full type name whatever the assembly
        ''' name; any other name raises SerializationException, which LoadLogFile's error handler
        ''' turns into False.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            If typeName = GetType(GraphDatas).FullName Then Return GetType(GraphDatas)
            If typeName = GetType(FusenDatas).FullName Then Return GetType(FusenDatas)
            Throw New System.Runtime.Serialization.SerializationException(typeName)
        End Function
    End Class

    ''' <summary>
    ''' ログファイルを保存する
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="udtLogDatas"></param>
    ''' <param name="udtFusenDatas"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveLogFile(ByVal strFileName As String, ByRef udtLogDatas As GraphDatas, ByRef udtFusenDatas As FusenDatas) As Boolean
        On Error GoTo Err
        ' Writes GraphDatas and then FusenDatas to one stream; LoadLogFile reads them back in this
        ' same order.
        Dim fs As New System.IO.FileStream(strFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        'BinaryFormatterオブジェクトを作成
        Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        'シリアル化して書き込む
        bf.Serialize(fs, udtLogDatas)
        bf.Serialize(fs, udtFusenDatas)
        '閉じる
        fs.Close()

        Return True
Err:
        Return False
    End Function
    '----------------------------------------------------------
    ' メイン関数
    '----------------------------------------------------------

    ''' <summary>
    ''' メイン関数
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()> _
    Public Sub Main(ByVal astrArgv() As String)
        Dim intI As Integer

        ' 設定の読み込み
        LoadMySettings()

        ' Graph有効設定
        For intI = 0 To 3
            ' Only indices 0 to 2 have a channel setting, so index 3 of the graph and setting
            ' arrays is left as it is.
            If intI <= 2 Then
                If gTGChannel(intI) = gTGDisplay Then
                    gaintGraphEnabled(intI) = CInt(True)
                Else
                    gaintGraphEnabled(intI) = CInt(False)
                End If
                gaudtSetting(intI) = New TGDView.modPublic.Settings
            End If
        Next

        ' オートログファイル名の設定
        gstrAutoSaveFileName = IO.Path.Combine(Application.StartupPath, "NONOLOG.TXT")
        ' 読み込みタイマーの設定
        For intI = LBound(astrArgv) To UBound(astrArgv)
            ' Every positive numeric argument is passed to the main form's ChangeTimerInterval in
            ' order, so with several of them the last is applied last; other arguments are
            ' ignored.
            If IsNumeric(astrArgv(intI)) = True Then
                If CInt(astrArgv(intI)) > 0 Then
                    My.Forms.frmNonoView.ChangeTimerInterval(CInt(astrArgv(intI)))
                End If
            End If
        Next

        ' メインフォームの起動
        Application.Run(My.Forms.frmNonoView)
    End Sub

End Module
