' Reads the full configuration of one gauge into a Settings structure by sending a sequence of
' query commands through SendCommandSingle and SendCommandTriple and parsing each space-separated
' reply. The VER reply fixes the model constant in intTGVer, and most later blocks test that
' constant to decide whether their command is sent at all, so the version query has to come first.
' Most blocks follow one pattern: set the current bit in a flag word, send, check the token count
' and the echoed keyword, store the value, then clear the bit. The flag word is the result: a set
' bit marks a query whose reply was missing or did not parse, and the top bit marks a version that
' was not read or not recognized. Option Strict Off lets reply tokens be assigned straight to
' numeric fields.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmNonoView
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns &amp;H80000000 without touching udtSetting when intNo is outside 0 to 3. Otherwise
    ''' udtSetting is first reset to defaults, so a field whose command is not sent for this model,
    ''' or whose reply fails, keeps its default. With blnVersionOnly set, only VER is sent, and the
    ''' result is 0 for a recognized model or &amp;H80000000 otherwise. Bits are handed out in block
    ''' order by doubling intFlgBase, so what a bit means depends on which branches ran, most of all
    ''' the two set-point branches.
    ''' </summary>
    Private Function GetSettingSingle(ByVal intNo As Integer, ByRef udtSetting As Settings, Optional ByVal blnVersionOnly As Boolean = False) As Integer
        Dim strReply As String
        Dim strSplit As String()
        Dim strTemp As String
        ' Receives the lines returned by SendCommandTriple; each assignment replaces the whole
        ' array with the one the call returns, so the declared size does not limit how many lines
        ' can be read.
        Dim strTemp2(2) As String
        ' Despite the prefix this is a Double; it carries the OFC and SNS FIL2 sensitivities, so
        ' those values are not rounded to single precision before they are stored.
        Dim sngTemp As Double
        Dim dblTemp As Double
        Dim SingleTemp As Double
        Dim intTemp As Integer
        ' Flag word that becomes the result. It is set to &H80000000 when VER is sent, and only a
        ' recognized model code clears it to 0, so the top bit survives to the result for an
        ' unknown model while lower bits are ORed in beside it.
        Dim intflg As Integer
        ' Bit for the block being parsed. It starts at 1 and is doubled between blocks; where no
        ' doubling separates two blocks they share a bit, and the last block to run decides its
        ' state.
        Dim intFlgBase As Integer

        '戻り値の格納先
        GetSettingSingle = &H80000000

        '入力チェック
        If intNo < 0 Or intNo >= 4 Then
            Exit Function
        End If

        intflg = 0
        intFlgBase = 1

        '構造体を初期化
        udtSetting.intTGVer = -1
        ' Defaults assigned here are what callers see for a field whose command is skipped for
        ' this model or whose reply does not match; for example shtToughModeTemp stays 500 when
        ' TGM is skipped or unmatched, and the combination parameters below stay at their listed
        ' values unless config 81 to 83 answer.
        udtSetting.blnIsEmission = False
        udtSetting.bytUnit = 0
        udtSetting.shtToughModeTemp = 500
        udtSetting.dblSP1AtackPoint = 0
        udtSetting.dblSP1ReleasePoint = 0
        udtSetting.dblSP2AtackPoint = 0
        udtSetting.dblSP2ReleasePoint = 0
        udtSetting.bytGas = 0
        udtSetting.dblIon = 1
        udtSetting.dblPirani = 1
        udtSetting.strName = ""
        ' Models that get neither AEM nor EMI keep 50. The AEM branch sets 1 and the TG102S path
        ' sets 0 before sending, so an unmatched reply leaves those values rather than 50.
        udtSetting.shtEmission = 50
        ' TG100 resets this to 0 just before OUT, so an unparsed OUT reply leaves 0 for that model
        ' and 1 for all others.
        udtSetting.bytAnalog = 1
        udtSetting.bytAnalog2 = 1
        udtSetting.shtDispAngle = 0
        udtSetting.bytDegas = 0
        udtSetting.shtLog = 0
        udtSetting.bytSensor = 0
        udtSetting.bytCombination = 0
        udtSetting.bytCombinationType = 0
        udtSetting.dblTempSensorAdjust = 0
        udtSetting.dblFullScaleAdjust = 0
        udtSetting.dblZeroOffsetAdjust = 0
        udtSetting.bytDischargeTrigger = 0
        udtSetting.dblCombiLinFullscale = 10
        udtSetting.dblCombiLogParameter = 3.572
        udtSetting.dblCombiLogmultiplier = 0.778
        ' Overwritten only by OFC, when a matching entry is found, or by SNS, scaled by 100;
        ' otherwise it stays 1.
        udtSetting.dblUserSensitivity = 1

        ' Only MSS, sent to TG301C, changes this; note that its MEAS answer also maps to 0, the
        ' same as this default.
        udtSetting.bytMeasON = 0

        '*************************************************************
        'TG_Ver取得(VERコマンド発行)
        '*************************************************************
        strReply = SendCommandSingle(intNo, "VER")
        ' The top bit is set before parsing, and only a matching model case below clears it. A
        ' reply that is non-empty but too short, not led by VER or carrying an unknown code keeps
        ' the bit and still continues, with intTGVer at -1, so only the blocks without a model
        ' condition (MOD, PRS UNIT, TGM, the single set-point queries, DVN, OUT) are sent.
        intflg = &H80000000
        ' Split on a single space keeps empty tokens for repeated spaces, so every token index
        ' checked in this method assumes the device separates fields with exactly one space.
        strSplit = Split(strReply, " ")
        ' An empty VER reply jumps to SET_END, returning &H80000000 with udtSetting left at the
        ' defaults above.
        If Len(strReply) > 0 Then
            '返事が有る
            If UBound(strSplit) >= 4 Then
                '返事の桁数が十分にある
                '先頭が"VER"？
                If UCase(strSplit(0)) = "VER" Then
                    '4個目の情報がVersion
                    If Len(strSplit(3)) > 4 Then
                        ' Only the first four characters of the model token are compared, so a
                        ' token such as "200CX" matches as "200C"; tokens of four characters or
                        ' fewer are compared whole.
                        strTemp = Mid(strSplit(3), 1, 4)
                    Else
                        strTemp = strSplit(3)
                    End If
                    ' UCase makes the match case-insensitive. "100S" and "110S" both map to
                    ' cintVersionCCTG100S, "101" and "101S" share one constant, and "102" and
                    ' "102S" share another.
                    Select Case UCase(strTemp)
                        Case "100"
                            udtSetting.intTGVer = cintVersionTG100
                            intflg = 0
                        Case "101", "101S"
                            udtSetting.intTGVer = cintVersionTG101
                            intflg = 0
                        Case "102", "102S"
                            udtSetting.intTGVer = cintVersionTG102S
                            intflg = 0
                        Case "102C"
                            udtSetting.intTGVer = cintVersionTG102C
                            intflg = 0
                        Case "200C"
                            udtSetting.intTGVer = cintVersionTG200C
                            intflg = 0
                        Case "100S"
                            udtSetting.intTGVer = cintVersionCCTG100S
                            intflg = 0
                            '2022021
                        Case "110S"
                            udtSetting.intTGVer = cintVersionCCTG100S
                            intflg = 0
                        Case "200P"
                            udtSetting.intTGVer = cintVersionTG200P
                            intflg = 0
                        Case "200"
                            ' A plain "200" becomes the cold-cathode model only when the second
                            ' token is exactly "ColdCathode", compared case-sensitively; any other
                            ' second token gives TG200.
                            If strSplit(1) = "ColdCathode" Then
                                udtSetting.intTGVer = cintVersionCCTG200
                            Else
                                udtSetting.intTGVer = cintVersionTG200
                            End If
                            intflg = 0

                        Case "201C"
                            udtSetting.intTGVer = cintVersionTG201C
                            intflg = 0
                        Case "201P"
                            udtSetting.intTGVer = cintVersionTG201P
                            intflg = 0
                        Case "300C"
                            udtSetting.intTGVer = cintVersionTG300C
                            intflg = 0
                        Case "301C"
                            udtSetting.intTGVer = cintVersionTG301C
                            intflg = 0
                        Case "300P"
                            udtSetting.intTGVer = cintVersionTG300P
                            intflg = 0
                    End Select
                Else

                End If
            End If
        Else
            GoTo SET_END
        End If

        ' Version-only reads stop here, so the result is 0 for a recognized model and &H80000000
        ' otherwise, and no other command is sent.
        If blnVersionOnly Then
            GoTo SET_END
        End If

        '*************************************************************
        'オペレーションモード(MODコマンド発行)
        '*************************************************************
        strReply = SendCommandSingle(intNo, "MOD")

        ' MOD must give exactly two tokens led by MOD. Only MEAS sets blnIsEmission; STANDBY,
        ' PROGRAM or any other word leave it False without touching the flags.
        strSplit = Split(strReply, " ")
        If Len(strReply) > 0 Then
            '返事が有る
            If UBound(strSplit) = 1 Then
                '返事の桁数が十分にある
                '先頭が"MOD"？
                If UCase(strSplit(0)) = "MOD" Then
                    '2個目の情報
                    Select Case UCase(strSplit(1))
                        Case "MEAS"
                            udtSetting.blnIsEmission = True
                        Case "STANDBY"
                        Case "PROGRAM"
                    End Select
                Else

                End If
            End If
        Else
            ' MOD has no bit of its own. An empty MOD reply ends the read with the PRS UNIT bit
            ' set, because nothing past the version was read.
            intflg = intflg Or intFlgBase
            GoTo SET_END
        End If

        '*************************************************************
        'MODがOkならPRS UNIT発行
        '*************************************************************
        strReply = SendCommandSingle(intNo, "PRS UNIT")
        ' PRS UNIT owns bit value 1, since intFlgBase is still 1: it is set here and cleared only
        ' for PA, TORR or MBAR, which map to bytUnit 0, 1 and 2.
        intflg = intflg Or intFlgBase
        strSplit = Split(strReply, " ")
        If Len(strReply) > 0 Then
            '返事が有る
            If UBound(strSplit) = 1 Then
                '返事の桁数が十分にある
                '先頭が"PRS"？
                If UCase(strSplit(0)) = "PRS" Then
                    '2個目の情報
                    Select Case UCase(strSplit(1))
                        Case "PA"
                            udtSetting.bytUnit = 0
                            intflg = intflg And Not intFlgBase
                        Case "TORR"
                            udtSetting.bytUnit = 1
                            intflg = intflg And Not intFlgBase
                        Case "MBAR"
                            udtSetting.bytUnit = 2
                            intflg = intflg And Not intFlgBase
                    End Select
                Else

                End If
            End If
        Else
            ' An empty reply ends the read with bit value 1 set; a non-empty but unmatched reply
            ' keeps the bit and the sequence carries on.
            GoTo SET_END
        End If
        ' TGM gets bit value 2.
        intFlgBase = intFlgBase * 2

        'TG550Pコマンド
        If udtSetting.intTGVer = cintVersionTG200P Or udtSetting.intTGVer = cintVersionTG201P Or udtSetting.intTGVer = cintVersionTG300P Then
            ' The P models skip TGM, so bit value 2 is never set for them; SET_PARAM3 still
            ' doubles, which keeps the set-point bit at 4 for every model.
            GoTo SET_PARAM3
        End If

        strReply = SendCommandSingle(intNo, "TGM")
        ' Unlike most blocks, an empty TGM reply has no Else branch, so the read continues with
        ' bit value 2 set instead of stopping at SET_END.
        intflg = intflg Or intFlgBase

        strSplit = Split(strReply, " ")
        If Len(strReply) > 0 Then
            '返事が有る
            If udtSetting.intTGVer = cintVersionTG100 Then
                ' For TG100 the reply must have four tokens with the temperature last. Any other
                ' count jumps to SET_END with bit value 2 set, so none of the later commands are
                ' sent and their fields keep their defaults.
                If UBound(strSplit) <> 3 Then       'PBG190T
                    GoTo SET_END
                End If
                If UCase(strSplit(0)) = "TGM" Then
                    '4個目
                    Select Case UCase(strSplit(3))
                        Case "300"
                            udtSetting.shtToughModeTemp = 300
                            intflg = intflg And Not intFlgBase
                        Case "500"
                            udtSetting.shtToughModeTemp = 500
                            intflg = intflg And Not intFlgBase
                        Case "700"
                            udtSetting.shtToughModeTemp = 700
                            intflg = intflg And Not intFlgBase
                        Case "900"
                            udtSetting.shtToughModeTemp = 900
                            intflg = intflg And Not intFlgBase
                        ' DISABLE, OFF and 0 all store 0. TG100 accepts 300, 500, 700 and 900
                        ' only; the branch for other models below also accepts 600.
                        Case "DISABLE", "OFF", "0"
                            udtSetting.shtToughModeTemp = 0
                            intflg = intflg And Not intFlgBase
                    End Select
                Else

                End If
            ElseIf udtSetting.intTGVer = cintVersionTG200P Then
                intflg = intflg And Not intFlgBase
            ElseIf udtSetting.intTGVer = cintVersionTG201P Then
                intflg = intflg And Not intFlgBase
            ElseIf udtSetting.intTGVer = cintVersionTG300P Then
                intflg = intflg And Not intFlgBase

            Else
                ' Models other than TG100 must answer with two tokens, the temperature second; a
                ' different count also ends the whole read here with bit value 2 set.
                If UBound(strSplit) <> 1 Then       'PBG190T
                    GoTo SET_END
                End If
                If UCase(strSplit(0)) = "TGM" Then
                    '2個目
                    Select Case UCase(strSplit(1))
                        Case "DISABLE", "OFF", "0"
                            udtSetting.shtToughModeTemp = 0
                            intflg = intflg And Not intFlgBase
                        Case Else
                            Select Case UCase(strSplit(1))
                                Case "300"
                                    udtSetting.shtToughModeTemp = 300
                                    intflg = intflg And Not intFlgBase
                                Case "500"
                                    udtSetting.shtToughModeTemp = 500
                                    intflg = intflg And Not intFlgBase
                                Case "600"
                                    udtSetting.shtToughModeTemp = 600
                                    intflg = intflg And Not intFlgBase
                                Case "700"
                                    udtSetting.shtToughModeTemp = 700
                                    intflg = intflg And Not intFlgBase
                                Case "900"
                                    udtSetting.shtToughModeTemp = 900
                                    intflg = intflg And Not intFlgBase
                            End Select
                    End Select
                Else

                End If
            End If
        End If

