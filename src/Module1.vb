Option Strict Off
Option Explicit On
Module Module1
    'Language: offset selects the block of resource strings, ValidLanguage and CountryID the language
    Public offset As Integer
    Public ValidLanguage As Short
    Public CountryID As Short
    Public SLanguage As Short

    'Device commands are wrapped in StartCmd and EndCmd, for example "{{em on}}"
    Public StartCmd As String
    Public EndCmd As String
    Public MBPort As String 'Port name on the MB side: cs, ss, s1, s2 or usb
    Public MBOpen As Boolean
    Public MBOk As Boolean
    Public MBTest As Boolean
    Public MBNewVersion As Boolean
    Public mimicOn As Boolean
    Public embOff As Boolean
    Public Echo As Boolean
    Public ValidPort(3) As Boolean
    Public GoodPort As Short
    Public tmpPort As Short
    Public DevInfo(4) As Short
    Public TaiwanSpecial As Boolean

    'Version of the connected MB
    Public VerStr As String
    Public Option2 As Short
    Public V803 As Boolean
    Public V805 As Boolean

    'Command replies
    Public TmpStr As String
    Public WaitCmd As Boolean
    Public ConnectFailure As Boolean
    Public DoDir As Boolean
    Public DirRet As Short

    'File transfers
    Public FileDir As String
    Public SendFileName As String
    Public ReceiveFileName As String
    Public FLength As Integer
    Public CancelSend As Boolean
    Public SendFile As Boolean
    Public ReceiveFile As Boolean
    Public ReceiveFinished As Boolean
    Public ReceiveNoEcho As Boolean
    Public FromReceive As Boolean
    Public MBManagement As Boolean
    Public DisplayFile As Short
    Public MemFlash As Boolean
    Public MBFile As Boolean
    Public VZ80 As Boolean
    Public VZ80File As String
    Public ProClosed As Boolean
    Public test1_str As String
    Public test2_str As String

    'Firmware upgrade
    Public BootVersion As Boolean
    Public BootLoad As Boolean
    Public BootIgnored As Boolean
    Public MB25C As Boolean
    Public user_only As Boolean
    Public TestVer As Short
    Public BufferSize As Short
    Public get_permission As Short
    Public VersionOld As String
    Public HVersion As String
    Public NVersion As String
    Public SerialTxt As String
    Public NoChange As Boolean
    Public ModelUpdate As Boolean

    'The screen shows ANSI characters, the MB uses a DOS code page
    Private ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)
    Private ReadOnly Dos As Encoding = Encoding.GetEncoding(437)

    Public Sub init_mb()
        'English
        offset = 0
        ValidLanguage = 1
        CountryID = 1
        MBPort = "s1"
        MBNewVersion = True
        FileDir = CurDir()
    End Sub

    ''' <summary>
    ''' Set-up (True) and tear-down (False) of the terminal: no device open, nothing awaited, and the
    ''' screen read-only with local echo until chat mode or a Mimic changes it.
    ''' </summary>
    Public Sub init_mbterminal(ByVal start As Boolean)
        MBOpen = False
        WaitCmd = False
        DoDir = False
        TmpStr = ""
        SendFile = False
        ReceiveFile = False
        MBManagement = False
        DisplayFile = 0
        If start Then
            Echo = True
            frmTerminal.DefInstance.txtTerm.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Sends cmd. With wait the reply is collected in TmpStr; ms > 0 pumps events that long on Timer3.
    ''' ConnectFailure tells whether the send failed or an awaited reply did not come.
    ''' </summary>
    Public Sub SendCommand3(ByVal cmd As String, ByVal ms As Integer, ByVal wait As Boolean)
        With frmTerminal.DefInstance
            'While BootIgnored is set the reply goes to flash_wait, not to TmpStr
            wait = wait And Not BootIgnored
            If wait Then
                TmpStr = ""
                WaitCmd = True
            End If
            ConnectFailure = False
            Try
                .AxMSCom.Output = cmd
            Catch
                ConnectFailure = True
                WaitCmd = False
                Exit Sub
            End Try
            If ms > 0 Then
                .Timer3.Enabled = False
                .Timer3.Interval = ms
                .Timer3.Enabled = True
                Do While .Timer3.Enabled
                    Application.DoEvents()
                Loop
            End If
            If wait Then ConnectFailure = (TmpStr = "")
        End With
    End Sub

    ''' <summary>As SendCommand3, but only while the MB is open, so nothing meant for it reaches a Mimic.</summary>
    Public Sub SendCommand2(ByVal cmd As String, ByVal ms As Integer, ByVal wait As Boolean)
        If MBOpen Then SendCommand3(cmd, ms, wait)
    End Sub

    ''' <summary>Asks the MB's version: the reply is "version,model,firmware,edition,serial".</summary>
    Public Sub VerCmd()
        Dim f() As String
        SendCommand3(StartCmd & "ver" & EndCmd, 1000, True)
        f = Split(Trim(Replace(Replace(TmpStr, vbCr, ""), vbLf, "")), ",")
        If ConnectFailure Or UBound(f) < 1 Then Exit Sub
        VerStr = f(0)
        Option2 = Val(f(1))
        If user_only And UBound(f) >= 4 Then
            VersionOld = f(2)
            HVersion = f(3)
            SerialTxt = f(4)
        End If
    End Sub

    Public Sub RepAllCmd()
        SendCommand3(StartCmd & "repall" & EndCmd, 0, False)
    End Sub

    ''' <summary>Asks the MB to change to newBaud and checks that it still answers at that speed.</summary>
    Public Function set_mbBaud(ByVal newBaud As String, ByVal oldSettings As String, ByVal posn As Short) As Boolean
        With frmTerminal.DefInstance.AxMSCom
            SendCommand3(StartCmd & "baud " & newBaud & EndCmd, 100, False)
            .Settings = newBaud & Right(oldSettings, 6 + posn)
            SendCommand3(StartCmd & "ver" & EndCmd, 1000, True)
            If ConnectFailure Then .Settings = oldSettings
            set_mbBaud = Not ConnectFailure
        End With
    End Function

    'Screen to MB: each character becomes its DOS code page byte
    Public Sub scan_screen_string(ByRef s As String)
        s = Ansi.GetString(Dos.GetBytes(s))
    End Sub

    'MB to screen
    Public Sub back_screen_string(ByRef s As String)
        s = Dos.GetString(Ansi.GetBytes(s))
    End Sub
End Module
