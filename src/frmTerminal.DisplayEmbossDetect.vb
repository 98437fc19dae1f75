' Menu handlers of the terminal form that list the device directory, stream a chosen file to the
' device over the serial control, and find which port and firmware answer. The display and emboss
' handlers disable conflicting toolbar buttons and menu items, set StartSending while busy, and
' re-enable the controls when done. The emboss path sends the file in small chunks and polls the
' port between chunks. Detection runs through devConnection, which tries up to four port names
' with devDetective. A successful detection sets StartCmd/EndCmd, MBPort, GoodPort and DevInfo(4),
' and the shared flags embOff, DirRet and Connected decide which commands each handler sends.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.Compatibility.VB6.Support
Partial Friend Class frmTerminal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the device directory. Every control that could start another transfer is disabled
    ''' first, then re-enabled only when the directory command reports success (DirRet = 0).
    ''' </summary>
    Public Sub mnuDisplayFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDisplayFile.Click
        ' Records whether Clear/Save were enabled on entry, so they are re-enabled only if they
        ' were on before.
        Dim EnableClear As Boolean

        tbrToolbar.Buttons("DisplayFile").Enabled = False
        tbrToolbar.Buttons("OpenLogFile").Enabled = False
        tbrToolbar.Buttons("TransmitTextFile").Enabled = False

        mnuDisplayFile.Enabled = False 'Disable the Menu item
        mnuReceiveFile.Enabled = False ' Disable at Menu Recieve
        mnuSendText.Enabled = False ' Send TExt
        mnuFileExit.Enabled = False 'exit
        mnuChatMode.Enabled = False
        mnuHelpAbout.Enabled = False

        If mnuClearScreen.Enabled Then
            tbrToolbar.Buttons("SaveFile").Enabled = False
            mnuClearScreen.Enabled = False
            mnuSaveScreen.Enabled = False
            EnableClear = True
        End If

        StartSending = True
        ' In mimic mode no directory is requested. The text box is made editable and Timer4 is
        ' armed for 30000 ms (30 seconds), and the disabled controls stay disabled here.
        If mimicOn Then
            ret = MsgBox(LoadResString(offset + 149), MsgBoxStyle.OkOnly, LoadResString(offset + 77))
            MimicDisplay = True
            txtTerm.ReadOnly = False
            mnuMimicDisconnect.Enabled = False
            Timer4.Interval = 30000
            Timer4.Enabled = True
        Else
            tbrToolbar.Buttons("EmbossFile").Enabled = False

            tbrToolbar.Buttons("Directory").Enabled = False
            'Disable other pull-down menu items, thus make sure...
            ' nothing can interfere with sending.
            mnuEmbossFile.Enabled = False ' Send File
            mnuMBMemory.Enabled = False ' Run Funtion at Menubar
            mnuMBDisconnect.Enabled = False
            ' If embossing is on, it is switched off for the directory listing and DisplayFile = 1
            ' records that it must be switched back on. Because embOff is then True,
            ' mnuMBDirectory_Click skips its own "em on", so the command is sent once, below.
            If Not embOff Then
                SendCommand3(StartCmd & "em off" & EndCmd, 0, False)
                embOff = True
                DisplayFile = 1
                mnuMimicDisconnect.Enabled = False
            Else
                DisplayFile = 0
                mnuMimicConnect.Enabled = False
            End If

            ' Runs the directory dialog synchronously; DirRet is read right after it returns.
            mnuMBDirectory_Click()
            ' tmp modifys for preparing the beter distribution	verson
            ' only names of new files are displayed, placing is controled
            ' commands only for emboss,  new version does not need it
            If DirRet = 0 Then
                'Directory command is OK
                If DisplayFile > 0 Then
                    SendCommand3(StartCmd & "em on" & EndCmd, 0, False)
                    embOff = False
                End If
                ' When Echo is set, echo on the active device port (MBPort) is turned off after
                ' the listing.
                If Echo Then SendCommand3(StartCmd & MBPort & " off" & EndCmd, 0, False)

                DisplayFile = 0
                If Not embOff Then
                    mnuMimicDisconnect.Enabled = True
                Else
                    mnuMimicConnect.Enabled = True
                End If
                tbrToolbar.Buttons("EmbossFile").Enabled = True
                tbrToolbar.Buttons("Directory").Enabled = True

                tbrToolbar.Buttons("DisplayFile").Enabled = True
                tbrToolbar.Buttons("OpenLogFile").Enabled = True
                tbrToolbar.Buttons("TransmitTextFile").Enabled = True

                mnuDisplayFile.Enabled = True
                mnuReceiveFile.Enabled = True

                mnuSendText.Enabled = True
                mnuFileExit.Enabled = True
                mnuChatMode.Enabled = True
                mnuHelpAbout.Enabled = True
                mnuMBDisconnect.Enabled = True

                If EnableClear Then
                    tbrToolbar.Buttons("SaveFile").Enabled = True
                    mnuClearScreen.Enabled = True
                    mnuSaveScreen.Enabled = True
                End If

                'Ok, So I just enabled these other menu items. Now, lets
                'get to work....
                mnuEmbossFile.Enabled = True ' Send File
                mnuMBMemory.Enabled = True ' Run Funtion at Menubar
                StartSending = False
            Else
                ' On a failed directory (DirRet not 0) the controls stay disabled and StartSending
                ' stays True; only StartTiming is called.
                StartTiming()
            End If
        End If
        txtTerm.Focus() 'Refocus on the text window so keypresses go where they're suppose to

    End Sub

    Public Sub mnuEmbossFile_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEmbossFile.Popup
        mnuEmbossFile_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Asks for a file, then sends its raw bytes to the device through AxMSCom in chunks of BSize
    ''' bytes. Between chunks it waits for the port to drain, and it updates the frmCancelSend
    ''' progress window until end of file or cancel.
    ''' </summary>
    Public Sub mnuEmbossFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEmbossFile.Click
        Dim txt As String
        Dim FileLen As Integer
        Dim Length As Integer
        Dim BSize As Short
        Dim TempDev As Boolean
        Dim PageLen As Short
        Dim PTemp As Short
        Dim i As Integer, k As Integer
        Dim LeftEmbossing As Boolean

        ' frmCancelSend result boolean
        Dim CancelThisSend As Boolean
        ' From here on, failures do not stop the method; the steps that matter test Err.Number
        ' themselves.
        On Error Resume Next

        OpenLog.DialogTitle = LoadResString(offset + 114)
        OpenLog.Filter = "Text File(*.TXT)|*.txt|Braille File(*.BRL)|*.brl|Braille Music File(*.BMF)|*.bmf|Braille Graphic File(*.BRG)|*.brg|" & "Duxbury Braille File(*.BRF)|*.brf"
        OpenLog.FilterIndex = 1
        OpenLog.InitDir = FileDir
        ' Repeats until an existing file is picked. Error 32755 is what the common dialog raises
        ' on Cancel when CancelError is True, and that simply leaves the method. Dir returns an
        ' empty string for a missing file, so ret = 0 shows a warning and reopens the dialog.
        Do
            OpenLog.CancelError = True
            OpenLog.FileName = ""
            OpenLog.ShowOpen()
            If Err.Number = 32755 Then Exit Sub
            Temp = UCase(OpenLog.FileName)
            ret = Len(Dir(Temp))
            If Err.Number Then
                MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            If ret Then Exit Do
            MsgBox(Temp & LoadResString(offset + 118), MsgBoxStyle.Exclamation)
        Loop While 1

        Dim pathtmp As String

        ' Scans backwards for the last backslash so FileDir keeps the folder without it. For
        ' example, "C:\DOCS\A.TXT" has its last "\" at position 8, giving FileDir = "C:\DOCS".
        i = Len(Temp)
        While (i > 0)
            pathtmp = Mid(Temp, i, 1)
            If (pathtmp = "\") Then
                Exit While
            End If
            i = i - 1
        End While
        FileDir = Strings.Left(Temp, i - 1)

        hSend = FreeFile()
        FileOpen(hSend, Temp, OpenMode.Binary, OpenAccess.Read)
        If Err.Number Then
            MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        mnuEmbossFile.Enabled = False ' Send File
        tbrToolbar.Buttons("EmbossFile").Enabled = False
        ' When embossing is off, the click handler of imgNotConnected item 1 is run first, before
        ' any data is sent.
        If embOff Then
            imgNotConnected_Click(imgNotConnected.Item(1), New System.EventArgs())
        End If
        FileLen = LOF(hSend)

        ' Files longer than 16330 bytes get an extra "epd" command before streaming starts.
        If FileLen > 16330 Then
            SendCommand2(StartCmd & "epd" & EndCmd, 0, False)
        End If

        ' The chunk size is 28 bytes on the usb control and 1 byte otherwise. The output buffer is
        ' resized to match, which requires closing and reopening the port.
        If AxMSCom.AccessibleName = "usb" Then
            BSize = 28
        Else
            BSize = 1
        End If
        If ValidPort(0) Then 'in the case it is 0 then all ports were reopen for Comment test
            AxMSCom.PortOpen = False
            AxMSCom.OutBufferSize = BSize
            AxMSCom.PortOpen = True
        End If
        CancelSend = False
        ' Sure, earlier I was disabling this menu item
        ' not now.
        tbrToolbar.Buttons("OpenLogFile").Enabled = False
        tbrToolbar.Buttons("DisplayFile").Enabled = False
        tbrToolbar.Buttons("TransmitTextFile").Enabled = False
        tbrToolbar.Buttons("Directory").Enabled = False

        If mnuClearScreen.Enabled Then
            tbrToolbar.Buttons("SaveFile").Enabled = False
        End If


        StartSending = True

        frmCancelSend.DefInstance.Text = LoadResString(offset + 89)

        frmCancelSend.DefInstance.Command1.Text = LoadResString(offset + 26)
        frmCancelSend.DefInstance.Label1.Text = LoadResString(offset + 119) & Temp
        frmCancelSend.DefInstance.Label2.Text = LoadResString(offset + 120)

        ' The bar's maximum is the file length in bytes, so its value is a byte position.
        frmCancelSend.DefInstance.ProgressBar1.Max = FileLen
        frmCancelSend.DefInstance.ProgressBar1.Value = 1
        frmCancelSend.DefInstance.Show()

        DoProcessShow = True

        ' Drops and raises DTR once before streaming starts.
        If ValidPort(0) Then 'Early versions of MBcomm has always sent Break on sinchronization fail
            AxMSCom.DTREnable = False 'there is no reason to do it
            AxMSCom.DTREnable = True 'in new version if sinchronization failed again waits of CTS
        End If
        StartTiming()

        SCount = 0
        k = 0

        Seek(hSend, 1)
        ' With Option Strict Off these And operators are bitwise on Integer/Boolean. Since True is
        ' -1, the result is non-zero only while hSend is non-zero, the file is not at EOF and no
        ' cancel was requested.
        While (hSend And Not EOF(hSend) And Not CancelSend)

            k = Loc(hSend)

            ' Shortens the final chunk to the bytes left. For example, FileLen = 100, BSize = 28
            ' and Loc = 84 gives a last chunk of 16 bytes.
            If (FileLen - k) < BSize Then
                BSize = FileLen - k
            End If
            ' Progress is refreshed only after at least 100 more bytes. The bar shows the previous
            ' mark (SCount) while the label shows the current position.
            If k - SCount >= 100 Then
                frmCancelSend.DefInstance.Label3.Text = Str(k)

                frmCancelSend.DefInstance.ProgressBar1.Value = SCount
                SCount = k

            End If
            If BSize > 0 Then
                ' Space(BSize) sizes the string so FileGet reads exactly BSize bytes.
                txt = Space(BSize)
                FileGet(hSend, txt)
            Else
                Exit While
            End If

            scan_screen_string(txt)

            AxMSCom.Output = txt

            If Err.Number Then
                MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                Exit While
            End If

            ' Busy-waits, with DoEvents keeping the UI and cancel button live, until the output
            ' buffer is empty and the device signals ready. Port "s1" is checked through CTS and
            ' the other ports through DSR. Without a valid port 0, one pass ends the wait.
            Do
                LeftEmbossing = True
                Application.DoEvents()
                ' the next "if" was there because OutBufferCount happens always = 0
                ' even when unsent data still reminded in the Comm object somewhere
                ' no version of MB returns sinchronisation command when sent with this part removed
                If (ValidPort(0)) Then 'in the case it is 0 then all ports were reopen for Comment test
                    If MBPort <> "s1" Then
                        LeftEmbossing = LeftEmbossing And AxMSCom.OutBufferCount = 0 And AxMSCom.DSRHolding
                    Else
                        LeftEmbossing = LeftEmbossing And AxMSCom.OutBufferCount = 0 And AxMSCom.CTSHolding
                    End If
                End If
            Loop Until LeftEmbossing Or CancelSend

            ' A cancel that comes with ProFinished closes the file and the whole form immediately,
            ' skipping the cleanup below.
            If CancelSend And ProFinished Then
                FileClose(hSend)
                Me.Close()
                Exit Sub
            End If

        End While

        ' Marks the transfer as over for any code that watches CancelSend; after normal end of
        ' file the cleanup then runs as usual.
        CancelSend = True

        frmCancelSend.DefInstance.Label3.Text = Str(SCount)
        frmCancelSend.DefInstance.Close()

        DoProcessShow = False

        FileClose(hSend) ' Close the Show aS
        hSend = 0
        mnuEmbossFile.Enabled = True ' Send File
        tbrToolbar.Buttons("EmbossFile").Enabled = True
        tbrToolbar.Buttons("OpenLogFile").Enabled = True
        tbrToolbar.Buttons("DisplayFile").Enabled = True
        tbrToolbar.Buttons("TransmitTextFile").Enabled = True
        tbrToolbar.Buttons("Directory").Enabled = True
        If mnuClearScreen.Enabled Then
            tbrToolbar.Buttons("SaveFile").Enabled = True
        End If

        StartSending = False
        ' Clears the directory result, so the next display starts from a success state.
        DirRet = 0 'Reseting received directory

        Exit Sub

    End Sub
    Public Sub mnuFileExit_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Popup
        mnuFileExit_Click(eventSender, eventArgs)
    End Sub

    Public Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub
    Public Sub mnuHelpAbout_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Popup
        mnuHelpAbout_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Shows the About box built from two resource strings around a fixed version tag.
    ''' </summary>
    Public Sub mnuHelpAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Click
        Dim ret As Short
        Dim bodytext As String

        bodytext = LoadResString(offset + 121) '"MB Comm "
        bodytext = bodytext & " 5.0SL" & vbCr
        bodytext = bodytext & (LoadResString(offset + 123)) & vbCr & vbCr

        ret = MsgBox(bodytext, MsgBoxStyle.Information + MsgBoxStyle.OkOnly)

    End Sub
    ''' <summary>
    ''' Opens the directory dialog only while a device is connected (Connected &gt; 0). For an
    ''' old-protocol device with embossing still on, it re-enables embossing after success. On
    ''' DirRet = 2 it switches the UI to the not-connected state and sets embOff.
    ''' </summary>
    Private Sub mnuMBDirectory_Click()

        If Connected > 0 Then
            MBDirView.DefInstance.ShowDialog()
            If Not MBNewVersion And Not embOff Then
                If DirRet = 0 Then
                    SendCommand2(StartCmd & "em on" & EndCmd, 0, False)
                ElseIf DirRet = 2 Then
                    Text1.Enabled = True
                    Text1.Text = LoadResString(offset + 110)
                    Text1.Enabled = False
                    mnuMimicConnect.Enabled = True
                    mnuMimicDisconnect.Enabled = False
                    imgNotConnected.Item(1).BringToFront()

                    embOff = True
                End If
            End If
        Else
            ret = MsgBox(LoadResString(offset + 124), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, LoadResString(offset + 70))
        End If
    End Sub

    ''' <summary>
    ''' Flips the serial speed between 9600 and 115200 while keeping the rest of the settings
    ''' string, then saves the settings and handshaking to the registry under the assembly name.
    ''' </summary>
    Private Sub Baud_try()
        Dim j As Integer
        Dim tmp As String, tmp2 As String, tmpset As String

        tmpset = DefInstance.AxMSCom.Settings


        ' The tail taken after the speed is 6 characters, or 8 when the settings contain a ".".
        ' For example, "9600,n,8,1" splits into "9600" and ",n,8,1", and "9600,n,8,1.5" into
        ' "9600" and ",n,8,1.5".
        If (InStr(tmpset, ".")) > 0 Then
            j = 2 ' the settings have fraction value
        Else
            j = 0 ' the settings don't have fraction value
        End If

        tmp = Strings.Left(tmpset, Len(tmpset) - 6 - j)
        tmp2 = Strings.Right(tmpset, 6 + j)

        If (tmp = "9600") Then
            tmp = "115200"
        Else
            tmp = "9600"
        End If

        tmpset = tmp & tmp2
        DefInstance.AxMSCom.Settings = tmpset

        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Properties", "Settings", DefInstance.AxMSCom.Settings)
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Properties", "Handshaking", DefInstance.AxMSCom.Handshaking)

    End Sub
    ''' <summary>
    ''' Tries to reach the device on one port name and reads its firmware code. It returns True when
    ''' the device answered, after setting the command delimiters, MBPort, GoodPort and related
    ''' flags.
    ''' </summary>
    Private Function devDetective(ByVal port As String) As Boolean
        Dim index As Short
        Dim i As Short
        Dim MB25T As Boolean
        Dim BaudTrying As Boolean
        Dim Ascc As Short

        ' The protocol family is chosen from the port name. The names "usb", "s1" and "s2" use the
        ' newer protocol; the rest use the older one.
        MBNewVersion = (port = "usb") Or (port = "s1") Or (port = "s2")
        Connected = 0
        GoodPort = 0
        tmpPort = 0
        BootLoad = False
        MB25C = False
        ' The loop covers only slot 0, so ValidPort(0), GoodPort and tmpPort end up at most 1.
        For i = 0 To 0

            On Error Resume Next
            If AxMSCom.PortOpen = False Then
                AxMSCom.PortOpen = True
                If Err.Number <> 0 Then ' Cannot open comm device. Connection is bad
                    GoTo NextPort
                End If
            End If

            WaitCmd = True '  Include wait command with SendCommand
            GoodPort = i + 1

            ' The older protocol first switches the port on, turns embossing off and sends a
            ' probe. It goes on to the "pc" command only if the probe sets MBOk. In that case
            ' BaudTrying is still False, so no speed change is tried.
            If Not MBNewVersion Then
                SendCommand3(StartCmd & port & " on" & EndCmd, 0, False)
                If ConnectFailure Then
                    If AxMSCom.PortOpen = True Then AxMSCom.PortOpen = False
                Else

                    ' test if MB answerwith apropriate code (something wrong on MB side)
                    SendCommand3(StartCmd & "em off" & EndCmd, 0, False)
                    MBTest = True
                    MBOk = False
                    SendCommand3("abc" & vbCr & vbCr, 1000, True)
                    MBTest = False

                    If Not MBOk Then
                        If AxMSCom.PortOpen = True Then AxMSCom.PortOpen = False
                    Else
                        GoTo cont
                    End If
                End If
                GoTo NextPort
            End If 'MBNewVersion
            BaudTrying = True