SET_PARAM3:

        ' Every model reaches SET_PARAM3, so intFlgBase is 4 for the set-point queries whether or
        ' not TGM ran.
        intFlgBase = intFlgBase * 2

        'B-A  SP1A
        If udtSetting.intTGVer = cintVersionCCTG200 Or udtSetting.intTGVer = cintVersionTG301C Then
            ' CCTG200 and TG301C read all four set points with a single SendCommandTriple call
            ' asking for four lines. The first line is only screened for an NG: answer; the SP1
            ' values come from the third line and the SP2 values from the fourth.
            strTemp2 = SendCommandTriple(intNo, "SP1", 4)

            ' This branch uses one bit (4) for all four set points and doubles only once
            ' afterwards, while the other branch uses 4, 8, 16 and 32. Every later bit is
            ' therefore three positions lower for these two models: GAS gets 8 here and 64
            ' otherwise.
            intflg = intflg Or intFlgBase

            ' The first line must be a single token other than NG: for any value to be read; a
            ' different shape leaves all four set points at 0 and bit value 4 set, but the read
            ' goes on.
            strSplit = Split(strTemp2(0), " ")
            If Len(strTemp2(0)) > 0 Then
                '返事が有る
                If UBound(strSplit) = 0 Then
                    '1個のデータがある(SLV2を考慮）"SP1"以外（NG:)か？
                    If UCase(strSplit(0)) <> "NG:" Then
                        '4個目以降にある
                        strSplit = Split(strTemp2(2), " ")
                        ' In the third and fourth lines the attack value is the third token and
                        ' the release value the fifth; the strings are converted to Double
                        ' implicitly, with no IsNumeric check.
                        udtSetting.dblSP1AtackPoint = strSplit(2)
                        udtSetting.dblSP1ReleasePoint = strSplit(4)

                        strSplit = Split(strTemp2(3), " ")
                        udtSetting.dblSP2AtackPoint = strSplit(2)
                        udtSetting.dblSP2ReleasePoint = strSplit(4)

                        intflg = intflg And Not intFlgBase
                    End If
                End If

            Else
                ' An empty first line ends the read with bit value 4 set.
                GoTo SET_END
            End If
            intFlgBase = intFlgBase * 2

        Else
            'SP1 ATTACK
            strReply = SendCommandSingle(intNo, "SP1 A")
            ' Each single set-point query needs five tokens led by the set-point name. The value
            ' is split over the third and fourth tokens, which are joined before testing: tokens
            ' "1.0" and "E-03" give "1.0E-03", which passes IsNumeric and stores 0.001. A join
            ' that is not numeric leaves 0 and the bit set.
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 4 Then
                    '4個目のデータがある"SP1"か？
                    If UCase(strSplit(0)) = "SP1" Then
                        '4個目に文字があったら
                        If IsNumeric(strSplit(2) + strSplit(3)) Then
                            '4個目以降にある
                            udtSetting.dblSP1AtackPoint = strSplit(2) + strSplit(3)
                            intflg = intflg And Not intFlgBase

                        End If
                    Else

                    End If
                End If

            Else
                GoTo SET_END
            End If
            ' SP1 R, SP2 A and SP2 R repeat the same parse on bit values 8, 16 and 32; an empty
            ' reply to any of them stops the read with that bit set.
            intFlgBase = intFlgBase * 2

            'SP1 RELEASE
            strReply = SendCommandSingle(intNo, "SP1 R")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 4 Then
                    '4個目のデータがある"SP1"か？
                    If UCase(strSplit(0)) = "SP1" Then
                        '4個目に文字があったら
                        If IsNumeric(strSplit(2) + strSplit(3)) Then
                            '4個目以降にある
                            udtSetting.dblSP1ReleasePoint = strSplit(2) + strSplit(3)
                            intflg = intflg And Not intFlgBase

                        End If
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
            intFlgBase = intFlgBase * 2

            'SP2 ATTACK
            strReply = SendCommandSingle(intNo, "SP2 A")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 4 Then
                    '4個目のデータがある"SP2"か？
                    If UCase(strSplit(0)) = "SP2" Then
                        '4個目に文字があったら
                        If IsNumeric(strSplit(2) + strSplit(3)) Then
                            '4個目以降にある
                            udtSetting.dblSP2AtackPoint = strSplit(2) + strSplit(3)
                            intflg = intflg And Not intFlgBase

                        End If
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
            intFlgBase = intFlgBase * 2

            'SP2 RELEASE
            strReply = SendCommandSingle(intNo, "SP2 R")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 4 Then
                    '4個目のデータがある"SP2"か？
                    If UCase(strSplit(0)) = "SP2" Then
                        '4個目に文字があったら
                        If IsNumeric(strSplit(2) + strSplit(3)) Then
                            '4個目以降にある
                            udtSetting.dblSP2ReleasePoint = strSplit(2) + strSplit(3)
                            intflg = intflg And Not intFlgBase

                        End If
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If

            ' After SP2 R intFlgBase is 64 for this branch, the bit GAS uses next.
            intFlgBase = intFlgBase * 2
        End If

