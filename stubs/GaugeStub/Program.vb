' GaugeStub: a plain stand-in for the gauge display unit that TGDView talks to over a serial port.
' It is NOT the real device and knows nothing of it beyond what TGDView's own code sends and parses
' (see shared PROTOCOL.md). Each line (ending in CR) is echoed verbatim, then answered with the
' reply lines TGDView reads, each prefixed "CH<n>:" and ending in CR only. Every answer is computed
' from the command and the channel's state; set commands store their value and echo the command.
'
' Usage: mono GaugeStub.exe <pty-path> [model1 [model2 [model3]]]
'   model: TG100 TG101 TG102S TG102C TG200 TG200C TG200P TG201C TG201P TG300C TG300P TG301C
'          CCTG100S CCTG200 or none (missing = none: the channel answers "CH<n>:NO CONNECT").
' Stdout: one line per line received ("< CH1:MOD MEAS") and per line sent ("> CH1:MOD MEAS").
Module Program
    ' model -> VER tokens 1 and 3 ("VER <tok1> TG <tok3> v1.00"), which TGDView maps to intTGVer
    ReadOnly Models As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase) From {
        {"TG100", {"GAUGE", "100"}}, {"TG101", {"GAUGE", "101"}}, {"TG102S", {"GAUGE", "102S"}},
        {"TG102C", {"GAUGE", "102C"}}, {"TG200", {"GAUGE", "200"}}, {"TG200C", {"GAUGE", "200C"}},
        {"TG200P", {"GAUGE", "200P"}}, {"TG201C", {"GAUGE", "201C"}}, {"TG201P", {"GAUGE", "201P"}},
        {"TG300C", {"GAUGE", "300C"}}, {"TG300P", {"GAUGE", "300P"}}, {"TG301C", {"GAUGE", "301C"}},
        {"CCTG100S", {"ColdCathode", "100S"}}, {"CCTG200", {"ColdCathode", "200"}}}
    ReadOnly Gauges(3) As Gauge
    Private Port As Stream

    Function Main(args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: mono GaugeStub.exe <pty-path> [model1 [model2 [model3]]]  (model: " &
                                    String.Join(" ", Models.Keys) & " none)")
            Return 2
        End If
        For ch = 1 To 3
            Dim m = If(args.Length > ch, args(ch), "none")
            If Not Models.ContainsKey(m) AndAlso Not m.Equals("none", StringComparison.OrdinalIgnoreCase) Then
                Console.Error.WriteLine("unknown model: " & m) : Return 2
            End If
            If Models.ContainsKey(m) Then Gauges(ch) = New Gauge(m, Models(m), ch)
        Next
        Dim so As New StreamWriter(Console.OpenStandardOutput(), New UTF8Encoding(False)) With {.AutoFlush = True}
        Console.SetOut(so)
        ' Mono's SerialPort opens a pty only with the LD_PRELOAD shim (stubs/ptyshim.c).
        Dim sp As New SerialPort(args(0), 38400, Parity.None, 8, StopBits.One) With {.Handshake = Handshake.None}
        sp.Open()
        Port = sp.BaseStream
        Console.WriteLine("# GaugeStub on " & args(0) & ": " &
                          String.Join(" ", Enumerable.Range(1, 3).Select(Function(c) "CH" & c & "=" & If(Gauges(c) Is Nothing, "none", Gauges(c).Model))))
        Dim buf(1023) As Byte, line As New StringBuilder()
        Do
            Dim r As Integer
            Try
                r = Port.Read(buf, 0, buf.Length)
            Catch ex As Exception
                Console.WriteLine("# read failed: " & ex.Message) : Return 1
            End Try
            If r <= 0 Then Threading.Thread.Sleep(20) : Continue Do
            For i = 0 To r - 1
                If buf(i) = 13 Then
                    If line.Length > 0 Then Handle(line.ToString())
                    line.Clear()
                ElseIf buf(i) <> 10 Then
                    line.Append(ChrW(buf(i)))
                End If
            Next
        Loop
    End Function

    ' One received line -> echo + reply lines, written in one go.
    Sub Handle(line As String)
        Console.WriteLine("< " & line)
        Dim outLines As New List(Of String) From {line}
        Dim ch As Integer = -1, cmd As String = Nothing
        Dim m = RegularExpressions.Regex.Match(line, "^CH(\d{1,3}):(.*)$", RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then
            ch = CInt(m.Groups(1).Value) : cmd = m.Groups(2).Value
        Else
            m = RegularExpressions.Regex.Match(line, "^DGET +(\d{1,3}) *$", RegularExpressions.RegexOptions.IgnoreCase)
            If m.Success Then ch = CInt(m.Groups(1).Value) : cmd = Nothing
        End If
        If ch >= 0 Then
            Dim g = If(ch >= 1 AndAlso ch <= 3, Gauges(ch), Nothing)
            Dim replies As String() = If(g Is Nothing, {"NO CONNECT"}, If(cmd Is Nothing, {g.GetReading()}, g.Exec(cmd)))
            For Each rl In replies : outLines.Add("CH" & ch & ":" & rl) : Next
        End If
        Dim bytes = Encoding.ASCII.GetBytes(String.Join(vbCr, outLines) & vbCr)
        Port.Write(bytes, 0, bytes.Length)
        Port.Flush()
        For Each ol In outLines : Console.WriteLine("> " & ol) : Next
    End Sub
End Module

' One gauge's state; every read answers from it in the grammar TGDView's GetSettingSingle parses.
Class Gauge
    Public ReadOnly Model As String
    ReadOnly VerTok As String()
    ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    ReadOnly UnitNames As String() = {"Pa", "Torr", "mbar"}
    ReadOnly UnitToPa As Double() = {1, 133.32236842105263, 100}
    ' Plain keyword settings: "KEY" reads "KEY <value>", "KEY <value...>" stores.
    ReadOnly V As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"GAS", "N2"}, {"AEM", "ON"}, {"EMI", "AUTO"}, {"OUT", "LOG"}, {"AGL", "0"}, {"ITV", "0"}, {"APN", "0"},
        {"STY", "COMBI"}, {"ECT", "NOR"}, {"AVE", "NORMAL"}, {"BPS", "38400"}, {"DCT", "OFF"}, {"MSS", "MEAS"},
        {"EXO", "1 2 3 4"}, {"EXOL", "0 1 0 0 0"}, {"DGS", "OFF"}, {"COMB", "0 0"}, {"SP1FIL", "ON"}, {"SP2FIL", "ON"}}
    Dim Meas As Boolean, T0 As Date, Tau As Double, Unit As Integer, TgmTemp As Integer = 500, TgmOn As Boolean
    Dim Sp As Double() = {0.001, 0.002, 0.01, 0.02}     ' SP1 A, SP1 R, SP2 A, SP2 R in Pa
    Dim Ion As Double = 1, Pir As Double = 1, Name As String = "", AveUsr As Integer = 50
    Dim Temp As Double = 25, Full As Double = 1, Zero As Double = 0.00000247
    Dim OfcU As Double = 1.25, OfcF As Double = 1.2, Fil1 As Double = 1, Fil2 As Double = 1, Sns As Double = 1
    ReadOnly Cfg As New Dictionary(Of String, Double) From {{"81", 10}, {"82", 3.572}, {"83", 0.778}}

    Sub New(model As String, verTok As String(), ch As Integer)
        Me.Model = model.ToUpperInvariant() : Me.VerTok = verTok : Tau = 9 + 3 * ch
        Select Case Me.Model
            Case "TG100", "TG101" : V("EMI") = "50"
            Case "TG102S" : V("EMI") = "28"
            Case "TG200" : V("EMI") = "42"
            Case "CCTG200" : V("OUT") = "LOG LOG"
            Case "TG200P", "TG201P", "TG300P" : Sp = {1, 2, 10, 20}   ' Pirani forms start at 1E-01 Pa
        End Select
    End Sub

    ReadOnly Property TripleSP As Boolean
        Get
            Return Model = "CCTG200" OrElse Model = "TG301C"
        End Get
    End Property

    ' Pressure in Pa: while measuring, log10(p) falls from 5 toward -5 with time constant Tau
    ' (12/15/18 s on CH1/2/3, so the traces differ): about 1E-05 Pa after a minute or so.
    Function Pressure() As Double
        If Not Meas Then Return 100000.0
        Return Math.Pow(10, -5 + 10 * Math.Exp(-(Date.Now - T0).TotalSeconds / Tau))
    End Function

    Function Status() As Integer
        Dim s = 0, p = Pressure()
        If Meas Then s = s Or &H4002
        If Meas AndAlso p <= Sp(0) Then s = s Or &H4
        If Meas AndAlso p <= Sp(2) Then s = s Or &H8
        If TgmOn Then s = s Or &H20
        If V("DGS").ToUpperInvariant() = "ON" Then s = s Or &H40
        Return s
    End Function

    ' "1.23E-04" (sep "") or "1.23 E-04" (sep " ")
    Function Sci(x As Double, sep As String) As String
        Return x.ToString("0.00E+00", Inv).Replace("E", sep & "E")
    End Function
    Function Fx(x As Double, fmt As String) As String
        Return x.ToString(fmt, Inv)
    End Function
    Function Num(s As String) As Double
        Dim x As Double
        Return If(Double.TryParse(s.Replace(" ", ""), NumberStyles.Float, Inv, x), x, 0)
    End Function
    Function InUnit(pa As Double) As String
        Return Sci(pa / UnitToPa(Unit), " ") & " " & UnitNames(Unit)
    End Function
    Function SpLine(i As Integer) As String   ' CC200/T301C form: "SP1 A 1.00E-03 R 2.00E-03"
        Return "SP" & (i \ 2 + 1) & " A " & Sci(Sp(i) / UnitToPa(Unit), "") & " R " & Sci(Sp(i + 1) / UnitToPa(Unit), "")
    End Function
    Function ZeroAuto(p As Double) As Double   ' an auto zero adjust, kept in 1.00E-07..9.99E-04
        Return Math.Min(Math.Max(p, 0.0000001), 0.000999)
    End Function

    ' DGET n
    Function GetReading() As String
        If Not Meas Then Return "GET STANDBY " & Status().ToString("X8")
        Return "GET " & InUnit(Pressure()) & " " & Status().ToString("X8")
    End Function

    ' CHn:<cmd> -> reply lines (without prefix). Sets and unknown commands echo the command.
    Function Exec(cmd As String) As String()
        Dim t = cmd.Split(" "c), n = t.Length, k = t(0).ToUpperInvariant()
        Dim u1 = If(n > 1, t(1).ToUpperInvariant(), ""), rd = (n = 1)
        Dim rest = If(n > 1, String.Join(" ", t, 1, n - 1), "")
        Select Case k
            Case "VER"
                Return {"VER " & VerTok(0) & " TG " & VerTok(1) & " v1.00"}
            Case "MOD"
                If rd Then Return {"MOD " & If(Meas, "MEAS", "STANDBY")}
                If u1 = "MEAS" AndAlso Not Meas Then T0 = Date.Now
                Meas = (u1 = "MEAS")
            Case "PRS"
                If rd Then Return {"PRS " & InUnit(Pressure())}
                If u1 = "UNIT" AndAlso n = 2 Then Return {"PRS " & UnitNames(Unit)}
                Dim iu = Array.IndexOf({"PA", "TORR", "MBAR"}, u1)
                If iu >= 0 Then Unit = iu
            Case "TGM"
                If rd AndAlso Model = "TG100" Then Return {If(TgmOn, "TGM ENABLE TEMP " & TgmTemp, "TGM DISABLE TEMP 0")}
                If rd Then Return {"TGM " & If(TgmOn, CStr(TgmTemp), "DISABLE")}
                If u1 = "ENABLE" Then
                    TgmOn = True
                ElseIf u1 = "DISABLE" OrElse u1 = "OFF" OrElse Num(u1) = 0 Then
                    TgmOn = False
                Else
                    TgmTemp = CInt(Num(u1)) : TgmOn = True
                End If
            Case "SP1", "SP2"
                Dim i = If(k = "SP1", 0, 2)
                If rd AndAlso TripleSP Then Return {"SP ATTACK RELEASE", SpLine(0), SpLine(2)}
                If rd Then Return {SpLine(i)}
                If u1 = "SET" Then      ' T200 filament break: "SP2 SET FIL" also answers FIL1BREAK
                    If n = 3 Then Return {k & " FIL1BREAK " & V(k & "FIL") & " -"}
                    V(k & "FIL") = t(3).ToUpperInvariant()
                ElseIf u1 = "A" OrElse u1 = "R" Then
                    Dim j = i + If(u1 = "R", 1, 0)
                    If n = 2 Then Return {k & " " & u1 & " " & InUnit(Sp(j))}
                    Sp(j) = Num(String.Join("", t, 2, n - 2)) * UnitToPa(Unit)
                End If
            Case "GAS"
                If rd Then Return {"GAS " & V("GAS") & " " & Fx(Ion, "0.00") & " " & Fx(Pir, "0.00")}
                If u1 = "IUSR" OrElse u1 = "PUSR" Then
                    If n = 2 Then Return {"GAS " & u1 & " " & Fx(If(u1 = "IUSR", Ion, Pir), "0.00")}
                    If u1 = "IUSR" Then Ion = Num(t(2)) Else Pir = Num(t(2))
                Else
                    V("GAS") = u1
                End If
            Case "DVN"
                If rd Then Return {"DVN " & If(Name = "", "NO NAME", Name)}
                If u1 = "SET" Then Name = If(cmd.Length > 8, cmd.Substring(8), "")
            Case "PRN"
                Dim v3 = If(n > 3, String.Join(" ", t, 3, n - 3), "")
                Select Case u1
                    Case "TEMP"
                        If n = 2 Then Return {"PRN TEMP " & Fx(Temp, "0.0")}
                        Temp = Num(v3)
                    Case "FULL"
                        If n = 2 Then Return {"PRN FULL " & Fx(Full, "0.000#")}
                        Full = If(v3.ToUpperInvariant() = "AUTO", 1, Num(v3))
                    Case "ZERO"
                        If n = 2 Then Return {"PRN ZERO " & Sci(Zero, " ")}
                        If v3.ToUpperInvariant() = "AUTO" Then
                            Zero = ZeroAuto(Pressure())
                        Else
                            Zero = If(t(2).ToUpperInvariant() = "PSET", ZeroAuto(Num(v3)), Num(v3))
                        End If
                End Select
            Case "TEMPSET" : Temp = Num(rest)     ' T301C adjust dialog
            Case "FULLSET" : Full = 1
            Case "ZEROSET" : Zero = ZeroAuto(Pressure())
            Case "CONFIG"   ' T301C 21/26/27 (value on reply line 1), CC200 81/82/83 (value on line 2)
                Dim id = u1
                If n = 2 Then
                    Select Case id
                        Case "21" : Return {Fx(Temp, "0.0"), "OK"}
                        Case "26" : Return {Sci(Zero, ""), "OK"}
                        Case "27" : Return {Fx(Full, "0.000#"), "OK"}
                        Case Else : Return {cmd, Fx(If(Cfg.ContainsKey(id), Cfg(id), 0), "0.###")}
                    End Select
                End If
                Select Case id
                    Case "21" : Temp = Num(t(2))
                    Case "26" : Zero = Num(t(2))
                    Case "27" : Full = Num(t(2))
                    Case Else : Cfg(id) = Num(t(2))
                End Select
            Case "AVE"
                Dim ai = Array.IndexOf({"FASTEST", "FAST", "NORMAL", "SLOW"}, V("AVE").ToUpperInvariant())
                If rd Then Return {"AVE " & V("AVE") & " " & If(ai >= 0, {1, 10, 50, 100}(ai), AveUsr)}
                If u1 = "USR" AndAlso n = 3 AndAlso t(2).ToUpperInvariant() = "GET" Then Return {"AVE USR " & AveUsr}
                If u1 = "USR" AndAlso n = 3 Then AveUsr = CInt(Num(t(2))) Else V("AVE") = u1
            Case "OFC"   ' T201C/T300C user sensitivity; T301C sends it in hundredths (same value as SNS)
                If rd Then Return {"OFC USR F1 : F1 " & Fx(OfcU, "0.00") & " E+00 F2 " & Fx(OfcU, "0.00") & " FACT : F1 " &
                                   Fx(OfcF, "0.00") & " E+00 F2 " & Fx(OfcF, "0.00") & " E+00"}
                If u1 = "SET" AndAlso n > 2 Then
                    If Model = "TG301C" Then Sns = Num(t(2)) / 100 Else OfcU = Num(t(2))
                End If
            Case "SNS"
                If rd Then Return {"SNS " & Fx(Sns, "0.00")}
                If u1 = "FIL1" OrElse u1 = "FIL2" Then
                    If n = 2 Then Return {"SNS FIL." & Right(u1, 1) & " " & Fx(If(u1 = "FIL1", Fil1, Fil2), "0.00") & " E+00"}
                    If u1 = "FIL1" Then Fil1 = Num(t(2)) Else Fil2 = Num(t(2))
                Else
                    Sns = Num(u1)
                End If
            Case "COMB"
                If rd Then
                    Dim c = V("COMB").Split(" "c)
                    Return {"COMB " & If(c(0) = "1", "1(ON)", "0(OFF)") & " " & If(c.Length > 1 AndAlso c(1) = "1", "1(LOG)", "0(LIN)")}
                End If
                V("COMB") = rest
            Case Else
                If V.ContainsKey(k) Then
                    If rd Then Return {k & " " & V(k)}
                    V(k) = rest
                End If
        End Select
        Return {cmd}
    End Function
End Class
