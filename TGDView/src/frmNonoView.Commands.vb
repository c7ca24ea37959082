' Handles serial command traffic for up to four gauge channels and the periodic polling that feeds
' the pressure log. Only channels whose gaintGraphEnabled entry is nonzero are talked to, and each
' reply slot is indexed by channel number 0 to 3. The TGD senders route every channel through
' mamscPort(0), prefixing the channel, and the TG senders use each channel's own port. CheckUnit
' and GetPressData build on these and keep shared state in mbytLastUnit, mastrLastPress and
' maintLastStatus, which GetPressData hands to the log and the auto-save file each poll.
Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports System.Timers
Imports TGDView.modPublic

Partial Public Class frmNonoView
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends one command per enabled channel through port 0 and returns a four-slot array of
    ''' replies. Slots for disabled channels are left unassigned.
    ''' </summary>
    Private Function SendCommandAllTGD(ByVal strCommand As String) As String()
        ' Any failing call is skipped and the loop goes on, so a failed read leaves that slot
        ' holding "" or an untrimmed line.
        On Error Resume Next

        Dim astrReturn(3) As String
        Dim strSend As String
        Dim intTG As Integer

        'command send and receive
        For intTG = 0 To 3
            If gaintGraphEnabled(intTG) = 0 Then Continue For

            ' "GET" becomes "DGET n" and anything else becomes "CHn:command", where n is the
            ' 1-based channel, so channel 2 with "VER" sends "CH2:VER".
            If strCommand = "GET" Then
                strSend = "DGET " & CStr(intTG + 1)
            Else
                strSend = "CH" & CStr(intTG + 1) & ":" & strCommand
            End If
            astrReturn(intTG) = ""
            ' Clearing stale input first keeps an older reply from being read as the answer to
            ' this command.
            mamscPort(0).DiscardInBuffer()
            mamscPort(0).WriteLine(strSend)
            astrReturn(intTG) = mamscPort(0).ReadLine
            ' The second line replaces the first, so only the second reply line is kept. Unless
            ' the command is "VER", the first four characters are then cut off.
            astrReturn(intTG) = mamscPort(0).ReadLine

            'trim string
            If strCommand <> "VER" Then astrReturn(intTG) = astrReturn(intTG).Substring(4)
        Next

        Return astrReturn
    End Function
    ''' <summary>
    ''' Writes the raw command to every enabled channel's own port first and only then reads one
    ''' reply line from each. This lets the channels work on the command in parallel.
    ''' </summary>
    Private Function SendCommandAllTG(ByVal strCommand As String) As String()
        On Error Resume Next

        Dim astrReturn(3) As String
        Dim intTG As Integer

        'command send
        For intTG = 0 To 3
            If gaintGraphEnabled(intTG) = 0 Then Continue For

            astrReturn(intTG) = ""
            mamscPort(intTG).DiscardInBuffer()
            mamscPort(intTG).WriteLine(strCommand)
        Next

        'answer receive
        For intTG = 0 To 3
            If gaintGraphEnabled(intTG) = 0 Then Continue For

            astrReturn(intTG) = mamscPort(intTG).ReadLine
        Next

        Return astrReturn
    End Function
    ''' <summary>
    ''' Routes the all-channel call to the port-0 variant.
    ''' </summary>
    Private Function SendCommandAll(ByVal strCommand As String) As String()
        Return SendCommandAllTGD(strCommand)
    End Function

    ''' <summary>
    ''' Returns "" for a channel number outside 0 to 3, for a disabled channel, or when a port call
    ''' fails. Otherwise it returns the single reply line read from that channel's own port.
    ''' </summary>
    Private Function SendCommandSingleTG(ByVal intNo As Integer, ByVal strCommand As String) As String
        Dim strReturn As String = ""

        'check Arg
        If intNo < 0 Or intNo >= 4 Then Return strReturn

        'check enabled
        If gaintGraphEnabled(intNo) = 0 Then Return strReturn

        ' A failure jumps to L0 and returns whatever strReturn held at that point.
        On Error GoTo L0
        mamscPort(intNo).DiscardInBuffer()
        mamscPort(intNo).WriteLine(strCommand)
        strReturn = mamscPort(intNo).ReadLine
        ' Clearing the buffer after the read drops any extra reply lines so they do not reach the
        ' next command.
        mamscPort(intNo).DiscardInBuffer()

L0:
        Return strReturn
    End Function

    ''' <summary>
    ''' Reads three reply lines through port 0, or four when intLine is 4, for the given channel.
    ''' Slots that are not read stay "" and slot 3 stays unset unless intLine is 4.
    ''' </summary>
    Private Function SendCommandTriple(ByVal intNo As Integer, ByVal strCommand As String, ByVal intLine As Integer) As String()
        Dim astrReturn(3) As String

        'arrangement
        astrReturn(0) = ""
        astrReturn(1) = ""
        astrReturn(2) = ""
        If intLine = 4 Then astrReturn(3) = ""

        'check Arg
        If intNo < 0 Or intNo >= 4 Then Return astrReturn

        'check enabled
        If gaintGraphEnabled(intNo) = 0 Then Return astrReturn

        'convert strCommand, get ":" "DGET"
        If strCommand = "GET" Then
            ' strCommand is overwritten here, so the later "VER" comparison sees the converted
            ' text such as "CH1:VER".
            strCommand = "DGET " & CStr(intNo + 1)
        Else
            strCommand = "CH" & CStr(intNo + 1) & ":" & strCommand
        End If

        'send
        mamscPort(0).DiscardInBuffer()
        mamscPort(0).WriteLine(strCommand)

        'receive
        astrReturn(0) = mamscPort(0).ReadLine
        astrReturn(1) = mamscPort(0).ReadLine
        astrReturn(2) = mamscPort(0).ReadLine
        ' There is no error trap here, so a timeout or a reply shorter than four characters raises
        ' to the caller.
        If intLine = 4 Then astrReturn(3) = mamscPort(0).ReadLine

        'end
        mamscPort(0).DiscardInBuffer()

        'trim string
        If strCommand <> "VER" Then
            astrReturn(0) = astrReturn(0).Substring(4)
            astrReturn(1) = astrReturn(1).Substring(4)
            astrReturn(2) = astrReturn(2).Substring(4)
            If intLine = 4 Then astrReturn(3) = astrReturn(3).Substring(4)
        End If

        Return astrReturn
    End Function
    ''' <summary>
    ''' Single-channel form of the port-0 exchange. Like the all-channel version, it keeps the
    ''' second reply line and strips four characters from it.
    ''' </summary>
    Private Function SendCommandSingleTGD(ByVal intNo As Integer, ByVal strCommand As String) As String
        Dim strReturn As String = ""

        'check Arg
        If intNo < 0 Or intNo >= 4 Then Return strReturn

        'check enabled
        If gaintGraphEnabled(intNo) = 0 Then Return strReturn

        'send and receive
        On Error GoTo L0
        ' As in SendCommandTriple, the conversion replaces strCommand before the "VER" check
        ' further down.
        If strCommand = "GET" Then
            strCommand = "DGET " & CStr(intNo + 1)
        Else
            strCommand = "CH" & CStr(intNo + 1) & ":" & strCommand
        End If
        mamscPort(0).DiscardInBuffer()
        mamscPort(0).WriteLine(strCommand)
        strReturn = mamscPort(0).ReadLine
        ' If this second read fails, L0 returns the first line untrimmed. If the line is shorter
        ' than four characters, the Substring fails and the untrimmed line is returned.
        strReturn = mamscPort(0).ReadLine

        'trim string
        If strCommand <> "VER" Then strReturn = strReturn.Substring(4)

L0:
        Return strReturn
    End Function
    ''' <summary>
    ''' Routes the single-channel call to the port-0 variant.
    ''' </summary>
    Private Function SendCommandSingle(ByVal intNo As Integer, ByVal strCommand As String) As String
        Return SendCommandSingleTGD(intNo, strCommand)
    End Function

    ''' <summary>
    ''' Opens communication for the channel, sends the command, and closes it again only while
    ''' mtmrTimer is stopped. When polling is running, the port is left open for the timer.
    ''' </summary>
    Public Function PublicSendCommand(ByVal intNo As Integer, ByVal strCommand As String) As String
        Dim strReturn As String

        InitialComm(intNo)
        strReturn = SendCommandSingle(intNo, strCommand)
        If mtmrTimer.Enabled = False Then CloseComm(intNo)

        Return strReturn
    End Function

    ''' <summary>
    ''' Returns the highest intTGVer among channels whose settings load with a result of 0. Because
    ''' the search starts at cintVersionTG300C, the result is never lower than that constant.
    ''' </summary>
    Private Function GetTGVersions() As Integer
        Dim intReturn As Integer
        Dim udtSetting As New Settings
        Dim intNo As Integer

        intReturn = cintVersionTG300C
        For intNo = 0 To 3
            If GetSettingSingle(intNo, udtSetting, True) <> 0 Then Continue For
            If intReturn < udtSetting.intTGVer Then
                intReturn = udtSetting.intTGVer
            End If
        Next
        udtSetting = Nothing

        Return intReturn
    End Function
    ''' <summary>
    ''' Queries "PRS UNIT" on each enabled channel and checks that all of them agree. A malformed or
    ''' unknown reply returns that channel's 1-based number straight away, possibly leaving
    ''' mbytLastUnit at &amp;HFF.
    ''' </summary>
    Private Function CheckUnit() As Integer
        Dim astrReturn(3) As String
        Dim astrSplit() As String
        Dim intNo As Integer
        Dim bytLastUnit As Byte
        Dim intOrgVersions As Integer

        intOrgVersions = mintVersion
        mintVersion = GetTGVersions()
        ' When the highest version changes, the current unit is applied again with the new
        ' version.
        If intOrgVersions <> mintVersion Then
            SetPressUnits(mbytLastUnit, 0, mintVersion)
        End If

        bytLastUnit = mbytLastUnit
        ' &HFF marks that no channel has reported a unit yet in this pass. bytLastUnit keeps the
        ' previous value for comparison.
        mbytLastUnit = &HFF

        'get unit
        For intNo = 0 To 3
            If gaintGraphEnabled(intNo) = 0 Then Continue For

            InitialComm(intNo)
            astrReturn(intNo) = SendCommandSingle(intNo, "PRS UNIT")
            If mtmrTimer.Enabled = False Then CloseComm(intNo)

            astrSplit = Split(astrReturn(intNo), " ")
            ' A reply must split into exactly two words, such as "PRS TORR"; anything else is
            ' treated as a failure of this channel.
            If UBound(astrSplit) <> 1 Then
                Return intNo + 1
            End If

            Select Case UCase(astrSplit(1))
                Case "PA"
                    ' The first channel to report a unit fixes it (0 Pa, 1 Torr, 2 mbar) and
                    ' applies it only if it differs from the previous pass.
                    If mbytLastUnit = &HFF Then
                        mbytLastUnit = 0
                        If bytLastUnit <> mbytLastUnit Then
                            SetPressUnits(mbytLastUnit, 0, mintVersion)
                        End If
                    End If
                    ' A later channel with a different unit sets &H80 to mean mixed units, which
                    ' then sticks. For example, channel 1 TORR gives 1, then channel 2 PA gives
                    ' &H80.
                    If mbytLastUnit <> 0 Then
                        mbytLastUnit = &H80
                    End If
                Case "TORR"
                    If mbytLastUnit = &HFF Then
                        mbytLastUnit = 1
                        If bytLastUnit <> mbytLastUnit Then
                            SetPressUnits(mbytLastUnit, 0, mintVersion)
                        End If
                    End If
                    If mbytLastUnit <> 1 Then
                        mbytLastUnit = &H80
                    End If
                Case "MBAR"
                    If mbytLastUnit = &HFF Then
                        mbytLastUnit = 2
                        If bytLastUnit <> mbytLastUnit Then
                            SetPressUnits(mbytLastUnit, 0, mintVersion)
                        End If
                    End If
                    If mbytLastUnit <> 2 Then
                        mbytLastUnit = &H80
                    End If

                ' A "CONNECT" reply is accepted without affecting the unit.
                Case "CONNECT"
                Case Else
                    Return intNo + 1
            End Select
        Next

        ' Returns &H80 for mixed units, &HFF when no enabled channel reported a unit, and 0 when
        ' every reporting channel agreed.
        If mbytLastUnit = &H80 Or mbytLastUnit = &HFF Then Return mbytLastUnit
        Return 0

    End Function
    ''' <summary>
    ''' Polls all channels once, updates the last pressure and status per channel, appends them to
    ''' the log, and adjusts the scroll bar. The return value is &amp;H2 when the log add succeeds,
    ''' else 0.
    ''' </summary>
    Private Function GetPressData() As Integer
        ' Any error jumps to L1, so the log add still runs. Channels not yet parsed keep their
        ' values from the previous poll.
        On Error GoTo L1

        Dim astrReturn(3) As String
        Dim astrSplit() As String

        Dim intNo As Integer
        Dim intResult As Integer
        Dim intTempResult As Integer
        Dim intStartX As Integer
        Dim intStartX_Scroll As Integer
        Static intGetCount As Integer = 1

        intResult = 0

        'get gauge stat
        astrReturn = SendCommandAll("GET")
        intGetCount += 1

        '5-7
        '0-4
        For intNo = 0 To 3
            'convert values to varibles
            astrSplit = Split(astrReturn(intNo), " ")
            ' An empty or missing reply clears the pressure and sets status -1.
            If Len(astrReturn(intNo)) > 0 Then
                If UCase(astrSplit(0)) = "GET" Then
                    ' Five words, such as "GET 1.2 E-3 TORR 1A", form a normal reading. The
                    ' pressure becomes "1.2E-3", the unit is taken from the fourth word, and the
                    ' hex status 1A becomes 26.
                    If UBound(astrSplit) > 3 Then
                        'get press
                        If UBound(astrSplit) = 4 Then
                            'no error
                            mastrLastPress(intNo) = astrSplit(1) & astrSplit(2)

                            If UCase(astrSplit(3)) = "PA" Then mbytLastUnit = 0
                            If UCase(astrSplit(3)) = "TORR" Then mbytLastUnit = 1
                            If UCase(astrSplit(3)) = "MBAR" Then mbytLastUnit = 2

                            '5-7 implementation
                            'boyaki change HELP -> FC, INIT, EMIS
                            'obiyaki change FC, INIT, EMIS, SOP -> ONOFF
                            If Integer.TryParse(astrSplit(4), Globalization.NumberStyles.HexNumber, Nothing, intTempResult) Then
                                maintLastStatus(intNo) = intTempResult
                            Else
                                maintLastStatus(intNo) = -1
                            End If
                        Else
                            'error
                            mastrLastPress(intNo) = ""
                            'boyaki change HELP -> FC, INIT, EMIS
                            'obiyaki change FC, INIT, EMIS, SOP -> ONOFF
                            maintLastStatus(intNo) = -1
                        End If
                    Else
                        '2-5/2-6 boyaki attention
                        If UCase(astrSplit(1)) = "NO" And UCase(astrSplit(2)) = "EMISSION" Then
                            ' "GET NO EMISSION xx" carries no pressure and takes its status from
                            ' the fourth word as hex.
                            mastrLastPress(intNo) = ""
                            'boyaki change HELP -> FC, INIT, EMIS
                            'obiyaki change FC, INIT, EMIS, HELP -> ONOFF
                            If Integer.TryParse(astrSplit(3), Globalization.NumberStyles.HexNumber, Nothing, intTempResult) Then
                                maintLastStatus(intNo) = intTempResult
                            Else
                                maintLastStatus(intNo) = -1
                            End If
                        ElseIf UCase(astrSplit(1)) = "STANDBY" Then
                            ' "GET STANDBY xx" takes its status from the third word as hex.
                            mastrLastPress(intNo) = ""
                            'boyaki change HELP -> FC, INIT, EMIS
                            'obiyaki change FC, INIT, EMIS, SOP -> ONOFF
                            If Integer.TryParse(astrSplit(2), Globalization.NumberStyles.HexNumber, Nothing, intTempResult) Then
                                maintLastStatus(intNo) = intTempResult
                            Else
                                maintLastStatus(intNo) = -1
                            End If
                        Else
                            '2-4
                            'boyaki change HELP -> FC, INIT, EMIS
                            'obiyaki change FC, INIT, EMIS, HELP -> ONOFF
                            mastrLastPress(intNo) = ""
                            '2-4
                            maintLastStatus(intNo) = -1
                        End If
                    End If
                Else
                    'not "GET"
                    'boyaki change HELP -> FC, INIT, EMIS
                    'obiyaki change FC, INIT, EMIS, HELP -> ONOFF
                    mastrLastPress(intNo) = ""
                    maintLastStatus(intNo) = -1
                End If
            Else
                'len(string) = 0
                'boyaki change HELP -> FC, INIT, EMIS
                'obiyaki change FC, INIT, EMIS, HELP -> ONOFF
                mastrLastPress(intNo) = ""
                maintLastStatus(intNo) = -1
            End If
        Next