SET_PARAM5:
        '*************************************************************
        'TG250 v1.00
        '*************************************************************
        If udtSetting.intTGVer = cintVersionTG102S Or _
            udtSetting.intTGVer = cintVersionTG102C Or _
            udtSetting.intTGVer = cintVersionTG200C Or _
            udtSetting.intTGVer = cintVersionTG200P Or _
            udtSetting.intTGVer = cintVersionTG200 Or _
            udtSetting.intTGVer = cintVersionTG201P Or _
            udtSetting.intTGVer = cintVersionTG201C Or _
            udtSetting.intTGVer = cintVersionTG300C Or _
            udtSetting.intTGVer = cintVersionTG301C Or _
            udtSetting.intTGVer = cintVersionTG300P Then
            'GAS(GASコマンド発行)
            strReply = SendCommandSingle(intNo, "GAS")
            ' GAS goes to every model except TG100, TG101, CCTG100S and CCTG200. Three or four
            ' tokens are accepted, and N2, AR, H2 and USR map to bytGas 0, 1, 2 and 5; another gas
            ' name leaves 0 and the bit set.
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 2 Or UBound(strSplit) = 3 Then             'v1.00
                    '返事の桁数が十分にある
                    '先頭が"GAS"？
                    If UCase(strSplit(0)) = "GAS" Then
                        '2個目の情報
                        Select Case UCase(strSplit(1))
                            Case "N2"
                                udtSetting.bytGas = 0
                                intflg = intflg And Not intFlgBase
                            Case "AR"
                                udtSetting.bytGas = 1
                                intflg = intflg And Not intFlgBase
                            Case "H2"
                                udtSetting.bytGas = 2
                                intflg = intflg And Not intFlgBase
                            Case "USR"
                                udtSetting.bytGas = 5
                                intflg = intflg And Not intFlgBase
                        End Select
                    Else

                    End If
                End If
            Else
                ' An empty GAS reply stops the read here, before the ion and Pirani user values
                ' can be asked for.
                GoTo SET_END
            End If

        End If

        ' In the test below, the Or chain is wrapped in parentheses, so every listed version needs
        ' USR, as in the PI test further down.
        intFlgBase = intFlgBase * 2

        '*************************************************************
        'LIらしい
        '*************************************************************
        If (udtSetting.intTGVer = cintVersionTG102S Or _
 udtSetting.intTGVer = cintVersionTG102C Or _
 udtSetting.intTGVer = cintVersionTG200C Or _
 udtSetting.intTGVer = cintVersionTG200 Or _
 udtSetting.intTGVer = cintVersionTG201C Or _
 udtSetting.intTGVer = cintVersionTG300C Or _
 udtSetting.intTGVer = cintVersionTG301C) And _
 udtSetting.bytGas = 5 Then

            'GAS(GASコマンド発行)
            strReply = SendCommandSingle(intNo, "GAS IUSR")
            ' GAS IUSR is sent only when the GAS block just stored 5, so a failed GAS parse also
            ' skips it. The reply needs three tokens led by GAS with a numeric third token, which
            ' becomes dblIon; otherwise dblIon stays 1 and the bit stays set.
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 2 Then
                    '返事の桁数が十分にある
                    '先頭が"GAS"？
                    If UCase(strSplit(0)) = "GAS" Then
                        '2個目の情報
                        If IsNumeric(strSplit(2)) Then
                            udtSetting.dblIon = strSplit(2)
                            intflg = intflg And Not intFlgBase

                        End If

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        intFlgBase = intFlgBase * 2

        '*************************************************************
        'PIらしい
        '*************************************************************
        If (udtSetting.intTGVer = cintVersionTG102C Or _
 udtSetting.intTGVer = cintVersionTG200C Or _
 udtSetting.intTGVer = cintVersionTG200P Or _
 udtSetting.intTGVer = cintVersionTG201C Or _
 udtSetting.intTGVer = cintVersionTG201P Or _
 udtSetting.intTGVer = cintVersionTG300C Or _
 udtSetting.intTGVer = cintVersionTG301C Or _
 udtSetting.intTGVer = cintVersionTG300P) And _
 udtSetting.bytGas = 5 Then

            'GAS(GASコマンド発行)
            strReply = SendCommandSingle(intNo, "GAS PUSR")
            ' Same parse as GAS IUSR, storing into dblPirani; this model list includes the P
            ' models and leaves out TG102S and TG200, so those two never send it.
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 2 Then
                    '返事の桁数が十分にある
                    '先頭が"GAS"？
                    If UCase(strSplit(0)) = "GAS" Then
                        '2個目の情報
                        If IsNumeric(strSplit(2)) Then
                            udtSetting.dblPirani = strSplit(2)
                            intflg = intflg And Not intFlgBase

                        End If

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        intFlgBase = intFlgBase * 2

        '=====================
        '*************************************************************
        'DeviceName取得(DVNコマンド発行)
        If udtSetting.intTGVer = cintVersionCCTG200 Or _
 udtSetting.intTGVer = cintVersionTG301C Then
            ' CCTG200 and TG301C skip the device-name query, so strName stays empty; the doubling
            ' at SET_PARAM6 still runs, keeping later bit positions the same.
            GoTo SET_PARAM6
        End If
        strReply = SendCommandSingle(intNo, "DVN")
        intflg = intflg Or intFlgBase

        strSplit = Split(strReply, " ")
        If Len(strReply) > 0 Then
            '返事が有る
            '1の場合v1.00.6で最後の桁数が取得できない対応
            If UBound(strSplit) >= 1 Then
                '返事の桁数が十分にある
                '先頭が"DVN"？
                If UCase(strSplit(0)) = "DVN" Then
                    ' Two or more tokens are accepted so a name with spaces can be rebuilt by
                    ' joining tokens from the second onward with single spaces; because Split
                    ' keeps empty tokens, repeated spaces come back unchanged. "DVN Line A" gives
                    ' "Line A". A second token of ERROR leaves strName empty and the bit set.
                    If UCase(strSplit(1)) <> "ERROR" Then
                        'v1.00.6出荷以前はName Commandがない
                        '2個目の情報
                        udtSetting.strName = strSplit(1)
                        For intTemp = 2 To UBound(strSplit)
                            udtSetting.strName = udtSetting.strName & " " & strSplit(intTemp)
                        Next intTemp
                        ' The "NO NAME" placeholder, in any case, is stored as an empty string but
                        ' still counts as parsed.
                        If UCase(udtSetting.strName) = "NO NAME" Then
                            udtSetting.strName = ""

                        End If
                        intflg = intflg And Not intFlgBase
                    End If

                Else

                End If
            End If

        Else
            GoTo SET_END
        End If

