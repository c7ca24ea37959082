' Pushes one stored gauge configuration to the controller on one of four ports. It sends a fixed
' sequence of text commands through SendCommandSingle and checks each reply. The model code
' intTGVer decides which commands are sent and whether a reply counts as failed because it
' contains "ERROR" or "NG:". Each step owns one bit of the returned Integer, so the caller can
' tell which settings were rejected; a step that is skipped for the model leaves its bit clear.
' For the duration of the run the receive timeout is shortened and the form is disabled, and both
' are restored at the end.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Globalization
Partial Public Class frmNonoView
    Inherits System.Windows.Forms.Form

#Region "SetSettings"

    ''' <summary>
    ''' Returns -1 for a port outside 0 to 3; otherwise it returns a bit mask in which 0 means every
    ''' checked step was accepted. The shown code only reads udtSetting and never writes it. The
    ''' setpoint steps also read the previous release points that gaudtSetting holds for the same
    ''' port.
    ''' </summary>
    Private Function SetSettingSingle(intNo As Integer, ByRef udtSetting As modPublic.Settings) As Integer
        Dim intRetval As Integer
        ' intMask starts at 1 and doubles after each step, giving 27 distinct bit values from 1 up
        ' to 67108864, which all fit in an Integer.
        Dim intMask As Integer
        Dim strResponse As String
        Dim strTemp As String = ""

        'Commands aren't going to come back this quickly.  Set timeouts so we respond faster to no
        '  response.  Don't want a controller set-up to time out because it took too long!!
        SetReceiveTimeouts(1000)

        'Check for a valid port number
        If intNo < 0 Or intNo >= 4 Then
            ' The function exits before the form is disabled, so an invalid port sends no
            ' commands.
            SetSettingSingle = -1
            Exit Function
        End If

        'Disable view while making changes
        Me.Enabled = False

        intRetval = 0
        intMask = 1
        ' Seeding the reply with "ERROR" means a bytUnit other than 0, 1 or 2 sends nothing and
        ' still sets bit value 1.
        strResponse = "ERROR"

        'set unit
        If udtSetting.bytUnit = 0 Then
            strResponse = SendCommandSingle(intNo, "PRS PA")
        End If
        If udtSetting.bytUnit = 1 Then
            strResponse = SendCommandSingle(intNo, "PRS TORR")
        End If
        If udtSetting.bytUnit = 2 Then
            strResponse = SendCommandSingle(intNo, "PRS MBAR")
        End If

        ' A step fails when the reply contains "ERROR" in any letter case or when it is empty, for
        ' example after a receive timeout.
        If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        intMask = intMask * 2

        ' The TG200P, TG201P and TG300P models skip the TGM command, which leaves bit value 2
        ' clear. A shtToughModeTemp of 150 would be sent as "TGM 150", and 0 sends "TGM DISABLE".
        If udtSetting.intTGVer <> cintVersionTG200P AndAlso udtSetting.intTGVer <> cintVersionTG201P AndAlso udtSetting.intTGVer <> cintVersionTG300P Then
            'set exploder
            If udtSetting.shtToughModeTemp = 0 Then
                strResponse = SendCommandSingle(intNo, "TGM DISABLE")
            Else
                strResponse = SendCommandSingle(intNo, "TGM " & CStr(udtSetting.shtToughModeTemp))
            End If
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If
        ' Bit value 4 covers both SP1 commands. When the requested attack point is above the
        ' requested release point, the bit is set outright and nothing is sent.
        intMask = intMask * 2
        'set setpoints
        If udtSetting.dblSP1AtackPoint <= udtSetting.dblSP1ReleasePoint Then
            ' CCTG200 and TG301C get values formatted as "0.00E+00" and are checked for "NG:".
            ' Every other model gets "0.00 E+00", with a literal space, and is checked for
            ' "ERROR". For example, 1.5E-3 is written as "1.50E-03" or as "1.50 E-03".
            If udtSetting.intTGVer = cintVersionCCTG200 Or udtSetting.intTGVer = cintVersionTG301C Then
                'If SP1 attack point is not above the old release point - set attack point prior to release point
                If udtSetting.dblSP1AtackPoint <= gaudtSetting(intNo).dbloldSP1ReleasePoint Then
                    'Set the Attack point before Release 
                    strResponse = SendCommandSingle(intNo, "SP1 A " & udtSetting.dblSP1AtackPoint.ToString("0.00E+00", CultureInfo.InvariantCulture))
                    ' The order of the two commands keeps attack at or below release after each
                    ' single command, provided the old pair was ordered. Example: old release
                    ' 1.0E-3, new attack 5.0E-3 and new release 8.0E-3 take the release-first
                    ' branch, so release becomes 8.0E-3 before attack rises to 5.0E-3. The two
                    ' replies set the same bit, so a failure in either one is reported alike.
                    If InStr(UCase(strResponse), "NG:") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                    'set the setpoint release after attack
                    strResponse = SendCommandSingle(intNo, "SP1 R " & udtSetting.dblSP1ReleasePoint.ToString("0.00E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "NG:") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                Else
                    'ok safe to create setpoint release before setpoint attack
                    strResponse = SendCommandSingle(intNo, "SP1 R " & udtSetting.dblSP1ReleasePoint.ToString("0.00E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "NG:") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                    'set the setpoint attack after release
                    strResponse = SendCommandSingle(intNo, "SP1 A " & udtSetting.dblSP1AtackPoint.ToString("0.00E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "NG:") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                End If
            Else
                'If SP1 attack point is not above the old release point - set attack point prior to release point
                If udtSetting.dblSP1AtackPoint <= gaudtSetting(intNo).dbloldSP1ReleasePoint Then
                    'Set the attack point before release
                    strResponse = SendCommandSingle(intNo, "SP1 A " & udtSetting.dblSP1AtackPoint.ToString("0.00 E+00", CultureInfo.InvariantCulture))
                    ' Same attack-then-release order as the NG: branch, but with the spaced
                    ' exponent format and the ERROR check.
                    If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                    'set the release point after the attack point
                    strResponse = SendCommandSingle(intNo, "SP1 R " & udtSetting.dblSP1ReleasePoint.ToString("0.00 E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                Else
                    'ok safe to create setpoint release before setpoint attack
                    strResponse = SendCommandSingle(intNo, "SP1 R " & udtSetting.dblSP1ReleasePoint.ToString("0.00 E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                    'set the setpoint attack after release
                    strResponse = SendCommandSingle(intNo, "SP1 A " & udtSetting.dblSP1AtackPoint.ToString("0.00 E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                End If
            End If
        Else
            ' Only the SP1 bit is set here; the other steps still run.
            intRetval = intRetval Or intMask
        End If
        ' Bit value 8 repeats the SP1 logic for SP2, comparing against dbloldSP2ReleasePoint and
        ' using the same per-model format and failure marker.
        intMask = intMask * 2
        If udtSetting.dblSP2AtackPoint <= udtSetting.dblSP2ReleasePoint Then
            If udtSetting.intTGVer = cintVersionCCTG200 Or udtSetting.intTGVer = cintVersionTG301C Then
                'If SP2 attack point is not above the old release point - set attack point prior to release point
                If udtSetting.dblSP2AtackPoint <= gaudtSetting(intNo).dbloldSP2ReleasePoint Then
                    'Set attack point before release point
                    strResponse = SendCommandSingle(intNo, "SP2 A " & udtSetting.dblSP2AtackPoint.ToString("0.00E+00", CultureInfo.InvariantCulture))
                    ' Attack goes first because the new attack point does not exceed the old SP2
                    ' release point.
                    If InStr(UCase(strResponse), "NG:") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                    'set release point after attack point
                    strResponse = SendCommandSingle(intNo, "SP2 R " & udtSetting.dblSP2ReleasePoint.ToString("0.00E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "NG:") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                Else
                    'Set release point before attack point
                    strResponse = SendCommandSingle(intNo, "SP2 R " & udtSetting.dblSP2ReleasePoint.ToString("0.00E+00", CultureInfo.InvariantCulture))
                    ' Release goes first because the new attack point is above the old release
                    ' point, so raising release first keeps the pair ordered.
                    If InStr(UCase(strResponse), "NG:") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                    'set sp2 attack point 
                    strResponse = SendCommandSingle(intNo, "SP2 A " & udtSetting.dblSP2AtackPoint.ToString("0.00E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "NG:") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                End If
            Else
                'If SP2 attack point is not above the old release point - set attack point prior to release point
                If udtSetting.dblSP2AtackPoint <= gaudtSetting(intNo).dbloldSP2ReleasePoint Then
                    'set Attack point before release point
                    strResponse = SendCommandSingle(intNo, "SP2 A " & udtSetting.dblSP2AtackPoint.ToString("0.00 E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                    'set release point after attack point
                    strResponse = SendCommandSingle(intNo, "SP2 R " & udtSetting.dblSP2ReleasePoint.ToString("0.00 E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                Else
                    'Set release point before attack point
                    strResponse = SendCommandSingle(intNo, "SP2 R " & udtSetting.dblSP2ReleasePoint.ToString("0.00 E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                    'set attack point after release point
                    strResponse = SendCommandSingle(intNo, "SP2 A " & udtSetting.dblSP2AtackPoint.ToString("0.00 E+00", CultureInfo.InvariantCulture))
                    If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
                End If
            End If
        Else
            ' The SP2 attack point is above its release point, so the bit is set and no command is
            ' sent.
            intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        ' Gas type, bit value 16, is sent only for the listed models. Any other model, including
        ' CCTG200 and CCTG100S, leaves the bit clear.
        If udtSetting.intTGVer = cintVersionTG102S Or udtSetting.intTGVer = cintVersionTG102C Or udtSetting.intTGVer = cintVersionTG200C Or udtSetting.intTGVer = cintVersionTG200P Or udtSetting.intTGVer = cintVersionTG200 Or udtSetting.intTGVer = cintVersionTG201P Or udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C Or udtSetting.intTGVer = cintVersionTG300P Then
            ' The reset is needed because strResponse still holds the previous step's reply;
            ' without it, a bytGas outside 0 to 3 would inherit that reply instead of failing.
            strResponse = "ERROR"
            Select Case udtSetting.bytGas
                Case 0
                    strResponse = SendCommandSingle(intNo, "GAS N2")
                Case 1
                    strResponse = SendCommandSingle(intNo, "GAS AR")
                Case 2
                    strResponse = SendCommandSingle(intNo, "GAS H2")
                Case 3
                    strResponse = SendCommandSingle(intNo, "GAS USR")
            End Select
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        ' The ionization factor for the user gas, bit value 32, is sent only when bytGas is 3,
        ' after "GAS USR" has been sent. The "#.##" format drops trailing zeros and the leading
        ' zero, so 1.20 becomes "1.2" and 0.5 becomes ".5".
        If (udtSetting.intTGVer = cintVersionTG102S Or udtSetting.intTGVer = cintVersionTG102C Or udtSetting.intTGVer = cintVersionTG200C Or udtSetting.intTGVer = cintVersionTG200 Or udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C) AndAlso udtSetting.bytGas = 3 Then
            'set ProgUsrGas
            strResponse = SendCommandSingle(intNo, "GAS IUSR " & udtSetting.dblIon.ToString("#.##", CultureInfo.InvariantCulture))
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        ' The Pirani factor for the user gas, bit value 64, uses a different model list from the
        ' ionization factor: it adds the P models and leaves out TG102S and TG200.
        If (udtSetting.intTGVer = cintVersionTG102C Or udtSetting.intTGVer = cintVersionTG200C Or udtSetting.intTGVer = cintVersionTG200P Or udtSetting.intTGVer = cintVersionTG201P Or udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C Or udtSetting.intTGVer = cintVersionTG300P) AndAlso udtSetting.bytGas = 3 Then
            'set ProgUsrPirGas
            strResponse = SendCommandSingle(intNo, "GAS PUSR " & udtSetting.dblPirani.ToString("#.##", CultureInfo.InvariantCulture))
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If
        ' Bit value 128 records the device name result.
        intMask = intMask * 2
        ' Every model except the CCTG200 takes a name, and strName is appended exactly as stored.
        If udtSetting.intTGVer <> cintVersionCCTG200 Then
            'set DeviceName
            strResponse = SendCommandSingle(intNo, "DVN SET " & udtSetting.strName)
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        ' Emission, bit value 256, has two command families. The listed C models take "AEM OFF" or
        ' "AEM ON", and any shtEmission other than 0 or 1 keeps "ERROR" and sets the bit.
        If udtSetting.intTGVer = cintVersionTG102C Or udtSetting.intTGVer = cintVersionTG200C Or udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C Then
            'set Emission
            strResponse = "ERROR"
            Select Case udtSetting.shtEmission
                Case 0
                    strResponse = SendCommandSingle(intNo, "AEM OFF")
                Case 1
                    strResponse = SendCommandSingle(intNo, "AEM ON")
                Case Else
                    'do nothing
            End Select
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        Else
            ' The older models take EMI: 0 maps to "EMI AUTO", and any other value is sent as a
            ' number, so 3 becomes "EMI 3". A model in neither list sends nothing and leaves the
            ' bit clear.
            If udtSetting.intTGVer = cintVersionTG100 Or udtSetting.intTGVer = cintVersionTG101 Or udtSetting.intTGVer = cintVersionTG102S Or udtSetting.intTGVer = cintVersionTG200 Then
                'set Emission
                If udtSetting.shtEmission = 0 Then
                    strResponse = SendCommandSingle(intNo, "EMI AUTO")
                Else
                    strResponse = SendCommandSingle(intNo, "EMI " & CStr(udtSetting.shtEmission))
                End If
                If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
            End If
        End If
        ' Analog output uses bit value 512.
        intMask = intMask * 2
        'set Analog
        strResponse = "ERROR"
        'analog output of this gauge type is set for both channels at once
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            strResponse = "NG:"
            ' The single OUT command carries two mode words, one for each channel. For example,
            ' bytAnalog 2 and bytAnalog2 3 give "OUT LOG LIN".
            Dim strSetOuput As String = "OUT"

            Select Case udtSetting.bytAnalog
                Case 0
                    strSetOuput = strSetOuput + " MAN"
                Case 1
                    strSetOuput = strSetOuput + " EXP"
                Case 2
                    strSetOuput = strSetOuput + " LOG"
                Case 3
                    strSetOuput = strSetOuput + " LIN"
                Case 4
                    strSetOuput = strSetOuput + " NON"
                Case Else
                    ' An out-of-range code falls back to NON here, so this branch always sends a
                    ' command.
                    strSetOuput = strSetOuput + " NON"
            End Select

            Select Case udtSetting.bytAnalog2
                Case 0
                    strSetOuput = strSetOuput + " MAN"
                Case 1
                    strSetOuput = strSetOuput + " EXP"
                Case 2
                    strSetOuput = strSetOuput + " LOG"
                Case 3
                    strSetOuput = strSetOuput + " LIN"
                Case 4
                    strSetOuput = strSetOuput + " NON"
                Case Else
                    strSetOuput = strSetOuput + " NON"
            End Select
            strResponse = SendCommandSingle(intNo, strSetOuput)
        Else
            ' On other models only the first channel is sent. An out-of-range bytAnalog sends
            ' nothing, and the preset "ERROR" sets the bit.
            Select Case udtSetting.bytAnalog
                Case 0
                    strResponse = SendCommandSingle(intNo, "OUT MAN")
                Case 1
                    strResponse = SendCommandSingle(intNo, "OUT EXP")
                Case 2
                    strResponse = SendCommandSingle(intNo, "OUT LOG")
                Case 3
                    strResponse = SendCommandSingle(intNo, "OUT LIN")
                Case 4
                    strResponse = SendCommandSingle(intNo, "OUT NON")
                Case Else
                    'do nothing
            End Select
        End If

        If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        ' Bit value 1024 records the display angle, which only TG100 and TG101 receive.
        intMask = intMask * 2

        'set Angle
        If udtSetting.intTGVer = cintVersionTG100 Or udtSetting.intTGVer = cintVersionTG101 Then
            ' shtDispAngle is sent as its plain integer text, so 90 becomes "AGL 90".
            strResponse = SendCommandSingle(intNo, "AGL " & CStr(udtSetting.shtDispAngle))
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        'set Log type
        strResponse = "ERROR"
        ' Only the TG100 (ITV) and TG101 (APN) send shtLog. The other listed models always get
        ' "APN 0", and the CCTG200 is treated as accepted without sending anything. A model code not
        ' listed here keeps "ERROR" and sets the bit.
        If udtSetting.intTGVer = cintVersionTG100 Then strResponse = SendCommandSingle(intNo, "ITV " & CStr(udtSetting.shtLog))
        If udtSetting.intTGVer = cintVersionTG101 Then strResponse = SendCommandSingle(intNo, "APN " & CStr(udtSetting.shtLog))
        If udtSetting.intTGVer = cintVersionTG102S Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionTG102C Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionTG200C Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionCCTG100S Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionCCTG200 Then strResponse = "OK"
        If udtSetting.intTGVer = cintVersionTG200P Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionTG200 Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionTG201C Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionTG201P Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionTG300C Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionTG301C Then strResponse = SendCommandSingle(intNo, "APN 0")
        If udtSetting.intTGVer = cintVersionTG300P Then strResponse = SendCommandSingle(intNo, "APN 0")

        ' Bit value 2048 records the log or interval result described above.
        If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        intMask = intMask * 2
        ' Sensor type, bit value 4096, is skipped whenever blnIsEmission is set, even on the
        ' listed models.
        If Not udtSetting.blnIsEmission Then
            If udtSetting.intTGVer = cintVersionTG102C Or udtSetting.intTGVer = cintVersionTG200C Or udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C Then
                'set Gauge type
                strResponse = "ERROR"
                Select Case udtSetting.bytSensor
                    Case 0
                        strResponse = SendCommandSingle(intNo, "STY COMBI")
                    Case 1
                        strResponse = SendCommandSingle(intNo, "STY SINGLE")
                    Case Else
                        'do nothing
                End Select
                ' Only a reply containing "ERROR" sets the bit; an empty reply does not. The same
                ' rule holds for ECT, AVE, OFC and BPS further down.
                If InStr(UCase(strResponse), "ERROR") > 0 Then intRetval = intRetval Or intMask
            End If
        End If
        ' Bit value 8192 records the combination mode, which only the CCTG200 receives.
        intMask = intMask * 2
        'set combination mode
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            strResponse = "NG:"
            'Set combination mode
            If udtSetting.bytCombination = 0 Then
                ' Each flag maps 0 to "0" and any other value to "1". For example, bytCombination
                ' 2 with bytCombinationType 0 sends "COMB 1 0".
                If udtSetting.bytCombinationType = 0 Then
                    strResponse = SendCommandSingle(intNo, "COMB 0 0")
                Else
                    strResponse = SendCommandSingle(intNo, "COMB 0 1")
                End If
            Else
                If udtSetting.bytCombinationType = 0 Then
                    strResponse = SendCommandSingle(intNo, "COMB 1 0")
                Else
                    strResponse = SendCommandSingle(intNo, "COMB 1 1")
                End If
            End If
            ' CCTG200 replies are judged only by "NG:", so an empty reply counts as accepted.
            If InStr(UCase(strResponse), "NG:") > 0 Then intRetval = intRetval Or intMask
        End If

        intMask = intMask * 2
        'set combination fullscale
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            strResponse = "NG:"
            ' The value is written with the invariant number format.
            strResponse = SendCommandSingle(intNo, "config 81 " & udtSetting.dblCombiLinFullscale.ToString(CultureInfo.InvariantCulture))
            If InStr(UCase(strResponse), "NG:") > 0 Then intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            strResponse = "NG:"
            ' Bit value 32768. The log parameter is written in the invariant default format, so
            ' 2.5 becomes "config 82 2.5".
            strResponse = SendCommandSingle(intNo, "config 82 " & udtSetting.dblCombiLogParameter.ToString(CultureInfo.InvariantCulture))
            If InStr(UCase(strResponse), "NG:") > 0 Then intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            strResponse = "NG:"
            ' Bit value 65536. The log multiplier is written the same way as the other CCTG200
            ' config values.
            strResponse = SendCommandSingle(intNo, "config 83 " & udtSetting.dblCombiLogmultiplier.ToString(CultureInfo.InvariantCulture))
            If InStr(UCase(strResponse), "NG:") > 0 Then intRetval = intRetval Or intMask

        End If
        intMask = intMask * 2
        ' Measurement control, bit value 131072: 0 sends NOR, 1 sends EXT, and any other value
        ' keeps "ERROR" and sets the bit.
        If udtSetting.intTGVer = cintVersionTG200C Or udtSetting.intTGVer = cintVersionCCTG100S Or udtSetting.intTGVer = cintVersionTG200P Or udtSetting.intTGVer = cintVersionTG200 Or udtSetting.intTGVer = cintVersionTG201P Or udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C Or udtSetting.intTGVer = cintVersionTG300P Then
            strResponse = "ERROR"
            Select Case udtSetting.bytMeasureControl
                Case 0
                    strResponse = SendCommandSingle(intNo, "ECT NOR")
                Case 1
                    strResponse = SendCommandSingle(intNo, "ECT EXT")
                Case Else
                    'do nothing
            End Select
            If InStr(UCase(strResponse), "ERROR") > 0 Then intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        ' Averaging preset, bit value 262144. Index 4 sends the bare "AVE USR" here; the number
        ' follows in the next step.
        If udtSetting.intTGVer = cintVersionTG200C Or udtSetting.intTGVer = cintVersionCCTG100S Or udtSetting.intTGVer = cintVersionTG200P Or udtSetting.intTGVer = cintVersionTG200 Or udtSetting.intTGVer = cintVersionTG102S Or udtSetting.intTGVer = cintVersionTG102C Or udtSetting.intTGVer = cintVersionTG201P Or udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C Or udtSetting.intTGVer = cintVersionTG300P Then
            strResponse = "ERROR"
            Select Case udtSetting.bytAverageNumberIndex
                Case 0
                    strResponse = SendCommandSingle(intNo, "AVE FASTEST")
                Case 1
                    strResponse = SendCommandSingle(intNo, "AVE FAST")
                Case 2
                    strResponse = SendCommandSingle(intNo, "AVE NORMAL")
                Case 3
                    strResponse = SendCommandSingle(intNo, "AVE SLOW")
                Case 4
                    strResponse = SendCommandSingle(intNo, "AVE USR")
                Case Else
                    'do nothing
            End Select
            If InStr(UCase(strResponse), "ERROR") > 0 Then intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        ' Bit value 524288 sends the user averaging count only when index 4 is chosen. CCTG100S,
        ' TG102S and TG102C get the preset above but never this count.
        If udtSetting.intTGVer = cintVersionTG200C Or udtSetting.intTGVer = cintVersionTG200P Or udtSetting.intTGVer = cintVersionTG200 Or udtSetting.intTGVer = cintVersionTG201P Or udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C Or udtSetting.intTGVer = cintVersionTG300P Then
            If udtSetting.bytAverageNumberIndex = 4 Then
                strResponse = "ERROR"
                strResponse = SendCommandSingle(intNo, "AVE USR " & CStr(udtSetting.shtAverageNumberUser))
                If InStr(UCase(strResponse), "ERROR") > 0 Then intRetval = intRetval Or intMask
            End If
        End If
        intMask = intMask * 2
        If udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C Then
            strResponse = "ERROR"
            ' dblUserSensitivity is sent unscaled here. TG301C also receives it divided by 100 in
            ' the SNS command below.
            strResponse = SendCommandSingle(intNo, "OFC SET " & udtSetting.dblUserSensitivity.ToString(CultureInfo.InvariantCulture))
            If InStr(UCase(strResponse), "ERROR") > 0 Then intRetval = intRetval Or intMask
        End If
        ' Bit value 2097152 is shared by the FIL1, FIL2 and SNS commands, so a failure in any of
        ' them reports the same bit.
        intMask = intMask * 2
        ' A value of -1 means leave that filament's sensitivity unchanged. Otherwise it is rounded
        ' to two decimals, so 1.234 is sent as "SNS FIL1 1.23".
        If udtSetting.intTGVer = cintVersionTG200 AndAlso udtSetting.dblUserSensitivityFil1 <> -1 Then
            'set filament 1 sensitivity
            strResponse = SendCommandSingle(intNo, "SNS FIL1 " & udtSetting.dblUserSensitivityFil1.ToString("0.00", CultureInfo.InvariantCulture))
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If
        If udtSetting.intTGVer = cintVersionTG200 AndAlso udtSetting.dblUserSensitivityFil2 <> -1 Then
            'set filament 2 sensitivity
            strResponse = SendCommandSingle(intNo, "SNS FIL2 " & udtSetting.dblUserSensitivityFil2.ToString("0.00", CultureInfo.InvariantCulture))
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If
        If udtSetting.intTGVer = cintVersionCCTG200 Or udtSetting.intTGVer = cintVersionTG301C Then
            strResponse = "NG:"
            ' The percentage is divided by 100 before sending, so 85 is sent as "SNS 0.85".
            strResponse = SendCommandSingle(intNo, "SNS " & (udtSetting.dblUserSensitivity / 100).ToString(CultureInfo.InvariantCulture))
            If InStr(UCase(strResponse), "NG:") > 0 Then intRetval = intRetval Or intMask


        End If

        ' Bit value 4194304 is shared by the SP1 and SP2 filament commands and by the discharge
        ' trigger.
        intMask = intMask * 2
        ' A value of 9 skips the command, 0 sends ON, and every other value sends OFF.
        If udtSetting.intTGVer = cintVersionTG200 AndAlso udtSetting.bytFilamentSP1 <> 9 Then
            If udtSetting.bytFilamentSP1 = 0 Then
                strResponse = SendCommandSingle(intNo, "SP1 SET FIL ON")
            Else
                strResponse = SendCommandSingle(intNo, "SP1 SET FIL OFF")
            End If
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If

        If udtSetting.intTGVer = cintVersionTG200 AndAlso udtSetting.bytFilamentSP2 <> 9 Then
            If udtSetting.bytFilamentSP2 = 0 Then
                strResponse = SendCommandSingle(intNo, "SP2 SET FIL ON")
            Else
                strResponse = SendCommandSingle(intNo, "SP2 SET FIL OFF")
            End If
            If InStr(UCase(strResponse), "ERROR") > 0 Or Len(strResponse) = 0 Then intRetval = intRetval Or intMask
        End If

        If udtSetting.intTGVer = cintVersionCCTG100S Or udtSetting.intTGVer = cintVersionCCTG200 Then
            strResponse = "NG:"
            ' A bytDischargeTrigger other than 0 or 1 sends nothing and keeps the preset "NG:",
            ' which sets the bit.
            Select Case udtSetting.bytDischargeTrigger
                Case 0
                    strResponse = SendCommandSingle(intNo, "DCT OFF")
                Case 1
                    strResponse = SendCommandSingle(intNo, "DCT HV")
            End Select
            If InStr(UCase(strResponse), "NG:") > 0 Then intRetval = intRetval Or intMask
        End If
        intMask = intMask * 2
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            strResponse = "NG:"
            ' Bit value 8388608. The first three fields are fixed, and the last field is 5 only
            ' when bytSP2Signal is 1; every other value gives "EXO 1 2 3 4".
            Dim strExtSet As String = "EXO 1 2 3 "
            Select Case udtSetting.bytSP2Signal
                Case 0
                    strExtSet = strExtSet + "4"
                Case 1
                    strExtSet = strExtSet + "5"
                Case Else
                    strExtSet = strExtSet + "4"
            End Select

            strResponse = SendCommandSingle(intNo, strExtSet)
            If InStr(UCase(strResponse), "NG:") > 0 Then intRetval = intRetval Or intMask


        End If
        intMask = intMask * 2
        If udtSetting.intTGVer = cintVersionCCTG200 Then
            strResponse = "NG:"
            ' Bit value 16777216. The last field is 1 only when bytSP2Logic is 1; any other value
            ' sends "EXOL 0 1 0 0 0".
            Dim strExtSet As String = "EXOL 0 1 0 0 "
            Select Case udtSetting.bytSP2Logic
                Case 0
                    strExtSet = strExtSet + "0"
                Case 1
                    strExtSet = strExtSet + "1"
                Case Else
                    strExtSet = strExtSet + "0"
            End Select

            strResponse = SendCommandSingle(intNo, strExtSet)
            If InStr(UCase(strResponse), "NG:") > 0 Then intRetval = intRetval Or intMask
        End If

        intMask = intMask * 2
        If udtSetting.intTGVer = cintVersionTG301C Then
            strResponse = "NG:"
            ' Bit value 33554432, TG301C only. A bytMeasON other than 0 or 1 sends nothing and
            ' keeps "NG:", which sets the bit.
            Select Case udtSetting.bytMeasON
                Case 0
                    strResponse = SendCommandSingle(intNo, "MSS MEAS")
                Case 1
                    strResponse = SendCommandSingle(intNo, "MSS VENT")
            End Select
            If InStr(UCase(strResponse), "NG:") > 0 Then intRetval = intRetval Or intMask

        End If

        intMask = intMask * 2
        If udtSetting.intTGVer = cintVersionTG201C Or udtSetting.intTGVer = cintVersionTG201P Or udtSetting.intTGVer = cintVersionTG300C Or udtSetting.intTGVer = cintVersionTG301C Or udtSetting.intTGVer = cintVersionTG300P Then
            strResponse = "ERROR"
            ' Bit value 67108864 is the final step. intBaudRate is sent as plain integer text, so
            ' 9600 becomes "BPS 9600".
            strResponse = SendCommandSingle(intNo, "BPS " & CStr(udtSetting.intBaudRate))
            If InStr(UCase(strResponse), "ERROR") > 0 Then intRetval = intRetval Or intMask
        End If

        ' Re-enabling the form and restoring the normal read timeout happen only on this path; the
        ' early exit for a bad port returns before reaching them.
        Me.Enabled = True
        SetReceiveTimeouts(cIntReadTimeout)
        ' Example: if only the unit and gas replies failed, the result is 1 Or 16 = 17.
        SetSettingSingle = intRetval

    End Function
#End Region

End Class
