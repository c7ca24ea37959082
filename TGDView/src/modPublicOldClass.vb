' Serializable classes that hold settings and four-channel pressure graph data. The two settings
' classes carry the same fields, except that Settings01010000 adds bytDegas at the end.
' GraphDatas01000000_01010000 keeps each sample as a "0.00E+00" formatted string with a status
' code, in arrays whose sample index runs 0 to intMaxIndex. AddPressString and AddPressDouble
' append at intNumber and call SlidePressData first when the buffer is full, so the scroll
' position (intStartX) and fill count (intNumber) change together. Clone copies everything into a
' modPublic.GraphDatas.
Option Explicit On

Module modPublicOldClass
	''旧ファイルフォーマット(Ver3.10以前の設定)
	<Serializable()> _
	Class Settings01000000
		Public strHeader As String = "NonoView Settings ～ののびゅー せってぃんぐ～"
		''' <summary>
		''' The version fields take the running assembly's version whenever an instance is
		''' constructed.
		''' </summary>
		Public intMajorVersion As Integer = My.Application.Info.Version.Major '  アセンブリのメジャーバージョン番号
		Public intMinorVersion As Integer = My.Application.Info.Version.Minor '  アセンブリのマイナーバージョン番号
		Public shtMajorRevision As Short = My.Application.Info.Version.MajorRevision '  アセンブリのビルドレベルのバージョン番号
		Public shtMinorRevision As Short = My.Application.Info.Version.MinorRevision '  アセンブリのリビジョンレベルのバージョン
		Public intTGVer As Integer  ''TG本体のバージョン
		Public bytUnit As Byte = 0  ''圧力単位
		Public shtToughModeTemp As Short = 0    ''タフモード温度（0:通常、0:タフモード）
		Public dblSP1AtackPoint As Double = 0    ''設定点１:作動圧力
		Public dblSP1ReleasePoint As Double = 0    ''設定点１:復帰圧力
		Public dblSP2AtackPoint As Double = 0    ''設定点２:作動圧力
		Public dblSP2ReleasePoint As Double = 0    ''設定点２:復帰圧力
		Public strName As String = ""	''接続されているTG
		Public shtEmission As Short    ''TGの発振状態,0:Emission
		Public bytAnalog As Byte = 0    ''外部アナログ出力設定　0:遠隔時のみ、1:常時, 2:OFF
		Public shtDispAngle As Short = 0   ''接続されているTGから読み取った仰角
		Public shtLog As Short = 0   ''LOGファイル記録
	End Class
	<Serializable()> _
	Class Settings01010000
		Public strHeader As String = "NonoView Settings ～ののびゅー せってぃんぐ～"
		Public intMajorVersion As Integer = My.Application.Info.Version.Major '  アセンブリのメジャーバージョン番号
		Public intMinorVersion As Integer = My.Application.Info.Version.Minor '  アセンブリのマイナーバージョン番号
		Public shtMajorRevision As Short = My.Application.Info.Version.MajorRevision '  アセンブリのビルドレベルのバージョン番号
		Public shtMinorRevision As Short = My.Application.Info.Version.MinorRevision '  アセンブリのリビジョンレベルのバージョン
		Public intTGVer As Integer  ''TG本体のバージョン
		Public bytUnit As Byte = 0  ''圧力単位
		Public shtToughModeTemp As Short = 0    ''タフモード温度（0:通常、0:タフモード）
		Public dblSP1AtackPoint As Double = 0    ''設定点１:作動圧力
		Public dblSP1ReleasePoint As Double = 0    ''設定点１:復帰圧力
		Public dblSP2AtackPoint As Double = 0    ''設定点２:作動圧力
		Public dblSP2ReleasePoint As Double = 0    ''設定点２:復帰圧力
		Public strName As String = ""	''接続されているTG
		Public shtEmission As Short    ''TGの発振状態,0:Emission
		Public bytAnalog As Byte = 0    ''外部アナログ出力設定　0:遠隔時のみ、1:常時, 2:OFF
		Public shtDispAngle As Short = 0   ''接続されているTGから読み取った仰角
		Public shtLog As Short = 0   ''LOGファイル記録
		Public bytDegas As Byte = 0	''MCUのDegas(0:OFF 1-3:ON)
	End Class

	<Serializable()> _
	Class GraphDatas01000000_01010000
		Public strHeader As String = "NonoView GraphDatas ～ののびゅー ぐらふでーた～"
		Public intMajorVersion As Integer = My.Application.Info.Version.Major '  アセンブリのメジャーバージョン番号
		Public intMinorVersion As Integer = My.Application.Info.Version.Minor '  アセンブリのマイナーバージョン番号
		Public shtMajorRevision As Short = My.Application.Info.Version.MajorRevision '  アセンブリのビルドレベルのバージョン番号
		Public shtMinorRevision As Short = My.Application.Info.Version.MinorRevision '  アセンブリのリビジョンレベルのバージョン

		Public bytUnit As Byte     ''圧力単位(0:Pa,1:Bar,2:Torr)
		Public intStartX As Integer    ''X軸開始位置
		Public intIncreaseX As Integer  ''X軸増加値
		Public intReserved As Integer
		Public intMaxIndex As Integer
		Public intNumber As Integer   ''現在格納されている個数
		''' <summary>
		''' Both arrays are indexed (channel 0-3, sample), so each channel holds intMaxIndex + 1
		''' slots.
		''' </summary>
		Public aastrPress(,) As String ''各点の圧力データ(Pa)格納用配列(0-3:CH1-CH4)
		Public aaintStatus(,) As Integer ''圧力の状態(0:Standby, 1:Degas中, 2:正常測定)(0-3:CH1-CH4)
		''' <summary>
		''' These are fixed at four channels by two entries, and Resize does not touch them.
		''' </summary>
		Public aastrAPoint(3, 1) As String '' 作動設定値:復帰設定値(0:SV1, 0-3:CH1-CH4, 0:作動,1:復帰)
		Public aastrRPoint(3, 1) As String

		''' <summary>
		''' The argument is the last sample index, not a count: New(100) gives 101 slots per
		''' channel. ClearPressData then fills every slot, so no press string is left Nothing.
		''' </summary>
		Public Sub New(ByVal intMaxDataNo As Integer)
			intMaxIndex = intMaxDataNo
			ReDim aastrPress(3, intMaxIndex)
			ReDim aaintStatus(3, intMaxIndex)
			ClearPressData()
		End Sub

		''' <summary>
		''' A new modPublic.GraphDatas is built with the same intMaxIndex, then the scalars, every
		''' sample slot and both AP/RP entries per channel are copied element by element. The header
		''' and version fields are not copied.
		''' </summary>
		Public Function Clone() As TGDView.modPublic.GraphDatas
			Dim objClone As New TGDView.modPublic.GraphDatas(intMaxIndex)
			Dim intCH As Integer, intIndex As Integer
			objClone.bytUnit = bytUnit
			objClone.intStartX = intStartX
			objClone.intIncreaseX = intIncreaseX
			objClone.intReserved = intReserved
			objClone.intMaxIndex = intMaxIndex
			objClone.intNumber = intNumber

			For intCH = 0 To 3
				For intIndex = 0 To intMaxIndex
					objClone.aastrPress(intCH, intIndex) = aastrPress(intCH, intIndex)
					objClone.aaintStatus(intCH, intIndex) = aaintStatus(intCH, intIndex)
				Next intIndex
				'set ap/rp
				objClone.aastrAPoint(intCH, 0) = aastrAPoint(intCH, 0)
				objClone.aastrRPoint(intCH, 0) = aastrRPoint(intCH, 0)
				objClone.aastrAPoint(intCH, 1) = aastrAPoint(intCH, 1)
				objClone.aastrRPoint(intCH, 1) = aastrRPoint(intCH, 1)
			Next intCH

			Return (objClone)
		End Function
		Public Sub Resize(ByVal intMaxDataNo As Integer)
			intMaxIndex = intMaxDataNo
			' Shrinking drops samples past the new last index, and intNumber is capped at the new last index.
			ReDim Preserve aastrPress(3, intMaxIndex)
			ReDim Preserve aaintStatus(3, intMaxIndex)
			If intNumber > intMaxIndex Then intNumber = intMaxIndex
		End Sub

		''' <summary>
		''' This resets the counters and fills every slot with "0.00E+00" and status -1. The array
		''' sizes and intMaxIndex stay as they are. Status -1 is also what GetStatus returns for an
		''' out-of-range index.
		''' </summary>
		Public Sub ClearPressData()
			Dim intIndex As Integer, intCH As Integer
			bytUnit = 0
			intStartX = 0
			intIncreaseX = 1
			intReserved = 0
			intNumber = 0
			For intCH = 0 To 3
				For intIndex = 0 To intMaxIndex
					aastrPress(intCH, intIndex) = "0.00E+00"
					aaintStatus(intCH, intIndex) = -1
				Next intIndex
				'set ap/rp
				aastrAPoint(intCH, 0) = "0.00E+00"
				aastrRPoint(intCH, 0) = "0.00E+00"
				aastrAPoint(intCH, 1) = "0.00E+00"
				aastrRPoint(intCH, 1) = "0.00E+00"
			Next intCH
		End Sub

		''このまま格納すると最後の項目に収められるようにスライドさせる。
		Public Sub SlidePressData(Optional ByVal intSlideGraphData As Integer = -1)
			Dim intIndex As Integer, intCH As Integer
			If intSlideGraphData < 0 Then
				' The default slide is three fifths of intMaxIndex, computed in floating point and
				' rounded by CInt. With intMaxIndex 100 it is 60. With intMaxIndex 7 it is 4.2,
				' which rounds to 4.
				intSlideGraphData = CInt(intMaxIndex / 5 * 3)
			End If
			' Samples are shifted toward index 0. With intMaxIndex 100 and a slide of 60, indices
			' 0-40 receive 60-100, and the loop below resets 41-100 to the defaults.
			For intIndex = 0 To intMaxIndex - intSlideGraphData
				For intCH = 0 To 3
					aastrPress(intCH, intIndex) = aastrPress(intCH, intIndex + intSlideGraphData)
					aaintStatus(intCH, intIndex) = aaintStatus(intCH, intIndex + intSlideGraphData)
				Next intCH
			Next intIndex
			For intIndex = intMaxIndex - intSlideGraphData + 1 To intMaxIndex
				For intCH = 0 To 3
					aastrPress(intCH, intIndex) = "0.00E+00"
					aaintStatus(intCH, intIndex) = -1
				Next intCH
			Next intIndex
			' intNumber and intStartX move by the same count, so the samples still held keep their
			' position on the X axis.
			intNumber -= intSlideGraphData
			intStartX += intSlideGraphData
		End Sub
		''圧力データの追加
		''blnSlided:True:格納後データをスライドした。False：格納後データをスライドしていない。
		Public Function AddPressString(ByVal astrPress() As String, ByVal aintStatus() As Integer, Optional ByVal intSlideGraphData As Integer = -1) As Boolean
			Dim intCH As Integer, blnSlided As Boolean = False
			' Appends fill indices 0 to intMaxIndex-1. With intMaxIndex 100, the 101st append
			' finds intNumber at 100, slides by 60, writes at index 40 and leaves intNumber at 41.
			' The return value tells the caller whether that slide happened.
			If intNumber >= intMaxIndex Then
				SlidePressData(intSlideGraphData)
				blnSlided = True
			End If
			For intCH = 0 To 3
				' Each channel is first reset to the default string. A missing or non-numeric
				' entry keeps that default and leaves the slot's status as it was. Where astrPress
				' has an entry, aintStatus must have one at the same index.
				aastrPress(intCH, intNumber) = "0.00E+00"
				If intCH <= UBound(astrPress) Then
					If IsNumeric(astrPress(intCH)) = True Then
						aastrPress(intCH, intNumber) = astrPress(intCH)
						aaintStatus(intCH, intNumber) = aintStatus(intCH)
					End If
				End If
			Next intCH
			intNumber += 1
			Return blnSlided
		End Function
		Public Function AddPressDouble(ByVal adblValue() As Double, ByVal aintStatus() As Integer) As Boolean
			Dim intCH As Integer, blnSlided As Boolean = False
			If intNumber >= intMaxIndex Then
				' Unlike AddPressString, this always uses the default slide amount.
				SlidePressData()
				blnSlided = True
			End If
			For intCH = 0 To 3
				aastrPress(intCH, intNumber) = "0.00E+00"
				If intCH <= UBound(adblValue) Then
					' The value is stored already formatted, so precision is cut to three
					' significant digits. For example, 1234.5 is stored as "1.23E+03".
					aastrPress(intCH, intNumber) = Format(adblValue(intCH), "0.00E+00")
					aaintStatus(intCH, intNumber) = aintStatus(intCH)
				End If
			Next intCH
			intNumber += 1
			Return blnSlided
		End Function

		Public Sub SetPressString(ByVal intNo As Integer, ByVal intIndex As Integer, ByVal strPress As String)
			' Writes with a channel outside 0-3 or an index outside 0 to intMaxIndex are silently
			' ignored. The same guard protects the other per-sample setters and getters.
			If (intNo >= 0 And intNo < 4) And (intIndex >= 0 And intIndex <= intMaxIndex) Then
				If IsNumeric(strPress) = True Then
					aastrPress(intNo, intIndex) = strPress
				Else
					' A non-numeric input is stored as the default string rather than rejected.
					aastrPress(intNo, intIndex) = "0.00E+00"
				End If
			End If
		End Sub
		Public Sub SetPressDouble(ByVal intNo As Integer, ByVal intIndex As Integer, ByVal dblValue As Double)
			If (intNo >= 0 And intNo < 4) And (intIndex >= 0 And intIndex <= intMaxIndex) Then
				aastrPress(intNo, intIndex) = Format(dblValue, "0.00E+00")
			End If
		End Sub

		' --- Status
		Public Sub SetStatus(ByVal intNo As Integer, ByVal intIndex As Integer, ByVal intStatus As Integer)
			If (intNo >= 0 And intNo < 4) And (intIndex >= 0 And intIndex <= intMaxIndex) Then
				aaintStatus(intNo, intIndex) = intStatus
			End If
		End Sub

		' --- A&R Point
		Public Sub SetAtackPointString(ByVal intNo As Integer, ByVal bytAP As Byte, ByVal strAPoint As String)
			' Only the channel is range-checked here. bytAP must be 0 or 1 to fit the second
			' dimension, and the same holds for bytRP in the release-point methods.
			If (intNo >= 0 And intNo < 4) Then
				If IsNumeric(strAPoint) = True Then
					aastrAPoint(intNo, bytAP) = strAPoint
				Else
					aastrAPoint(intNo, bytAP) = "0.00E+00"
				End If
			End If
		End Sub
		Public Sub SetAtackPointDouble(ByVal intNo As Integer, ByVal bytAP As Byte, ByVal dblValue As Double)
			If (intNo >= 0 And intNo < 4) Then
				aastrAPoint(intNo, bytAP) = Format(dblValue, "0.00E+00")
			End If
		End Sub
		Public Sub SetReleasePointString(ByVal intNo As Integer, ByVal bytRP As Byte, ByVal strRPoint As String)
			If (intNo >= 0 And intNo < 4) Then
				If IsNumeric(strRPoint) = True Then
					aastrRPoint(intNo, bytRP) = strRPoint
				Else
					aastrRPoint(intNo, bytRP) = "0.00E+00"
				End If
			End If
		End Sub
		Public Sub SetReleasePointDouble(ByVal intNo As Integer, ByVal bytRP As Byte, ByVal dblValue As Double)
			If (intNo >= 0 And intNo < 4) Then
				aastrRPoint(intNo, bytRP) = Format(dblValue, "0.00E+00")
			End If
		End Sub

		''' <summary>
		''' An out-of-range request returns "", and the numeric getters return 0. A slot grown by
		''' Resize returns Nothing.
		''' </summary>
		Public Function GetPressString(ByVal intNo As Integer, ByVal intIndex As Integer) As String
			If (intNo >= 0 And intNo < 4) And (intIndex >= 0 And intIndex <= intMaxIndex) Then
				Return aastrPress(intNo, intIndex)
			End If
			Return ""
		End Function
		Public Function GetPressDouble(ByVal intNo As Integer, ByVal intIndex As Integer) As Double
			If (intNo >= 0 And intNo < 4) And (intIndex >= 0 And intIndex <= intMaxIndex) Then
				' A slot that does not parse as a number reads as 0, the same as an out-of-range
				' index.
				If IsNumeric(aastrPress(intNo, intIndex)) = True Then
					Return CDbl(aastrPress(intNo, intIndex))
				End If
			End If
			Return 0
		End Function
		''' <summary>
		''' Status -1 marks both a cleared slot and an invalid index.
		''' </summary>
		Public Function GetStatus(ByVal intNo As Integer, ByVal intIndex As Integer) As Integer
			If (intNo >= 0 And intNo < 4) And (intIndex >= 0 And intIndex <= intMaxIndex) Then
				Return aaintStatus(intNo, intIndex)
			End If
			Return -1
		End Function
		Public Function GetAtackPointString(ByVal intNo As Integer, ByVal bytAP As Byte) As String
			If (intNo >= 0 And intNo < 4) Then
				Return aastrAPoint(intNo, bytAP)
			End If
			Return ""
		End Function
		''' <summary>
		''' As with the samples, an entry that does not parse reads as 0.
		''' </summary>
		Public Function GetAtackPointDouble(ByVal intNo As Integer, ByVal bytAP As Byte) As Double
			If (intNo >= 0 And intNo < 4) Then
				If IsNumeric(aastrAPoint(intNo, bytAP)) = True Then
					Return CDbl(aastrAPoint(intNo, bytAP))
				End If
			End If
			Return 0
		End Function
		Public Function GetReleasePointString(ByVal intNo As Integer, ByVal bytRP As Byte) As String
			If (intNo >= 0 And intNo < 4) Then
				Return aastrRPoint(intNo, bytRP)
			End If
			Return ""
		End Function
		Public Function GetReleasePointDouble(ByVal intNo As Integer, ByVal bytRP As Byte) As Double
			If (intNo >= 0 And intNo < 4) Then
				If IsNumeric(aastrRPoint(intNo, bytRP)) = True Then
					Return CDbl(aastrRPoint(intNo, bytRP))
				End If
			End If
			Return 0
		End Function
	End Class
End Module