SET_PARAM6:

        intFlgBase = intFlgBase * 2

        '=====================
        'Emission(AEMコマンド発行)
        If udtSetting.intTGVer = cintVersionTG102C Or _
udtSetting.intTGVer = cintVersionTG200C Or _
udtSetting.intTGVer = cintVersionTG201C Or _
udtSetting.intTGVer = cintVersionTG300C Or _
udtSetting.intTGVer = cintVersionTG301C Then
            ' C models default to 1 before AEM, so an unmatched reply reports 1. OFF and ON are
            ' matched case-sensitively, since strSplit(1) is not upper-cased here.
            udtSetting.shtEmission = 1
            strReply = SendCommandSingle(intNo, "AEM")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"AEM"？
                    If UCase(strSplit(0)) = "AEM" Then
                        '2個目の情報
                        Select Case strSplit(1)
                            Case "OFF"
                                udtSetting.shtEmission = 0
                                intflg = intflg And Not intFlgBase
                            Case "ON"
                                udtSetting.shtEmission = 1
                                intflg = intflg And Not intFlgBase

                        End Select
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        ElseIf udtSetting.intTGVer = cintVersionTG100 Or _
 udtSetting.intTGVer = cintVersionTG101 Or _
 udtSetting.intTGVer = cintVersionTG102S Or _
 udtSetting.intTGVer = cintVersionTG200 Then
            ' TG102S defaults to 0 before EMI, while TG100, TG101 and TG200 keep 50. EMI values
            ' are matched case-sensitively, and AUTO is stored as 0, the same value as the TG102S
            ' default.
            If udtSetting.intTGVer = cintVersionTG102S Then
                udtSetting.shtEmission = 0
            End If
            strReply = SendCommandSingle(intNo, "EMI")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"EMI"？
                    If UCase(strSplit(0)) = "EMI" Then
                        '2個目の情報
                        Select Case strSplit(1)
                            Case "50"
                                udtSetting.shtEmission = 50
                                intflg = intflg And Not intFlgBase
                            Case "1000"
                                udtSetting.shtEmission = 1000
                                intflg = intflg And Not intFlgBase

                            Case "28"
                                udtSetting.shtEmission = 28
                                intflg = intflg And Not intFlgBase
                            Case "5000"
                                udtSetting.shtEmission = 5000
                                intflg = intflg And Not intFlgBase
                            Case "42"
                                udtSetting.shtEmission = 42
                                intflg = intflg And Not intFlgBase
                            Case "2500"
                                udtSetting.shtEmission = 2500
                                intflg = intflg And Not intFlgBase

                            Case "AUTO"
                                udtSetting.shtEmission = 0
                                intflg = intflg And Not intFlgBase

                        End Select
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If

        End If