cont:
            Do
                ' The reply lands in TmpStr, and fewer than 5 characters counts as no answer.
                ' Newer devices get exactly one retry after Baud_try switches the speed; a second
                ' failure closes the port and skips this port name.
                SendCommand3(StartCmd + "pc " + port + " on" + EndCmd, 2000, True)
                If ConnectFailure Or Len(TmpStr) < 5 Then
                    If BaudTrying Then
                        Baud_try()
                        BaudTrying = False
                    Else
                        If AxMSCom.PortOpen = True Then AxMSCom.PortOpen = False
                        GoTo NextPort
                    End If
                Else
                    Exit Do
                End If
            Loop

            ValidPort(i) = True

            If Connected = 0 Then
                ' Walks the reply until it finds "PC"; the character after it is the firmware
                ' code. If "PC" never appears, the delimiters and DevInfo(4) are left unchanged.
                Do While index < Len(TmpStr) 'Converting background language code ascii
                    index = index + 1
                    Ascc = Asc(Mid(TmpStr, index, 1))
                    If Mid(TmpStr, index, 2) = "PC" Then
                        Ascc = Asc(Mid(TmpStr, index + 2, 1))
                        If Ascc = Asc("?") Then 'Unknown (test program or MB02)
                            Ascc = 0
                        End If
                        ' Codes 0, 17 and 26 (and "?", mapped to 0) use double braces as
                        ' delimiters; every other code uses single braces.
                        If Ascc = 0 Or Ascc = 17 Or Ascc = 26 Then
                            StartCmd = "{{"
                            EndCmd = "}}"
                        Else
                            StartCmd = "{"
                            EndCmd = "}"
                            If (Ascc = Asc(" ")) Or (Ascc = Asc("*")) Then 'This is for pretest firmware private firmware
                                MB25T = True
                                TestVer = 1
                            ElseIf (Ascc = Asc("!")) Or (Ascc = Asc("+") Or Ascc = Asc(".") Or Ascc = Asc("/")) Then 'This is for pretest firmware private firmware
                                MB25T = True
                                If (Ascc = Asc(".") Or Ascc = Asc("/")) Then
                                    BootLoad = True
                                    If Ascc = Asc("/") Then
                                        StartCmd = "{{" 'Msg message does not work in download
                                        EndCmd = "}}"
                                    End If
                                End If
                            ElseIf (Ascc = Asc("""")) Or (Ascc = Asc(",")) Then 'This is for pretest firmware private firmware
                                MB25T = True
                                user_only = True
                            ElseIf (Ascc = Asc("#")) Or (Ascc = Asc("-")) Then 'This is for pretest firmware private firmware
                                MB25T = True
                                TestVer = 2
                            End If
                            ' MB25C needs a matching marker above "(" (code 40). For example, "!"
                            ' (33) gives MB25T but not MB25C, while "+" (43) gives both. Both "."
                            ' and "/" set BootLoad, and "/" also restores double braces.
                            MB25C = MB25T And (Ascc > Asc("("))
                        End If
                        ' Code 17 is stored as language 1 with TaiwanSpecial set; other codes are
                        ' stored as they are.
                        If Ascc = 17 Then
                            ' Taiwanise has two language code for one interlanguage code
                            TaiwanSpecial = True
                            DevInfo(4) = 1
                        Else
                            TaiwanSpecial = False
                            DevInfo(4) = Ascc
                        End If
                        ' When ValidLanguage is 17, DevInfo(4) is narrowed to 1 for code 10 and 0
                        ' for anything else.
                        If ValidLanguage = 17 Then
                            If DevInfo(4) = 10 Then
                                DevInfo(4) = 1
                            Else
                                DevInfo(4) = 0
                            End If
                        End If
                        Exit Do
                    End If
                Loop
                tmpPort = i + 1
                Connected = 1
            Else
                Connected = Connected + 1
            End If
NextPort:
        Next i
        ' On success GoodPort takes the slot number found. RepAllCmd runs only for newer-protocol
        ' devices that are not on the marked firmware.
        devDetective = (Connected > 0)
        If devDetective Then
            GoodPort = tmpPort
            BootVersion = MB25T
            If MBNewVersion And Not BootVersion Then RepAllCmd()
            MBOk = True
            MBPort = port
        End If

    End Function

    ''' <summary>
    ''' Tries up to four port names in order until devDetective succeeds, showing the wait window
    ''' meanwhile. If all four fail, it restores MBNewVersion (devDetective overwrites it) and
    ''' reports that no connection was made.
    ''' </summary>
    Private Sub devConnection()
        Dim i As Short
        Dim port As String, port2 As String, port3 As String
        Dim MBVers As Boolean


        Connected = 0
        GoodPort = 0
        tmpPort = 0

        MBVers = MBNewVersion
        If MBNewVersion Then

            If AxMSCom.AccessibleName = "usb" Then MBPort = "usb"

            ' The order is the current MBPort, then the other port of the same family, then both
            ' ports of the other family. For example, a newer-protocol device on "s1" tries s1,
            ' s2, cs, ss, and on usb it tries usb, s1, cs, ss.
            If (MBPort = "s1") Then
                port = "s2" '  (s1 or s2)
            Else
                port = "s1" '  (s1 or s2)
            End If
            port2 = "cs" '  if usb not connected 20.7.
            port3 = "ss" '  if usb not connected 20.7.

        Else
            If (MBPort = "cs") Then
                port = "ss" ' if usb is not connected 20.7.
            Else
                port = "cs" ' if usb is not connected 20.7.
            End If
            port2 = "s1" ' if usb is not connected 20.7.
            port3 = "s2" ' if usb is not connected 20.7.

        End If

        frmWait.DefInstance.Image1.Visible = True
        frmWait.DefInstance.Label1.Text = LoadResString(offset + 125)
        frmWait.DefInstance.Show()
        Cursor.Current = Cursors.WaitCursor
        ' Clears all four ValidPort flags and TestVer, so nothing from an earlier detection
        ' remains.
        For i = 0 To 3
            ValidPort(i) = False
        Next i
        TestVer = 0
        If Not devDetective(MBPort) Then
            If Not devDetective(port) Then
                If Not devDetective(port2) Then
                    If Not devDetective(port3) Then
                        MBOpen = False
                        GoodPort = 0
                        MBNewVersion = MBVers
                        ret = MsgBox(LoadResString(offset + 126), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, LoadResString(offset + 127))
                        Me.MaximizeBox = False
                    End If
                End If
            End If
        End If

    End Sub
    Public Sub mnuHelpTopics_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpTopics.Popup
        mnuHelpTopics_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Picks a help file by CountryID, using English for any other value, and opens it with
    ''' winhlp32. The folder comes from Support.GetPath.
    ''' </summary>
    Public Sub mnuHelpTopics_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpTopics.Click
        Dim fstring As String
        Dim stringPath As String
        Dim Response As Integer

        stringPath = Support.GetPath() & "\winhlp32.exe "

        If CountryID = 7 Then
            fstring = stringPath + "MB_CommPor.hlp"
        ElseIf CountryID = 8 Then
            fstring = stringPath + "MB_CommGer.hlp"
        ElseIf CountryID = 13 Then
            fstring = stringPath + "MB_CommFin.hlp"
        ElseIf CountryID = 17 Then
            fstring = stringPath + "MB_CommPol.hlp"
        Else
            fstring = stringPath + "MB_CommEng.hlp"
        End If
        ' Wait = True blocks this handler until the help viewer closes.
        Response = Shell(fstring, AppWinStyle.NormalFocus, True)

    End Sub


    Public Sub mnuMBConnect_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMBConnect.Popup
        mnuMBConnect_Click(eventSender, eventArgs)
    End Sub

End Class
