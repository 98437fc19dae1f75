' MBStandIn: a stand-in for the MB braille writer on the other end of the serial cable, for
' running and testing MB_Comm without the device. The "cable" is a loopback TCP connection:
' COM port n of the program is TCP port MBCOMM_PORT + n (default 7800 + n) on this machine.
' Usage: mono MBStandIn.exe [--com N] [--usb] [--old] [--code C] [--model M] [--version V]
'                           [--dir FOLDER] [--mimic] [--refuse]
Module MBStandIn
    ' Options
    Dim ComNo As Integer = 1
    Dim UsbPort As Boolean, OldFirmware As Boolean, Mimic As Boolean, Refuse As Boolean
    Dim CodeByte As Byte = 0
    Dim Model As Integer = 2
    Dim Version As String = "V8.05"
    Dim Folder As String = "mbfiles"

    ' Device state, kept across connections
    Dim FirmwareName As String = "M0800A1", Edition As String = "P", Serial As String = "0123456789"
    Dim EchoOn As Boolean, EmbosserOn As Boolean
    Dim BeginName As String = Nothing
    Dim BeginData As New MemoryStream()
    Dim TextBuf As New List(Of Byte)

    ' Connection and threads
    ReadOnly Enc As Encoding = Encoding.GetEncoding(1252)
    ReadOnly SendLock As New Object(), ConsoleLock As New Object()
    Dim Client As TcpClient
    ReadOnly Incoming As New System.Collections.Concurrent.BlockingCollection(Of Byte)
    Dim Pushed As Integer = -1
    Dim DropBrace As Boolean
    Dim Sender As Thread
    Dim AbortSend As Boolean
    Dim AtLineStart As Boolean = True
    Dim AfterCr As Boolean

    Function Main(ByVal args() As String) As Integer
        Dim i As Integer = 0
        Try
            Do While i < args.Length
                Select Case args(i)
                    Case "--com" : i += 1 : ComNo = CInt(args(i))
                    Case "--usb" : UsbPort = True
                    Case "--old" : OldFirmware = True
                    Case "--code" : i += 1 : CodeByte = Enc.GetBytes(args(i))(0)
                    Case "--model" : i += 1 : Model = CInt(args(i))
                    Case "--version" : i += 1 : Version = args(i)
                    Case "--dir" : i += 1 : Folder = args(i)
                    Case "--mimic" : Mimic = True
                    Case "--refuse" : Refuse = True
                    Case Else : Throw New ArgumentException("unknown option " & args(i))
                End Select
                i += 1
            Loop
        Catch ex As Exception
            Console.Error.WriteLine("MBStandIn: " & ex.Message)
            Console.Error.WriteLine("usage: MBStandIn.exe [--com N] [--usb] [--old] [--code C] [--model M] [--version V] [--dir FOLDER] [--mimic] [--refuse]")
            Return 2
        End Try
        Directory.CreateDirectory(Folder)

        ' Register the port as a serial driver would.
        Dim mine As String = If(UsbPort, "\Device\Silabser0", "\Device\Serial0")
        Try
            Dim key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Hardware\Devicemap\Serialcomm")
            key.SetValue(mine, "COM" & ComNo)
            key.DeleteValue(If(UsbPort, "\Device\Serial0", "\Device\Silabser0"), False)
            key.Close()
            Log("registry: " & mine & " = COM" & ComNo)
        Catch ex As Exception
            Log("registry not written: " & ex.Message)
        End Try

        Dim basePort As Integer = 7800
        Dim env As String = Environment.GetEnvironmentVariable("MBCOMM_PORT")
        If Not String.IsNullOrEmpty(env) Then basePort = CInt(env)
        Dim listener As New TcpListener(IPAddress.Loopback, basePort + ComNo)
        listener.Start()
        Log("MB stand-in" & If(Mimic, " (Mimic)", "") & " on COM" & ComNo & " = TCP port " & (basePort + ComNo) &
            ", code byte " & CodeByte & If(OldFirmware, ", old firmware", "") & ", files in " & Path.GetFullPath(Folder))

        StartThread(Sub() AcceptLoop(listener))
        StartThread(AddressOf ReadConsole)
        If Mimic Then
            Do
                TextBuf.Add(CByte(NextByte(-1)))
            Loop
        End If
        Do
            Dim b As Integer = NextByte(-1)
            If b = 123 Then
                ReadCommand()
            ElseIf BeginName IsNot Nothing Then
                BeginData.WriteByte(CByte(b))
            Else
                TextBuf.Add(CByte(b))
            End If
        Loop
    End Function

    Sub StartThread(ByVal work As ThreadStart)
        Dim t As New Thread(work)
        t.IsBackground = True
        t.Start()
    End Sub

    ' ---- Connection ----

    Sub AcceptLoop(ByVal listener As TcpListener)
        Do
            Dim c As TcpClient = listener.AcceptTcpClient()
            c.NoDelay = True
            SyncLock SendLock
                If Client IsNot Nothing Then Client.Close()
                Client = c
            End SyncLock
            Log("connected: " & c.Client.RemoteEndPoint.ToString())
            StartThread(Sub() ReadConnection(c))
        Loop
    End Sub

    Sub ReadConnection(ByVal c As TcpClient)
        Dim buf(4095) As Byte
        Try
            Dim s As NetworkStream = c.GetStream()
            Do
                Dim n As Integer = s.Read(buf, 0, buf.Length)
                If n <= 0 Then Exit Do
                For i As Integer = 0 To n - 1
                    Incoming.Add(buf(i))
                Next
            Loop
        Catch ex As Exception
        End Try
        SyncLock SendLock
            If Client Is c Then
                Client = Nothing
                Log("disconnected")
            End If
        End SyncLock
        c.Close()
    End Sub

    Sub Send(ByVal data() As Byte, Optional ByVal offset As Integer = 0, Optional ByVal count As Integer = -1)
        If count < 0 Then count = data.Length - offset
        SyncLock SendLock
            If Client Is Nothing Then
                Log("(not connected, " & count & " bytes dropped)")
                Return
            End If
            Try
                Dim s As NetworkStream = Client.GetStream()
                s.Write(data, offset, count)
                s.Flush()
            Catch ex As Exception
                Log("send failed: " & ex.Message)
            End Try
        End SyncLock
    End Sub

    ' Lines typed or piped on the console go to the PC as if typed on the MB's keys.
    Sub ReadConsole()
        Do
            Dim line As String = Console.In.ReadLine()
            If line Is Nothing Then Exit Do
            Do While Client Is Nothing ' piped lines wait for the PC to connect
                Thread.Sleep(100)
            Loop
            Send(Enc.GetBytes(line & If(Mimic, vbCrLf, vbCr)))
        Loop
    End Sub

    ' Next byte from the PC, or -1 when none comes within timeoutMs (-1 waits for ever).
    ' Pending text is handled whenever nothing more is waiting.
    Function NextByte(ByVal timeoutMs As Integer) As Integer
        Dim b As Byte
        Do
            If Pushed >= 0 Then
                b = CByte(Pushed)
                Pushed = -1
            Else
                If Incoming.Count = 0 Then FlushText()
                If Not Incoming.TryTake(b, timeoutMs) Then Return -1
            End If
            If DropBrace Then
                DropBrace = False
                If b = 125 Then Continue Do
            End If
            Return b
        Loop
    End Function

    ' ---- Console ----

    Sub Log(ByVal line As String)
        SyncLock ConsoleLock
            If Not AtLineStart Then Console.WriteLine()
            Console.WriteLine(line)
            AtLineStart = True
        End SyncLock
    End Sub

    ' Received text: shown, echoed while echo is on, embossed while the embosser is on.
    Sub FlushText()
        If TextBuf.Count = 0 Then Return
        Dim data() As Byte = TextBuf.ToArray()
        TextBuf.Clear()
        Dim text As String = Enc.GetString(data)
        ' A CR LF split across two flushes is one line end.
        If AfterCr AndAlso text.StartsWith(vbLf) Then text = text.Substring(1)
        AfterCr = text.EndsWith(vbCr)
        Dim shown As String = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        SyncLock ConsoleLock
            Console.Write(shown)
            If shown <> "" Then AtLineStart = shown.EndsWith(vbLf)
        End SyncLock
        If EchoOn Then Send(data)
        If EmbosserOn Then
            Using f As New FileStream(Path.Combine(Folder, "EMBOSSED.OUT"), FileMode.Append)
                f.Write(data, 0, data.Length)
            End Using
        End If
    End Sub

    ' ---- Commands ----

    ' Called after "{": reads an optional second "{", then the command up to "}".
    Sub ReadCommand()
        FlushText()
        Dim doubled As Boolean = False
        Dim b As Integer = NextByte(-1)
        If b = 123 Then
            doubled = True
            b = NextByte(-1)
        End If
        Dim cmd As New List(Of Byte)
        If b = Asc("a") Then
            ' Abort may come without closing braces.
            Dim n As Integer = NextByte(200)
            If n <> 125 AndAlso Not (n >= 0 AndAlso Char.IsLetter(ChrW(n))) Then
                Pushed = n
                Log("cmd: a")
                AbortSend = True
                Return
            End If
            cmd.Add(CByte(b))
            b = n
        End If
        Do While b <> 125
            cmd.Add(CByte(b))
            b = NextByte(-1)
        Loop
        DropBrace = doubled
        DoCommand(Enc.GetString(cmd.ToArray()))
    End Sub

    Function PortOk(ByVal p As String) As Boolean
        If OldFirmware Then Return p = "cs" OrElse p = "ss"
        Return Array.IndexOf(New String() {"cs", "ss", "s1", "s2", "usb"}, p) >= 0
    End Function

    Sub DoCommand(ByVal cmd As String)
        Log("cmd: " & cmd)
        cmd = cmd.TrimStart(" "c)
        Dim w() As String = cmd.ToLower().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If w.Length = 0 Then Return
        Dim rest As String = ""
        If cmd.IndexOf(" "c) >= 0 Then rest = cmd.Substring(cmd.IndexOf(" "c) + 1)
        Dim last As String = w(w.Length - 1)
        Select Case w(0)
            Case "pc"
                If w.Length = 3 AndAlso last = "on" AndAlso PortOk(w(1)) Then
                    Answer(PcCode(CodeByte))
                End If
            Case "cs", "ss", "s1", "s2", "usb"
                If PortOk(w(0)) AndAlso (last = "on" OrElse last = "off") Then EchoOn = (last = "on")
            Case "chat"
                EchoOn = Not EchoOn
            Case "em"
                If last = "on" OrElse last = "off" Then EmbosserOn = (last = "on")
            Case "nw", "blit", "epd", "foff"
            Case "ver"
                Answer(Enc.GetBytes(Version & "," & Model & "," & FirmwareName & "," & Edition & "," & Serial & vbCr))
            Case "dir"
                Dim list As New StringBuilder()
                Dim names As New List(Of String)(Directory.GetFiles(Folder))
                names.Sort(StringComparer.Ordinal)
                For Each f As String In names
                    Dim name As String = Path.GetFileName(f)
                    Dim up As String = name.ToUpper()
                    If name.StartsWith(".") OrElse up = "EMBOSSED.OUT" OrElse up = "UPGRADE.BIN" OrElse up = "UPGRADE.SFX" Then Continue For
                    list.Append(name & " " & New FileInfo(f).Length & vbCrLf)
                Next
                Answer(Enc.GetBytes(list.ToString()))
            Case "del"
                Dim f As String = FindFile(rest.Trim())
                If f IsNot Nothing Then File.Delete(f)
            Case "pr", "d"
                SendFile(rest.Trim(), w(0) = "pr")
            Case "begin"
                BeginName = Path.GetFileName(rest.Trim())
                BeginData.SetLength(0)
            Case "end"
                If BeginName IsNot Nothing Then
                    Dim old As String = FindFile(BeginName)
                    If old IsNot Nothing Then File.Delete(old)
                    File.WriteAllBytes(Path.Combine(Folder, BeginName), BeginData.ToArray())
                    Log("stored " & BeginName & " (" & BeginData.Length & " bytes)")
                    BeginName = Nothing
                End If
            Case "a"
                AbortSend = True
            Case "vch", "vch1"
                If Refuse Then
                    BootByte(5)
                    Return
                End If
                If rest.Length >= 8 Then
                    Dim tail As String = rest.Substring(7)
                    ' A trailing digit is the language; the edition is always a letter.
                    If Char.IsDigit(tail(tail.Length - 1)) Then tail = tail.Substring(0, tail.Length - 1)
                    If tail.Length > 0 Then
                        Edition = tail.Substring(tail.Length - 1)
                        Serial = tail.Substring(0, tail.Length - 1)
                    End If
                    If w(0) = "vch" Then FirmwareName = rest.Substring(0, 7)
                End If
                Log("  now: " & FirmwareName & "," & Edition & "," & Serial)
                BootByte(4)
            Case "flash"
                If w.Length >= 3 Then
                    ReceiveFlash(CLng(Val(w(1))), CInt(Val(w(2))) Mod 256)
                ElseIf Array.IndexOf(New Byte() {32, 42, 35, 45}, CodeByte) >= 0 Then
                    ReceiveSfx()
                Else
                    BootByte(2)
                End If
            Case Else
                Log("  (unknown, ignored)")
        End Select
    End Sub

    ' "{PC" + code byte + "}"
    Function PcCode(ByVal code As Byte) As Byte()
        Return New Byte() {123, 80, 67, code, 125}
    End Function

    Function FindFile(ByVal name As String) As String
        For Each f As String In Directory.GetFiles(Folder)
            If String.Equals(Path.GetFileName(f), name, StringComparison.OrdinalIgnoreCase) Then Return f
        Next
        Return Nothing
    End Function

    ' Answers go out only after what an earlier command is still sending.
    Sub Answer(ByVal data() As Byte)
        If Sender IsNot Nothing Then Sender.Join()
        Send(data)
    End Sub

    ' Boot protocol answers: one byte, sent alone.
    Sub BootByte(ByVal b As Byte)
        If Sender IsNot Nothing Then Sender.Join()
        Thread.Sleep(20)
        Send(New Byte() {b})
        Log("  answer byte " & b)
    End Sub

    ' "pr" and "d": send the file at about serial speed so that "a" can stop it.
    Sub SendFile(ByVal name As String, ByVal withEnd As Boolean)
        If Sender IsNot Nothing Then Sender.Join()
        AbortSend = False
        Dim f As String = FindFile(name)
        Dim data() As Byte = New Byte() {}
        If f Is Nothing Then Log("  no such file") Else data = File.ReadAllBytes(f)
        Sender = New Thread(
            Sub()
                Dim i As Integer = 0
                Do While i < data.Length AndAlso Not AbortSend
                    Dim n As Integer = Math.Min(128, data.Length - i)
                    Send(data, i, n)
                    i += n
                    Thread.Sleep(10)
                Loop
                If AbortSend Then
                    Log("  send stopped after " & i & " of " & data.Length & " bytes")
                ElseIf withEnd Then
                    Send(PcCode(253))
                End If
            End Sub)
        Sender.IsBackground = True
        Sender.Start()
    End Sub

    ' "flash <length> <checksum> <bank>": exactly length raw bytes follow.
    Sub ReceiveFlash(ByVal length As Long, ByVal checksum As Integer)
        BootByte(3)
        Dim data As New MemoryStream()
        Dim sum As Integer = 0
        Do While data.Length < length
            Dim b As Integer = NextByte(3000)
            If b < 0 Then
                Log("  flash: stopped after " & data.Length & " of " & length & " bytes")
                BootByte(7)
                Return
            End If
            data.WriteByte(CByte(b))
            sum = (sum + b) Mod 256
        Loop
        Log("  flash: length " & data.Length & ", checksum expected " & checksum & ", received " & sum)
        If sum = checksum Then
            ' The checked image is only saved as UPGRADE.BIN, and nothing is programmed.
            ' FirmwareName and Version stay as they were, so the ver answer does not change after
            ' a flash.
            File.WriteAllBytes(Path.Combine(Folder, "UPGRADE.BIN"), data.ToArray())
            BootByte(4)
        Else
            BootByte(7)
        End If
    End Sub

    ' Test firmware "flash": a 9-byte header, 5 more bytes, then data until the line is quiet.
    Sub ReceiveSfx()
        Dim data As New MemoryStream()
        Dim b As Integer
        For i As Integer = 1 To 14
            b = NextByte(3000)
            If b < 0 Then
                Log("  sfx: header incomplete (" & data.Length & " bytes)")
                BootByte(7)
                Return
            End If
            data.WriteByte(CByte(b))
        Next
        BootByte(2)
        b = NextByte(3000)
        Do While b >= 0
            data.WriteByte(CByte(b))
            b = NextByte(300)
        Loop
        File.WriteAllBytes(Path.Combine(Folder, "UPGRADE.SFX"), data.ToArray())
        Log("  sfx: received " & data.Length & " bytes (14 header + " & (data.Length - 14) & " data)")
        BootByte(4)
    End Sub
End Module