SET_PARAM7:

        intFlgBase = intFlgBase * 2


        '*************************************************************
        'OUT(OUTコマンド発行)
        If udtSetting.intTGVer = cintVersionTG100 Then            'v1.00 update
            ' OUT has no model condition; only TG100 changes the default first, so its fallback
            ' differs from the others.
            udtSetting.bytAnalog = 0
        End If
        strReply = SendCommandSingle(intNo, "OUT")
        intflg = intflg Or intFlgBase

        strSplit = Split(strReply, " ")


        ' OUT needs two or more tokens; the mode may be a word or its digit, and both forms map to
        ' bytAnalog 0 to 4.
        If Len(strReply) > 0 Then
            '返事が有る
            If UBound(strSplit) >= 1 Then
                '返事の桁数が十分にある
                '先頭が"OUT"？
                If UCase(strSplit(0)) = "OUT" Then
                    '2個目の情報
                    Select Case UCase(strSplit(1))
                        Case "MAN", "0"
                            udtSetting.bytAnalog = 0
                            intflg = intflg And Not intFlgBase
                        Case "EXP", "1"
                            udtSetting.bytAnalog = 1
                            intflg = intflg And Not intFlgBase
                        Case "LOG", "2"
                            udtSetting.bytAnalog = 2
                            intflg = intflg And Not intFlgBase
                        Case "LIN", "3"
                            udtSetting.bytAnalog = 3
                            intflg = intflg And Not intFlgBase
                        Case "NON", "4"
                            udtSetting.bytAnalog = 4
                            intflg = intflg And Not intFlgBase
                    End Select

                    ' CCTG200 also reads a second output from the third token into bytAnalog2. A
                    ' match in either Select clears the shared bit, so one recognized output is
                    ' enough for OUT to count as parsed.
                    If udtSetting.intTGVer = cintVersionCCTG200 Then '2009021
                        Select Case UCase(strSplit(2))
                            Case "MAN", "0"
                                udtSetting.bytAnalog2 = 0
                                intflg = intflg And Not intFlgBase
                            Case "EXP", "1"
                                udtSetting.bytAnalog2 = 1
                                intflg = intflg And Not intFlgBase
                            Case "LOG", "2"
                                udtSetting.bytAnalog2 = 2
                                intflg = intflg And Not intFlgBase
                            Case "LIN", "3"
                                udtSetting.bytAnalog2 = 3
                                intflg = intflg And Not intFlgBase
                            Case "NON", "4"
                                udtSetting.bytAnalog2 = 4
                                intflg = intflg And Not intFlgBase
                        End Select
                    End If

                Else

                End If
            End If

        Else
            GoTo SET_END
        End If

        intFlgBase = intFlgBase * 2
        ' AGL goes only to TG100 and TG101 and accepts 0, 90, 180 or 270; all other models keep
        ' shtDispAngle at 0.
        If udtSetting.intTGVer = cintVersionTG100 Or _
 udtSetting.intTGVer = cintVersionTG101 Then           'v1.01

            '*************************************************************
            'AGL(AGLコマンド発行)
            strReply = SendCommandSingle(intNo, "AGL")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"AGL"？
                    If UCase(strSplit(0)) = "AGL" Then
                        '2個目の情報
                        Select Case strSplit(1)
                            Case "0"
                                udtSetting.shtDispAngle = 0
                                intflg = intflg And Not intFlgBase
                            Case "90"
                                udtSetting.shtDispAngle = 90
                                intflg = intflg And Not intFlgBase
                            Case "180"
                                udtSetting.shtDispAngle = 180
                                intflg = intflg And Not intFlgBase
                            Case "270"
                                udtSetting.shtDispAngle = 270
                                intflg = intflg And Not intFlgBase
                        End Select

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        intFlgBase = intFlgBase * 2
        ' shtLog is reset to 0 here, so any value it held is dropped before the ITV or APN block
        ' can fill it.
        udtSetting.shtLog = 0

        '*************************************************************
        'V1.01より上のバージョンはここを通過
        '*************************************************************

        '*************************************************************
        'ITV(ITVコマンド発行)
        If udtSetting.intTGVer = cintVersionTG100 Then           'v1.01
            ' ITV (TG100) and APN (TG101) both store their numeric second token in shtLog and
            ' share one bit, because no doubling separates them; at most one of the two runs for a
            ' given model.
            intflg = intflg Or intFlgBase
            strReply = SendCommandSingle(intNo, "ITV")

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"ITV"？
                    If UCase(strSplit(0)) = "ITV" Then
                        '2個目の情報
                        If IsNumeric(strSplit(1)) Then
                            udtSetting.shtLog = strSplit(1)
                            intflg = intflg And Not intFlgBase
                        End If

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If

        End If


        '*************************************************************
        If udtSetting.intTGVer = cintVersionTG101 Then           'v1.01
            '*************************************************************
            'APN(APNコマンド発行)
            intflg = intflg Or intFlgBase
            strReply = SendCommandSingle(intNo, "APN")

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"APN"？
                    If UCase(strSplit(0)) = "APN" Then
                        '2個目の情報
                        If IsNumeric(strSplit(1)) Then
                            udtSetting.shtLog = strSplit(1)
                            intflg = intflg And Not intFlgBase
                        End If

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        intFlgBase = intFlgBase * 2

        '*************************************************************
        'STY(STYコマンド発行)
        If udtSetting.intTGVer = cintVersionTG102C Or _
 udtSetting.intTGVer = cintVersionTG200C Or _
 udtSetting.intTGVer = cintVersionTG201C Or _
 udtSetting.intTGVer = cintVersionTG300C Or _
 udtSetting.intTGVer = cintVersionTG301C Then
            ' STY goes only to C models; COMBI gives bytSensor 0 and SINGLE gives 1, and other
            ' models keep 0.
            strReply = SendCommandSingle(intNo, "STY")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"STY"？
                    If UCase(strSplit(0)) = "STY" Then
                        '2個目の情報
                        Select Case UCase(strSplit(1))
                            Case "COMBI"
                                udtSetting.bytSensor = 0
                                intflg = intflg And Not intFlgBase
                            Case "SINGLE"
                                udtSetting.bytSensor = 1
                                intflg = intflg And Not intFlgBase
                        End Select
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If
        intFlgBase = intFlgBase * 2

        '*************************************************************
        'COMB(COMBコマンド発行)
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            ' COMB needs exactly three tokens, with both states written as a digit plus a word in
            ' parentheses, such as "1(ON)" and "0(LIN)". A match in either Select clears the bit.
            strReply = SendCommandSingle(intNo, "COMB")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 2 Then
                    '返事の桁数が十分にある
                    '先頭が"COMB"？
                    If UCase(strSplit(0)) = "COMB" Then
                        '2個目の情報
                        Select Case UCase(strSplit(1))
                            Case "0(OFF)"
                                udtSetting.bytCombination = 0
                                intflg = intflg And Not intFlgBase
                            Case "1(ON)"
                                udtSetting.bytCombination = 1
                                intflg = intflg And Not intFlgBase
                        End Select
                        Select Case UCase(strSplit(2))
                            Case "0(LIN)"
                                udtSetting.bytCombinationType = 0
                                intflg = intflg And Not intFlgBase
                            Case "1(LOG)"
                                udtSetting.bytCombinationType = 1
                                intflg = intflg And Not intFlgBase
                        End Select
                    Else

                    End If
                End If

            Else
                GoTo SET_END
            End If

        End If
        intFlgBase = intFlgBase * 2

        If udtSetting.intTGVer = cintVersionCCTG200 Then
            '*************************************************************
            'config 81(config 81コマンド発行)
            strTemp2 = SendCommandTriple(intNo, "config 81", 3)

            ' config 81, 82 and 83 each ask SendCommandTriple for three lines and share one bit;
            ' each sets it again before parsing, so the final bit reflects config 83 alone. An NG:
            ' first token on the first line keeps the default; otherwise the first token of the
            ' third line is converted to Double.
            intflg = intflg Or intFlgBase
            strSplit = Split(strTemp2(0), " ")
            If Len(strTemp2(0)) > 0 Then
                '返事が有る
                '1個目が"NG:"でない
                If UCase(strSplit(0)) <> "NG:" Then
                    '3個目にある
                    strSplit = Split(strTemp2(2), " ")
                    udtSetting.dblCombiLinFullscale = strSplit(0)
                    intflg = intflg And Not intFlgBase
                End If
            Else
                ' An empty first line from any of the three config queries stops the read with
                ' this bit set.
                GoTo SET_END
            End If

            '*************************************************************
            'config 82(config 82コマンド発行)
            strTemp2 = SendCommandTriple(intNo, "config 82", 3)
            intflg = intflg Or intFlgBase
            strSplit = Split(strTemp2(0), " ")
            If Len(strTemp2(0)) > 0 Then
                '返事が有る
                '1個目が"NG:"でない
                If UCase(strSplit(0)) <> "NG:" Then
                    '3個目にある
                    strSplit = Split(strTemp2(2), " ")
                    udtSetting.dblCombiLogParameter = strSplit(0)
                    intflg = intflg And Not intFlgBase
                End If
            Else
                GoTo SET_END
            End If

            '*************************************************************
            'config 83(config 83コマンド発行)
            strTemp2 = SendCommandTriple(intNo, "config 83", 3)
            intflg = intflg Or intFlgBase
            strSplit = Split(strTemp2(0), " ")
            If Len(strTemp2(0)) > 0 Then
                '返事が有る
                '1個目が"NG:"でない
                If UCase(strSplit(0)) <> "NG:" Then
                    '3個目にある
                    strSplit = Split(strTemp2(2), " ")
                    udtSetting.dblCombiLogmultiplier = strSplit(0)
                    intflg = intflg And Not intFlgBase
                End If
            Else
                GoTo SET_END
            End If
        End If
        intFlgBase = intFlgBase * 2

        '*************************************************************
        'PRN TEMP(PRN TEMPコマンド発行)
        If udtSetting.intTGVer = cintVersionTG102C Or _
 udtSetting.intTGVer = cintVersionTG200C Or _
 udtSetting.intTGVer = cintVersionTG200P Or _
 udtSetting.intTGVer = cintVersionTG201P Or _
 udtSetting.intTGVer = cintVersionTG201C Or _
 udtSetting.intTGVer = cintVersionTG300C Or _
 udtSetting.intTGVer = cintVersionTG300P Then

            ' The temperature adjustment may come as four tokens, joined like the set points
            ' ("1.5" and "E-01" give "1.5E-01", stored as 0.15), or as three tokens with the value
            ' in the third. Both paths need IsNumeric to pass before the bit is cleared.
            strReply = SendCommandSingle(intNo, "PRN TEMP")
            intflg = intflg Or intFlgBase
            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 3 Then
                    '返事の桁数が十分にある
                    '先頭が"PRN"？
                    If UCase(strSplit(0)) = "PRN" Then
                        '3と4個目の情報
                        If IsNumeric(strSplit(2) & strSplit(3)) Then
                            udtSetting.dblTempSensorAdjust = strSplit(2) & strSplit(3)
                            intflg = intflg And Not intFlgBase
                        Else
                        End If
                    Else

                    End If
                ElseIf UBound(strSplit) = 2 Then
                    '3個目の情報
                    If UCase(strSplit(0)) = "PRN" Then
                        '3個目の情報
                        If IsNumeric(strSplit(2)) Then
                            udtSetting.dblTempSensorAdjust = strSplit(2)
                            intflg = intflg And Not intFlgBase
                        Else
                        End If
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If

        ElseIf udtSetting.intTGVer = cintVersionTG301C Then

            ' TG301C reads the same field through config 21 with two lines: the first line screens
            ' out NG:, and the first token of the second line is the value.
            strTemp2 = SendCommandTriple(intNo, "config 21", 2)
            intflg = intflg Or intFlgBase
            strSplit = Split(strTemp2(0), " ")
            If Len(strTemp2(0)) > 0 Then
                '返事が有る
                '1個目が"NG:"でない
                If UCase(strSplit(0)) <> "NG:" Then
                    '2個目にある
                    strSplit = Split(strTemp2(1), " ")
                    udtSetting.dblTempSensorAdjust = strSplit(0)
                    intflg = intflg And Not intFlgBase
                End If
            Else
                GoTo SET_END
            End If
        End If