L1:
        ' The start position is saved before the add, because AddPressString may advance
        ' intStartX.
        intStartX = mudtLogDatas.intStartX
        If mudtLogDatas.AddPressString(mastrLastPress, maintLastStatus, -1) Then
            'add end
            'does include unit check char
            intResult = intResult Or &H2

            'modify scroll
            hsbGraph.Maximum = intStartX + hsbGraph.Maximum - mudtLogDatas.intStartX
            'if scroll thumb at right but don't include thumb??
            If hsbGraph.Maximum <= hsbGraph.Value + hsbGraph.LargeChange Then
                ' If the thumb was at the right end, it is pinned to the newest data. For example,
                ' with Maximum 490 and LargeChange 50 it goes to 441.
                intStartX_Scroll = hsbGraph.Maximum + 1 - hsbGraph.LargeChange
            Else
                ' Otherwise the thumb is shifted by the same amount the start moved. For example,
                ' a start that moves from 100 to 110 lowers the value by 10, keeping the same data
                ' in view.
                intStartX_Scroll = intStartX + hsbGraph.Value - mudtLogDatas.intStartX
            End If
            If intStartX_Scroll < 0 Then intStartX_Scroll = 0
            hsbGraph.Value = intStartX_Scroll
        End If

        ' Each time start plus point count reaches a multiple of 360000, including 0, the current
        ' file gets this sample and a new auto-save file begins.
        If (mudtLogDatas.intStartX + mudtLogDatas.intNumber) Mod 360000 = 0 Then
            'auto save file
            SaveFile_AutoSave_AddData(mastrLastPress, maintLastStatus)

            gstrAutoSaveFileName = mudtAutoSaveFileName.AddFileName()

            mudtTempLogDatas.bytUnit = mudtLogDatas.bytUnit
            ' The new file's header continues right after the last saved point and starts with
            ' zero points.
            mudtTempLogDatas.intStartX = mudtLogDatas.intStartX + mudtLogDatas.intNumber
            mudtTempLogDatas.intIncreaseX = mudtLogDatas.intIncreaseX
            mudtTempLogDatas.intMaxIndex = mudtLogDatas.intMaxIndex
            mudtTempLogDatas.intNumber = 0

            SaveFile_AutoSave_Initialize(mudtTempLogDatas)
            Return intResult
        End If

        ' On every other poll the sample is simply appended to the current auto-save file.
        SaveFile_AutoSave_AddData(mastrLastPress, maintLastStatus)
        Return intResult
    End Function
End Class