SET_PARAM9:

        intFlgBase = intFlgBase * 2


        '*************************************************************
        'PRN FULL(PRN FULLコマンド発行)
        If udtSetting.intTGVer = cintVersionTG102C Or _
 udtSetting.intTGVer = cintVersionTG200C Or _
 udtSetting.intTGVer = cintVersionTG200P Or _
 udtSetting.intTGVer = cintVersionTG201P Or _
 udtSetting.intTGVer = cintVersionTG201C Or _
 udtSetting.intTGVer = cintVersionTG300C Or _
 udtSetting.intTGVer = cintVersionTG300P Then

            ' PRN FULL accepts only three tokens with the value third; a four-token reply is left
            ' unparsed with the bit set.
            strReply = SendCommandSingle(intNo, "PRN FULL")
            intflg = intflg Or intFlgBase
            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 2 Then
                    '返事の桁数が十分にある
                    '先頭が"PRN"？
                    If UCase(strSplit(0)) = "PRN" Then
                        '3個目の情報
                        If IsNumeric(strSplit(2)) Then
                            udtSetting.dblFullScaleAdjust = strSplit(2)
                            intflg = intflg And Not intFlgBase

                        End If
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        ElseIf udtSetting.intTGVer = cintVersionTG301C Then

            strTemp2 = SendCommandTriple(intNo, "config 27", 2)
            intflg = intflg Or intFlgBase
            ' NG: is tested on the first line, and the value is the first token of the second line.
            strSplit = Split(strTemp2(0), " ")
            If Len(strTemp2(0)) > 0 Then
                '返事が有る
                '1個目が"NG:"でない
                If UCase(strSplit(0)) <> "NG:" Then
                    '2個目にある
                    strSplit = Split(strTemp2(1), " ")
                    udtSetting.dblFullScaleAdjust = strSplit(0)
                    intflg = intflg And Not intFlgBase
                End If
            Else
                GoTo SET_END
            End If

        End If

SET_PARAM10:

        intFlgBase = intFlgBase * 2

        '*************************************************************
        'PRN ZERO(PRN ZEROコマンド発行)
        If udtSetting.intTGVer = cintVersionTG102C Or _
 udtSetting.intTGVer = cintVersionTG200C Or _
 udtSetting.intTGVer = cintVersionTG200P Or _
 udtSetting.intTGVer = cintVersionTG201P Or _
 udtSetting.intTGVer = cintVersionTG201C Or _
 udtSetting.intTGVer = cintVersionTG300C Or _
 udtSetting.intTGVer = cintVersionTG300P Then

            ' PRN ZERO accepts only four tokens, joined the same way as in PRN TEMP; a three-token
            ' reply is left unparsed with the bit set.
            strReply = SendCommandSingle(intNo, "PRN ZERO")
            intflg = intflg Or intFlgBase
            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 3 Then
                    '返事の桁数が十分にある
                    '先頭が"PRN"？
                    If UCase(strSplit(0)) = "PRN" Then
                        '3個目の情報
                        If IsNumeric(strSplit(2) & strSplit(3)) Then
                            udtSetting.dblZeroOffsetAdjust = strSplit(2) & strSplit(3)
                            intflg = intflg And Not intFlgBase
                        Else


                        End If
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        ElseIf udtSetting.intTGVer = cintVersionTG301C Then

            ' TG301C reads the zero offset through config 26, parsed like config 21 and config 27
            ' above.
            strTemp2 = SendCommandTriple(intNo, "config 26", 2)
            intflg = intflg Or intFlgBase
            strSplit = Split(strTemp2(0), " ")
            If Len(strTemp2(0)) > 0 Then
                '返事が有る
                '1個目が"NG:"でない
                If UCase(strSplit(0)) <> "NG:" Then
                    '2個目にある
                    strSplit = Split(strTemp2(1), " ")
                    udtSetting.dblZeroOffsetAdjust = strSplit(0)
                    intflg = intflg And Not intFlgBase
                End If
            Else
                GoTo SET_END
            End If
        End If
' No doubling happens before ECT, so ECT shares the PRN ZERO bit. For the models that send both
' commands, the bit ends up showing the ECT result only.
SET_PARAM11:
        '===================
        '*************************************************************
        'ECT(ECTコマンド発行)
        If udtSetting.intTGVer = cintVersionTG200C Or _
                      udtSetting.intTGVer = cintVersionCCTG100S Or _
                      udtSetting.intTGVer = cintVersionTG301C Or _
                      udtSetting.intTGVer = cintVersionTG200P Or _
 udtSetting.intTGVer = cintVersionTG200 Or _
 udtSetting.intTGVer = cintVersionTG201P Or _
 udtSetting.intTGVer = cintVersionTG201C Or _
 udtSetting.intTGVer = cintVersionTG300C Or _
 udtSetting.intTGVer = cintVersionTG300P Then
            ' NOR and EXT set bytMeasureControl to 0 and 1. This field gets no default at the top,
            ' so it keeps whatever the caller's structure held when ECT is skipped or unmatched.
            strReply = SendCommandSingle(intNo, "ECT")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"ECT"？
                    If UCase(strSplit(0)) = "ECT" Then
                        '2個目の情報
                        Select Case UCase(strSplit(1))
                            Case "NOR"
                                udtSetting.bytMeasureControl = &H0
                                intflg = intflg And Not intFlgBase
                            Case "EXT"
                                udtSetting.bytMeasureControl = &H1
                                intflg = intflg And Not intFlgBase
                        End Select
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        intFlgBase = intFlgBase * 2

        '*************************************************************
        'AVE(AVEコマンド発行)
        If udtSetting.intTGVer = cintVersionTG200C Or _
                      udtSetting.intTGVer = cintVersionCCTG100S Or _
                      udtSetting.intTGVer = cintVersionTG200P Or _
 udtSetting.intTGVer = cintVersionTG200 Or _
 udtSetting.intTGVer = cintVersionTG102C Or _
 udtSetting.intTGVer = cintVersionTG102S Or _
 udtSetting.intTGVer = cintVersionTG201P Or _
 udtSetting.intTGVer = cintVersionTG201C Or _
 udtSetting.intTGVer = cintVersionTG300C Or _
 udtSetting.intTGVer = cintVersionTG301C Or _
 udtSetting.intTGVer = cintVersionTG300P Then
            ' AVE needs three tokens led by AVE; the second names the mode, and FASTEST, FAST,
            ' NORMAL, SLOW and USR map to 0 to 4. bytAverageNumberIndex also has no default at the
            ' top.
            strReply = SendCommandSingle(intNo, "AVE")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 2 Then
                    '返事の桁数が十分にある
                    '先頭が"AVE"？
                    If UCase(strSplit(0)) = "AVE" Then
                        '2個目の情報
                        Select Case UCase(strSplit(1))
                            Case "FASTEST"
                                udtSetting.bytAverageNumberIndex = 0
                                intflg = intflg And Not intFlgBase
                            Case "FAST"
                                udtSetting.bytAverageNumberIndex = 1
                                intflg = intflg And Not intFlgBase
                            Case "NORMAL"
                                udtSetting.bytAverageNumberIndex = 2
                                intflg = intflg And Not intFlgBase
                            Case "SLOW"
                                udtSetting.bytAverageNumberIndex = 3
                                intflg = intflg And Not intFlgBase
                            Case "USR"
                                udtSetting.bytAverageNumberIndex = 4
                                intflg = intflg And Not intFlgBase
                        End Select
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        intFlgBase = intFlgBase * 2

        '*************************************************************
        'AVE USR GET(AVE USR GETコマンド発行)
        If udtSetting.intTGVer = cintVersionTG200C Or _
         udtSetting.intTGVer = cintVersionTG200P Or _
         udtSetting.intTGVer = cintVersionTG200 Or _
         udtSetting.intTGVer = cintVersionTG201P Or _
         udtSetting.intTGVer = cintVersionTG201C Or _
         udtSetting.intTGVer = cintVersionTG300C Or _
         udtSetting.intTGVer = cintVersionTG301C Or _
         udtSetting.intTGVer = cintVersionTG300P Then

            ' The third token is converted to shtAverageNumberUser only when the second token is
            ' USR; there is no IsNumeric check, and the field keeps the caller's value when
            ' skipped.
            strReply = SendCommandSingle(intNo, "AVE USR GET")
            intflg = intflg Or intFlgBase
            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 2 Then
                    '返事の桁数が十分にある
                    '先頭が"AVE"？
                    If UCase(strSplit(0)) = "AVE" Then
                        '2個目の情報
                        Select Case UCase(strSplit(1))
                            Case "USR"
                                udtSetting.shtAverageNumberUser = strSplit(2)
                                intflg = intflg And Not intFlgBase

                        End Select
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If


        ' This is the last doubling before the end. BPS and every block after it (OFC, SNS FIL1,
        ' SNS FIL2, SNS, SP1 and SP2 SET FIL, DCT, EXO, EXOL, MSS) use this one bit, and each sets
        ' it again, so the returned bit reflects only the last of those blocks that ran for the
        ' model.
        intFlgBase = intFlgBase * 2


        '*************************************************************
        'BPS(BPSコマンド発行)
        If udtSetting.intTGVer = cintVersionTG201C Or _
                      udtSetting.intTGVer = cintVersionTG201P Or _
udtSetting.intTGVer = cintVersionTG300C Or _
udtSetting.intTGVer = cintVersionTG301C Or _
udtSetting.intTGVer = cintVersionTG300P Then
            ' Only 38400, 19200 and 9600 are recognized; another rate leaves intBaudRate unchanged
            ' and the bit set.
            strReply = SendCommandSingle(intNo, "BPS")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"BPS"？
                    If UCase(strSplit(0)) = "BPS" Then
                        '2個目の情報
                        Select Case UCase(strSplit(1))
                            Case "38400"
                                udtSetting.intBaudRate = 38400
                                intflg = intflg And Not intFlgBase
                            Case "19200"
                                udtSetting.intBaudRate = 19200
                                intflg = intflg And Not intFlgBase
                            Case "9600"
                                udtSetting.intBaudRate = 9600
                                intflg = intflg And Not intFlgBase

                        End Select
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If


        '*************************************************************
        'OFC(OFCコマンド発行)
        If udtSetting.intTGVer = cintVersionTG201C Or _
                      udtSetting.intTGVer = cintVersionTG300C Then
            ' OFC (TG201C, TG300C) needs seventeen tokens. The third token names the entry to look
            ' for; tokens 4 to 8 are scanned for the same text, and the token after the match is
            ' the value, divided by 10 when the next one is "E-03". If tokens 2 and 6 are "X",
            ' token 7 is "35" and token 8 is "E-03", the value is 3.5.
            strReply = SendCommandSingle(intNo, "OFC")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 16 Then
                    '返事の桁数が十分にある
                    '先頭が"OFC"？
                    If UCase(strSplit(0)) = "OFC" Then
                        '2個目の情報
                        strTemp = strSplit(2)
                        sngTemp = 0
                        For intTemp = 4 To 8
                            If strTemp = strSplit(intTemp) Then
                                '同じた
                                sngTemp = strSplit(intTemp + 1)
                                If strSplit(intTemp + 2) = "E-03" Then
                                    sngTemp = sngTemp / 10
                                End If
                                Exit For

                            End If
                        Next intTemp
                        ' A result of 0, which also means no match, leaves dblUserSensitivity at 1
                        ' and the bit set.
                        If sngTemp <> 0 Then
                            udtSetting.dblUserSensitivity = sngTemp
                            intflg = intflg And Not intFlgBase

                        End If

                        ' Tokens 10 to 15 are scanned the same way for the factory value, with
                        ' bounds checks; index 16 is never matched because intTemp must be below
                        ' UBound. This value never touches intflg, so only the user value decides
                        ' the bit.
                        sngTemp = 0
                        For intTemp = 10 To 16
                            If intTemp < UBound(strSplit) AndAlso strTemp = strSplit(intTemp) Then
                                '同じた
                                sngTemp = strSplit(intTemp + 1)
                                If intTemp + 2 <= UBound(strSplit) AndAlso strSplit(intTemp + 2) = "E-03" Then
                                    sngTemp = sngTemp / 10
                                End If
                                Exit For

                            End If
                        Next intTemp
                        If sngTemp <> 0 Then
                            udtSetting.dblFactrySensitivity = sngTemp

                        End If
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If


        ' -1 remains when SNS FIL1 is not sent, which is every model except TG200, or when its
        ' reply does not parse.
        udtSetting.dblUserSensitivityFil1 = -1

        '*************************************************************
        'SNS FIL1(SNS FIL1コマンド発行)
        If udtSetting.intTGVer = cintVersionTG200 Then
            ' TG200 expects four tokens, SNS then FIL.1, with the mantissa third and the exponent
            ' fourth. Only "E-03" changes the value, dividing by 10: "SNS FIL.1 25 E-03" stores
            ' 2.5, while any other fourth token leaves the plain third token.
            strReply = SendCommandSingle(intNo, "SNS FIL1")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 3 Then
                    '返事の桁数が十分にある
                    '先頭が"SNS"で2個目の情報"FIL.1"？
                    If UCase(strSplit(0)) = "SNS" And UCase(strSplit(1)) = "FIL.1" Then
                        '3個目の情報
                        dblTemp = 0
                        dblTemp = strSplit(2)
                        If strSplit(3) = "E-03" Then
                            dblTemp = dblTemp / 10
                        End If
                        udtSetting.dblUserSensitivityFil1 = dblTemp
                        intflg = intflg And Not intFlgBase

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        udtSetting.dblUserSensitivityFil2 = -1

        '*************************************************************
        'SNS FIL2(SNS FIL2コマンド発行)
        If udtSetting.intTGVer = cintVersionTG200 Then
            ' Same parse for the second filament, storing into dblUserSensitivityFil2 with -1 kept
            ' on skip or failure.
            strReply = SendCommandSingle(intNo, "SNS FIL2")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 3 Then
                    '返事の桁数が十分にある
                    '先頭が"SNS"で2個目の情報"FIL.2"？
                    If UCase(strSplit(0)) = "SNS" And UCase(strSplit(1)) = "FIL.2" Then
                        '3個目の情報
                        sngTemp = 0
                        sngTemp = strSplit(2)
                        If strSplit(3) = "E-03" Then
                            sngTemp = sngTemp / 10
                        End If
                        udtSetting.dblUserSensitivityFil2 = sngTemp
                        intflg = intflg And Not intFlgBase

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If
        '*************************************************************
        'SNS(SNSコマンド発行)
        If udtSetting.intTGVer = cintVersionCCTG200 Or _
        udtSetting.intTGVer = cintVersionTG301C Then
            ' CCTG200 and TG301C report one value in the second token, multiplied by 100 before
            ' storing: "SNS 0.35" stores 35. For TG301C this overwrites dblUserSensitivity, which
            ' OFC never sets for that model.
            strReply = SendCommandSingle(intNo, "SNS")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"SNS"？
                    If UCase(strSplit(0)) = "SNS" Then
                        '2個目の情報
                        SingleTemp = 0.0
                        SingleTemp = CDbl(strSplit(1))
                        udtSetting.dblUserSensitivity = SingleTemp * 100

                        intflg = intflg And Not intFlgBase

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        '=====================

        udtSetting.bytFilamentSP1 = 9
        '*************************************************************
        'SP1 SET FIL(SP1 SET FILコマンド発行)
        If udtSetting.intTGVer = cintVersionTG200 Then 'v1.01
            ' bytFilamentSP1 stays 9 unless TG200 answers with at least four tokens led by SP1 and
            ' FIL1BREAK. ON stores 0 and OFF stores 1, the opposite of the ON/OFF mapping used for
            ' emission and discharge trigger in this method.
            strReply = SendCommandSingle(intNo, "SP1 SET FIL")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) > 2 Then
                    '返事の桁数が十分にある
                    '先頭が"SP1"で2個目の情報"FIL1BREAK"？
                    If UCase(strSplit(0)) = "SP1" And UCase(strSplit(1)) = "FIL1BREAK" Then
                        '3個目の情報
                        Select Case UCase(strSplit(2))
                            Case "OFF"
                                udtSetting.bytFilamentSP1 = 1
                                intflg = intflg And Not intFlgBase
                            Case "ON"
                                udtSetting.bytFilamentSP1 = 0
                                intflg = intflg And Not intFlgBase

                        End Select

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        udtSetting.bytFilamentSP2 = 9
        '*************************************************************
        'SP2 SET FIL(SP2 SET FILコマンド発行)
        If udtSetting.intTGVer = cintVersionTG200 Then 'v1.01
            ' The SP2 query also checks for FIL1BREAK in the second token and uses the same
            ' inverted mapping into bytFilamentSP2, which stays 9 when skipped or unmatched.
            strReply = SendCommandSingle(intNo, "SP2 SET FIL")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) > 2 Then
                    '返事の桁数が十分にある
                    '先頭が"SP2"で2個目の情報"FIL1BREAK"？
                    If UCase(strSplit(0)) = "SP2" And _
                        UCase(strSplit(1)) = "FIL1BREAK" Then
                        '3個目の情報
                        Select Case UCase(strSplit(2))
                            Case "OFF"
                                udtSetting.bytFilamentSP2 = 1
                                intflg = intflg And Not intFlgBase
                            Case "ON"
                                udtSetting.bytFilamentSP2 = 0
                                intflg = intflg And Not intFlgBase

                        End Select

                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If
        '*************************************************************
        'Emission(DCTコマンド発行)
        If udtSetting.intTGVer = cintVersionCCTG100S Or _
                         udtSetting.intTGVer = cintVersionCCTG200 Then
            ' DCT goes to CCTG100S and CCTG200; OFF gives bytDischargeTrigger 0 and HV gives 1.
            strReply = SendCommandSingle(intNo, "DCT")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"DCT"？
                    If UCase(strSplit(0)) = "DCT" Then
                        '2個目の情報
                        Select Case UCase(strSplit(1))
                            Case "OFF"
                                udtSetting.bytDischargeTrigger = 0
                                intflg = intflg And Not intFlgBase
                            Case "HV"
                                udtSetting.bytDischargeTrigger = 1
                                intflg = intflg And Not intFlgBase
                        End Select
                    Else

                    End If
                End If

            Else
                GoTo SET_END
            End If

        End If

        '*************************************************************
        'EXO(EXOコマンド発行)
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            ' EXO needs five tokens, and the keyword is compared without UCase. A fifth token of
            ' "5" sets bytSP2Signal to 1 and anything else to 0, so any five-token EXO reply
            ' counts as parsed.
            strReply = SendCommandSingle(intNo, "EXO")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 4 Then
                    '返事の桁数が十分にある
                    '先頭が"EXO"？
                    If strSplit(0) = "EXO" Then
                        '5個目の情報
                        If strSplit(4) = "5" Then
                            udtSetting.bytSP2Signal = 1
                        Else
                            udtSetting.bytSP2Signal = 0
                        End If
                        intflg = intflg And Not intFlgBase
                    Else

                    End If
                End If

            Else
                GoTo SET_END
            End If

        End If

        '*************************************************************
        'EXOL(EXOLコマンド発行)
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            ' EXOL needs six tokens led by EXOL, matched case-sensitively; a sixth token of "1"
            ' sets bytSP2Logic to 1 and anything else to 0, and the bit is cleared either way.
            strReply = SendCommandSingle(intNo, "EXOL")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 5 Then
                    '返事の桁数が十分にある
                    '先頭が"EXOL"？
                    If strSplit(0) = "EXOL" Then
                        '6個目の情報
                        If strSplit(5) = "1" Then
                            udtSetting.bytSP2Logic = 1
                        Else
                            udtSetting.bytSP2Logic = 0
                        End If
                        intflg = intflg And Not intFlgBase
                    Else

                    End If
                End If

            Else
                GoTo SET_END
            End If

        End If

        '*************************************************************
        'MSS(MSSコマンド発行)
        If udtSetting.intTGVer = cintVersionTG301C Then
            ' MSS goes only to TG301C; MEAS gives bytMeasON 0 and VENT gives 1.
            strReply = SendCommandSingle(intNo, "MSS")
            intflg = intflg Or intFlgBase

            strSplit = Split(strReply, " ")
            If Len(strReply) > 0 Then
                '返事が有る
                If UBound(strSplit) = 1 Then
                    '返事の桁数が十分にある
                    '先頭が"MSS"？
                    If UCase(strSplit(0)) = "MSS" Then
                        '2個目の情報
                        Select Case UCase(strSplit(1))
                            Case "MEAS"
                                udtSetting.bytMeasON = &H0
                                intflg = intflg And Not intFlgBase
                            Case "VENT"
                                udtSetting.bytMeasON = &H1
                                intflg = intflg And Not intFlgBase
                        End Select
                    Else

                    End If
                End If
            Else
                GoTo SET_END
            End If
        End If

        intFlgBase = intFlgBase * 2

SET_END:
        ' Each early GoTo SET_END lands here with the bit of the query that stopped the read still
        ' set; blocks after it were never sent, so their fields keep the defaults assigned at the
        ' top or the caller's values.
        GetSettingSingle = intflg
    End Function

End Class
