' Sends a file the user picks to the connected device through AxMSCom, either as a plain text
' transfer or, when BootVersion is set, as a firmware flash. Flash mode first goes through dialogs
' and device commands. It moves forward on the shared flash_wait value, which other code changes
' while this method spins in DoEvents loops. The file then goes out in chunks or single bytes, and
' each write waits until the output buffer is empty and DSR or CTS is held. Paths that reach
' AbortSend close the file, restore menu and toolbar state, send closing device commands and, in
' flash mode, report a result chosen by flash_wait; chat mode switched off at the start is
' switched back on last.
Imports VB = Microsoft.VisualBasic
Imports System.drawing.Printing
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmTerminal
	Inherits System.Windows.Forms.Form
	
	
	Sub mnuSendText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSendText.Click
        Dim SentByte As Integer
        Dim Sent As Long
        Dim HUpdate As New frmUpdate
        Dim HModel As New frmModel
        Dim BufSize As Short

        Dim k As Integer
        Dim slashPos As Integer

        Dim loopsend As Integer
        Dim tmpText As String

        Dim SFX As Boolean

        Dim SpeedSet As Boolean

        Dim tmpload As Byte

        Dim ContinueSend As Boolean

        Dim temp_byte As Byte
        Dim ChatOn As Boolean
        Dim HexFailed As Boolean

        Dim disp_buffer As String

        ' With On Error Resume Next, failures don't stop the method; instead Err.Number is checked
        ' after the file, dialog and send steps, and ErrorToString is shown before leaving.
        On Error Resume Next
        ModelUpdate = False

        ' flash_wait drives every wait below: this method sets it to 0, 1 or 10 and waits for
        ' other values, and the final flash message depends on it.
        flash_wait = 0

40:
        If BootVersion Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' TestVer > 0 selects the SFX/DIX path: those files are sent as they are, with no hex
            ' conversion and no work file.
            If TestVer > 0 Then
                OpenLog.DialogTitle = LoadResString(offset + 279)
                OpenLog.Filter = LoadResString(offset + 277) & "(*.SFX)|*.sfx" & "|" & LoadResString(offset + 278) & "(*.DIX)|*.dix" & ""
                SFX = True
            Else
                ' The work file dumphex.bin in the GetPath folder is filled with 1,048,576 bytes
                ' of 255 and rewound; it stays open as hSend1, so each exit of the hex flash path
                ' must close it.
                hSend1 = FreeFile()
                Temp = GetPath() & "\dumphex.bin"
                FileOpen(hSend1, Temp, OpenMode.Binary, OpenAccess.ReadWrite)
                If Err.Number Then
                    MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                Seek(hSend1, 1)
                tmpload = 255
                For Sent = 1 To 1048576
                    FilePut(hSend1, tmpload)
                Next Sent
                Seek(hSend1, 1)

                ' The dialog shown depends on user_only and on comparing the second character of
                ' VersionOld with HVersion; a BootLoad run goes straight to file selection.
                If Not user_only Then
                    If BootLoad Then GoTo begin_send
                    PagingSet.DefInstance.ShowDialog()
                ElseIf (Mid(VersionOld, 2, 1) < "3" And HVersion = "F") Or (Mid(VersionOld, 2, 1) >= "3" And HVersion = "L") Then
                    lineSpace.DefInstance.ShowDialog()
                Else
                    tmpText = HVersion
                    HUpdate.ShowDialog()
                    HUpdate = Nothing
                    ' NoChange set by the dialogs ends the run below. When another version was
                    ' picked and the model dialog sets ModelUpdate, the file dialog is skipped and
                    ' VersionOld becomes the name used by the version command at the 110 label; no
                    ' source file is opened on that path.
                    If Not NoChange Then
                        If tmpText <> NVersion Then
                            HModel.ShowDialog()
                            HModel = Nothing
                            If (Not NoChange) And ModelUpdate Then
                                SendFileName = VersionOld
                                GoTo 110
                            End If
                        Else
                            lineSpace.DefInstance.ShowDialog()
                        End If
                    End If
                End If
                If NoChange Then
                    FileClose(hSend1)
                    Exit Sub
                End If
begin_send:
                If BootLoad Then
                    OpenLog.DialogTitle = LoadResString(offset + 280)
                Else
                    OpenLog.DialogTitle = LoadResString(offset + 151)
                End If
                OpenLog.Filter = LoadResString(offset + 152) & "(*.HEX)|*.hex"

            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
        Else
            ' For a text send, the menu item and toolbar button stay disabled until a cancel or
            ' AbortSend enables them again.
            mnuSendText.Enabled = False
            OpenLog.DialogTitle = LoadResString(offset + 114)
            tbrToolbar.Buttons("TransmitTextFile").Enabled = False
            OpenLog.Filter = "Text File(*.TXT)|*.txt|Braille File(*.BRL)|*.brl|Braille Music File(*.BMF)|*.bmf|Braille Graphic File(*.BRG)|*.brg|Duxbury Braille File(*.BRF)|*.brf"
            OpenLog.FilterIndex = 1
        End If

        OpenLog.InitDir = FileDir
        Do 
            ' CancelError makes a cancelled open dialog raise error 32755, which is caught just
            ' below.
            OpenLog.CancelError = True
            OpenLog.FileName = ""
            OpenLog.ShowOpen()

            ' On cancel, undo what the branch above prepared: the menu and button for a text send,
            ' or the work file for a hex flash.
            If Err.Number = 32755 Then
                If Not BootVersion Then
                    mnuSendText.Enabled = True
                    tbrToolbar.Buttons("TransmitTextFile").Enabled = True
                Else
                    If TestVer = 0 Then
                        FileClose(hSend1)
                    End If
                End If
                Exit Sub
            End If

            Temp = UCase(OpenLog.FileName)
            ' Dir returns an empty name for a missing file, so ret is zero and the loop asks again
            ' after a message.
            ret = Len(Dir(Temp))

            If Err.Number Then
                MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                If Not BootVersion Then
                    mnuSendText.Enabled = True
                    tbrToolbar.Buttons("TransmitTextFile").Enabled = True
                End If
                Exit Sub
            End If

            SendFileName = Temp
            ' Scans back from the end of the path to the last backslash, so SentByte ends as the
            ' file name length. For example, "C:\DATA\A.TXT" (13 characters) has its slash at 8.
            ' That gives SentByte 5, SendFileName "A.TXT" and FileDir "C:\DATA", which becomes the
            ' next starting folder. SentByte is reused later as the file length.
            slashPos = Len(SendFileName)
            SentByte = slashPos
            Do While slashPos > 0
                tmpText = Mid(SendFileName, slashPos, 1)
                If tmpText = "\" Then
                    SentByte = SentByte - slashPos
                    Exit Do
                End If
                slashPos = slashPos - 1

            Loop
            SendFileName = VB.Right(SendFileName, SentByte)
            FileDir = VB.Left(Temp, slashPos - 1)

            If ret Then
                Exit Do
            ElseIf BootVersion Then
                MsgBox(Temp & LoadResString(offset + 118), MsgBoxStyle.Exclamation, LoadResString(offset + 151))
            Else
                MsgBox(Temp & LoadResString(offset + 118), MsgBoxStyle.Exclamation, LoadResString(offset + 114))
            End If
        Loop 

        hSend = FreeFile()
        ' The chosen file is opened read-only in binary mode as hSend. A failure jumps to
        ' AbortSend, first closing the flash work file where one was opened.
        FileOpen(hSend, Temp, OpenMode.Binary, OpenAccess.Read)
        If Err.Number Then
            MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
            If BootVersion And TestVer = 0 Then FileClose(hSend1)
            GoTo AbortSend
        End If
        ' With MBOpen, the directory dialog runs with DirRet preset to 2. Unless embOff is set, a
        ' changed DirRet sends "em on". A DirRet still at 2 sends "em off" (only on MBNewVersion)
        ' and sets the labels and icons to the disconnected state, which the 220 label restores.
        ' DirRet 0 cancels the send.
        If MBOpen And Not BootVersion Then
            FromReceive = False
            DirRet = 2
            SendFile = True
            MBDirView.DefInstance.ShowDialog()
            If Not embOff Then
                If DirRet <> 2 Then
                    Call SendCommand2(StartCmd & "em on" & EndCmd, 0, False)
                Else
                    If MBNewVersion Then
                        Call SendCommand2(StartCmd & "em off" & EndCmd, 0, False)
                    End If
                    Text1.Enabled = True
                    Text1.Text = LoadResString(offset + 110)
                    Text1.Enabled = False
                    mnuMimicConnect.Enabled = True
                    mnuMimicDisconnect.Enabled = False
                    imgNotConnected(1).BringToFront()
                End If
            End If
            If DirRet = 0 Then
                GoTo AbortSend
            Else
                ' Chat mode is switched off for the transfer, and ChatOn records that it must be
                ' switched back on at the 250 label.
                If mnuChatMode.Checked Then
                    mnuChatMode_Click(eventSender, eventArgs)
                    ChatOn = True
                End If
            End If
        End If

        If BootVersion Then
            ' loopsend is the number of bytes between progress updates in the flash loop.
            ' SendFileName is cut to its first 7 characters for the version command.
            loopsend = 5000
            SendFileName = Mid(SendFileName, 1, 7)
            If TestVer > 0 Then
                ' SFX/DIX path: "flash" is sent with BootIgnored set, then the code jumps past the
                ' version and hex steps. BufSize is 128 when BufferSize is 0.
                BootIgnored = True
                Call SendCommand2(StartCmd & "flash" & EndCmd, 100, True)
                BootIgnored = False
                flash_wait = 1
                If BufferSize = 0 Then
                    BufSize = 128
                Else
                    BufSize = BufferSize
                End If
                GoTo 160
            ElseIf user_only AndAlso ver_conflit() Then
                FileClose(hSend)
                FileClose(hSend1)
                Exit Sub
            End If

110:
            ' Unless BootLoad, a "vch" or "vch1" command is sent carrying the file name,
            ' SerialTxt, HVersion and, on MB25C, the language digit; for example, SLanguage 2
            ' gives the character "2".
            If Not BootLoad Then
                If MB25C Then
                    SelLanguage.DefInstance.ShowDialog()
                    If NoChange Then
                        FileClose(hSend)
                        FileClose(hSend1)
                        Exit Sub
                    End If
                End If
                flash_wait = 1
                BootIgnored = True
                If user_only And ModelUpdate Then
                    If MB25C Then
                        Call SendCommand2(StartCmd & "vch1 " & SendFileName & SerialTxt & HVersion & Chr(SLanguage + Asc("0")) & EndCmd, 1000, True)
                    Else
                        Call SendCommand2(StartCmd & "vch " & SendFileName & SerialTxt & HVersion & EndCmd, 1000, True)
                    End If
                Else
                    ' An "L" HVersion becomes "F" when the second character of the file name is
                    ' below "3".
                    If HVersion = "L" And Mid(SendFileName, 2, 1) < "3" Then
                        HVersion = "F"
                    End If
                    If MB25C Then
                        Call SendCommand2(StartCmd & "vch " & SendFileName & SerialTxt & HVersion & Chr(SLanguage + Asc("0")) & EndCmd, 1000, True)
                    Else
                        Call SendCommand2(StartCmd & "vch " & SendFileName & SerialTxt & HVersion & EndCmd, 1000, True)
                    End If
                End If
                BootIgnored = False


                ' Waits until flash_wait reaches at least 4. Nothing in this loop changes it, so
                ' code running during DoEvents must move it. A value of 5 ends the run with a
                ' message. A user_only model update also ends here. hSend is closed only when
                ' ModelUpdate is off, because the model-update path reached this point without
                ' opening it.
                Do While flash_wait < 4
                    System.Windows.Forms.Application.DoEvents()
                Loop
                If flash_wait = 5 Then
                    If Not ModelUpdate Then FileClose(hSend)
                    FileClose(hSend1)
                    MsgBox(LoadResString(offset + 292) & vbCrLf & LoadResString(offset + 293), MsgBoxStyle.Exclamation)
                    Exit Sub
                ElseIf user_only And ModelUpdate Then
                    FileClose(hSend1)
                    MsgBox(LoadResString(offset + 294), MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If
            ' Starts the flash sequence with flash_wait 1 and resets timing, then converts the hex
            ' file with HexToBin. BootLoad uses 14-byte chunks with progress every 100 bytes;
            ' otherwise chunks are 256 bytes unless BufferSize is set. A failed conversion closes
            ' the work file, and HexFailed makes the send step abort after the device wait.
            BootIgnored = True
            flash_wait = 1
            Call SendCommand2(StartCmd & "flash" & EndCmd, 100, True)
            BootIgnored = False
            StartTiming()

            If HexToBin() Then
                If BootLoad Then
                    loopsend = 100
                    BufSize = 14
                Else
                    If BufferSize = 0 Then
                        BufSize = 256
                    Else
                        BufSize = BufferSize
                    End If
                End If
            Else
                FileClose(hSend1)
                HexFailed = True
            End If
160:
        Else
            ' Text send: USB ports take 28-byte chunks and serial ports one byte at a time.
            ' Toolbar buttons for other file work stay disabled until AbortSend enables them
            ' again.
            If AxMSCom.AccessibleName = "usb" Then
                BufSize = 28
            Else : BufSize = 1
            End If
            tbrToolbar.Buttons("OpenLogFile").Enabled = False
            'To disable displayed control's button
            tbrToolbar.Buttons("DisplayFile").Enabled = False

            If Not mimicOn Then
                tbrToolbar.Buttons("EmbossFile").Enabled = False
                tbrToolbar.Buttons("Directory").Enabled = False
            End If

            If mnuClearScreen.Enabled Then
                tbrToolbar.Buttons("SaveFile").Enabled = False
            End If
            StartSending = True
        End If
        ' The port is closed and reopened so that OutBufferSize matches the chunk size chosen
        ' above.
        If ValidPort(0) Then
            AxMSCom.PortOpen = False
            AxMSCom.OutBufferSize = BufSize
            AxMSCom.PortOpen = True
        End If
        CancelSend = False
        ' SentByte now holds the file length in bytes. The progress bar maximum is this length, or
        ' startadd for a hex flash.
        SentByte = LOF(hSend)

        If mimicOn Then
            SpeedSet = True
            frmCancelSend.DefInstance.Text = LoadResString(offset + 153)
        ElseIf BootVersion Then
            If TestVer > 0 Then
                frmCancelSend.DefInstance.Text = LoadResString(offset + 279)
            ElseIf BootLoad Then
                frmCancelSend.DefInstance.Text = LoadResString(offset + 280)
            Else
                frmCancelSend.DefInstance.Text = LoadResString(offset + 151)
            End If
        Else
            frmCancelSend.DefInstance.Text = LoadResString(offset + 154)
        End If

        If BootVersion Then
            If TestVer > 0 Then
                frmCancelSend.DefInstance.Label1.Text = LoadResString(offset + 295) & Temp
                frmCancelSend.DefInstance.Label2.Text = LoadResString(offset + 296)
                frmCancelSend.DefInstance.ProgressBar1.Max = SentByte
            Else
                frmCancelSend.DefInstance.Label1.Text = LoadResString(offset + 298) & Temp
                frmCancelSend.DefInstance.Label2.Text = LoadResString(offset + 299)
                frmCancelSend.DefInstance.ProgressBar1.Max = startadd
            End If
            ' The cancel button stays hidden during flash preparation and is shown again when the
            ' chunk loop starts.
            frmCancelSend.DefInstance.Command1.Visible = False


        Else
            frmCancelSend.DefInstance.Label1.Text = LoadResString(offset + 119) & Temp
            frmCancelSend.DefInstance.Label2.Text = LoadResString(offset + 120)
            frmCancelSend.DefInstance.ProgressBar1.Max = SentByte
            frmCancelSend.DefInstance.Command1.Visible = True
        End If
        frmCancelSend.DefInstance.Command1.Text = LoadResString(offset + 26)
        frmCancelSend.DefInstance.ProgressBar1.Value = 1
        frmCancelSend.DefInstance.Show()

        DoProcessShow = True

        ' DTR is dropped and raised again before sending begins.
        If ValidPort(0) Then
            AxMSCom.DTREnable = False
            AxMSCom.DTREnable = True
        End If

165:
        ' For a text send without mimicOn, the port command with " off" goes first; AbortSend
        ' later sends "end" and an on or off command that depends on Echo.
        If Not SpeedSet And Not BootVersion Then
            Call SendCommand2(StartCmd & MBPort & " off" & EndCmd, 0, False)
        End If

170:
        ' A pending VZ80File is announced once with a "begin" command, and then the flag is
        ' cleared.
        If VZ80 Then
            Call SendCommand2(StartCmd & "begin " & VZ80File & EndCmd, 1000, False)
            VZ80 = False
        End If

        ' SCount and k are progress counters, and their roles swap between the loops below.
        SCount = 0
        k = 0

        Seek(hSend, 1)
        If BootVersion Then
            ' Hex flash: waits under a wait cursor until flash_wait reaches 2, aborts if HexToBin
            ' failed, then sends "flash" plus flash_cmd and waits for flash_wait 3 or a cancel. A
            ' cancel here resets flash_wait to 0, so AbortSend shows no flash message and sends no
            ' "foff".
            If TestVer = 0 Then
                Do While flash_wait < 2
                    System.Windows.Forms.Application.DoEvents()
                    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Loop
                Cursor.Current = System.Windows.Forms.Cursors.Default
                If HexFailed Then GoTo AbortSend
                frmCancelSend.DefInstance.Command1.Visible = False

                BootIgnored = True
                Call SendCommand2(StartCmd & "flash" & flash_cmd & EndCmd, 1000, True)


                BootIgnored = False
                Do While flash_wait < 3 And Not CancelSend
                    System.Windows.Forms.Application.DoEvents()
                Loop
                If CancelSend Then
                    flash_wait = 0
                    GoTo AbortSend
                End If
                frmCancelSend.DefInstance.Label2.Text = LoadResString(offset + 300)


                ' Sending is bounded by startadd: SentByte becomes startadd - 1, so the last chunk
                ' ends at byte startadd. For SFX/DIX, startadd is set to one past the file length
                ' instead.
                SentByte = startadd - 1
                StartTiming()

            Else : startadd = SentByte + 1
            End If

240:
            frmCancelSend.DefInstance.Command1.Visible = True
            ' Flash chunk loop. k is the count of bytes read so far (Loc). Near the end the chunk
            ' shrinks: SentByte 1000, k 900 and BufSize 128 give 101 bytes, which covers bytes 901
            ' to 1001. Progress updates every loopsend bytes.
            Do While (Not EOF(hSend)) And (k < startadd) And (Not CancelSend)
                k = Loc(hSend)
                If (SentByte - k) <= BufSize Then
                    BufSize = SentByte - k + 1
                End If
                If (k - SCount) >= loopsend Then
                    frmCancelSend.DefInstance.Label3.Text = Str(k)
                    frmCancelSend.DefInstance.ProgressBar1.Value = SCount
                    SCount = k
                End If
                If SFX Then
                    ' The SFX file starts with a 9-byte block, sent on its own, then a 5-byte
                    ' block; only after the MB's answer does chunked sending start.
                    Temp = Space(9)
                    FileGet(hSend, Temp)

                Else

                    If BufSize > 0 Then
                        Temp = Space(BufSize)
                        FileGet(hSend, Temp)
                    Else
                        Exit Do
                    End If
                End If


                AxMSCom.Output = Temp
                ' After the 9-byte block, the code restarts Timer3 at 250 ms and waits until it is
                ' switched off. It then waits for flow control, sends 5 bytes and waits while
                ' flash_wait is 1 or 4. Any result other than 2 aborts. On 2, flash_wait becomes
                ' 10 and SFX is cleared, so later passes send BufSize chunks.
                If SFX Then
                    Timer3.Enabled = False
                    Timer3.Interval = 250
                    Timer3.Enabled = True
                    Do While Timer3.Enabled
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                    Do 
                        ContinueSend = True
                        System.Windows.Forms.Application.DoEvents()
                        If MBPort <> "s1" Then
                            ContinueSend = ContinueSend And (AxMSCom.OutBufferCount = 0) And (AxMSCom.DSRHolding)
                        Else
                            ContinueSend = ContinueSend And (AxMSCom.OutBufferCount = 0) And (AxMSCom.CTSHolding)
                        End If
                    Loop Until ContinueSend Or CancelSend
                    If CancelSend Then
                        If flash_wait > 0 Then
                            flash_wait = 0
                            GoTo AbortSend
                        End If
                    End If

                    Temp = Space(5)
                    FileGet(hSend, Temp)
                    AxMSCom.Output = Temp

                    Do While (flash_wait = 1 Or flash_wait = 4) And Not CancelSend
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                    If CancelSend Or flash_wait <> 2 Then GoTo AbortSend
                    SFX = False
                    flash_wait = 10
                    frmCancelSend.DefInstance.Label2.Text = LoadResString(offset + 297)
                    StartTiming()


                End If

                'trap errors
                If Err.Number Then
                    MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                    Exit Do
                End If
330:
                ' The next chunk waits until the output buffer is empty and the device holds DSR,
                ' or CTS when MBPort is "s1". When ValidPort(0) is false, no check is made.
                Do 
                    ContinueSend = True
                    System.Windows.Forms.Application.DoEvents()

                    If ValidPort(0) Then
                        If MBPort <> "s1" Then
                            ContinueSend = ContinueSend And (AxMSCom.OutBufferCount = 0) And (AxMSCom.DSRHolding)
                        Else
                            ContinueSend = ContinueSend And (AxMSCom.OutBufferCount = 0) And (AxMSCom.CTSHolding)
                        End If
                    End If
                Loop Until (ContinueSend) Or CancelSend
                ' A cancel with ProFinished closes the form at once and skips AbortSend;
                ' otherwise, a cancel during flashing resets flash_wait and aborts.
                If CancelSend And ProFinished Then
                    FileClose(hSend)
                    Me.Close()
                    Exit Sub
                End If
                If CancelSend Then
                    If flash_wait > 0 Then
                        flash_wait = 0
                        GoTo AbortSend
                    End If
                End If

                ' For SFX/DIX, the loop continues only while flash_wait stays 10; any other value
                ' set elsewhere ends it and decides the final message.
                If (TestVer > 0) And (flash_wait <> 10) Then Exit Do
            Loop 
            ' After the last chunk, waits until Timer3 (restarted at 5000 ms) is switched off or
            ' flash_wait becomes 4.
            Timer3.Enabled = False
            Timer3.Interval = 5000
            Timer3.Enabled = True
            Do While Timer3.Enabled
                System.Windows.Forms.Application.DoEvents()
                If flash_wait = 4 Then Exit Do
            Loop


        ElseIf AxMSCom.AccessibleName = "usb" Then
            StartTiming()
            ' USB text send; each chunk passes through scan_screen_string before output. The last
            ' chunk is cut to the remaining bytes: SentByte 1000 with k 990 gives 10, and at k
            ' 1000 BufSize becomes 0, which ends the loop.
            Do While (Not EOF(hSend)) And (Not CancelSend)
                k = Loc(hSend)
                If SentByte - k < BufSize Then
                    BufSize = SentByte - k
                End If

                'Is it time to update the total count of bytes sent
                'yet?
                If (k - SCount) >= 100 Then
                    frmCancelSend.DefInstance.Label3.Text = Str(k)
                    frmCancelSend.DefInstance.ProgressBar1.Value = SCount
                    SCount = k
                End If

                'Is there any more to send?
                If BufSize > 0 Then
                    Temp = Space(BufSize)
                    FileGet(hSend, Temp)
                Else
                    Exit Do
                End If
400:
                If ValidPort(0) Then
                    scan_screen_string(Temp)
                    AxMSCom.Output = Temp

                End If

                'trap errors
                If Err.Number Then
                    MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                    Exit Do
                End If
430:
                Do 
                    ContinueSend = True
                    System.Windows.Forms.Application.DoEvents()
                    If ValidPort(0) Then
                        If MBPort <> "s1" Then
                            ContinueSend = ContinueSend And (AxMSCom.OutBufferCount = 0) And (AxMSCom.DSRHolding)
                        Else
                            ContinueSend = ContinueSend And (AxMSCom.OutBufferCount = 0) And (AxMSCom.CTSHolding)
                        End If
                    End If
                Loop Until (ContinueSend) Or CancelSend
                ' A cancel with ProFinished closes the form and jumps to the 250 label, skipping
                ' AbortSend; only chat mode is restored.
                If CancelSend Then
                    If ProFinished Then
                        FileClose(hSend)
                        Me.Close()
                        GoTo 250
                    End If
                End If
            Loop
            ' Waits for Timer3, restarted at 200 ms, to be switched off before cleanup.
            Timer3.Enabled = False
            Timer3.Interval = 200
            Timer3.Enabled = True
            Do While Timer3.Enabled
                System.Windows.Forms.Application.DoEvents()
            Loop

        Else

            StartTiming()
            ' Serial text send, one byte per pass: SCount counts bytes read and k marks the last
            ' progress point, updated every 100 bytes. A byte past SentByte ends the loop. Each
            ' byte goes through scan_screen_string and the same flow-control wait as the other
            ' loops.
            Do While (hSend) And (Not EOF(hSend)) And (Not CancelSend)

                'Get another byte
                FileGet(hSend, tmpload)
                SCount = SCount + 1

                'Is it time to update the total count of bytes sent
                'yet?
                If (SCount - k) >= 100 Then
                    frmCancelSend.DefInstance.Label3.Text = Str(SCount)
                    frmCancelSend.DefInstance.ProgressBar1.Value = SCount
                    k = SCount
                End If

                'Is there any more to send?
                disp_buffer = Chr(tmpload)
                If SCount <= SentByte Then
                    RQSend = False
                    If ValidPort(0) Then
                        scan_screen_string(disp_buffer)
                        AxMSCom.Output = disp_buffer
                    End If
                Else : Exit Do
                End If

                'trap errors
                If Err.Number Then
                    MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                    Exit Do
                End If
                Do 
                    ContinueSend = True
                    System.Windows.Forms.Application.DoEvents()
                    If ValidPort(0) Then
                        If MBPort <> "s1" Then
                            ContinueSend = ContinueSend And (AxMSCom.OutBufferCount = 0) And (AxMSCom.DSRHolding)
                        Else
                            ContinueSend = ContinueSend And (AxMSCom.OutBufferCount = 0) And (AxMSCom.CTSHolding)
                        End If
                    End If
                Loop Until (ContinueSend) Or CancelSend
                If CancelSend And ProFinished Then
                    FileClose(hSend)
                    Me.Close()
                    GoTo 250
                End If
            Loop

        End If
' AbortSend is reached on completion, on cancel and on most failures; hSend is reset to 0 after
' closing.
AbortSend:


        FileClose(hSend)
        hSend = 0

        frmCancelSend.DefInstance.Label3.Text = Str(SCount)

        If Not BootVersion Then
            mnuSendText.Enabled = True
            tbrToolbar.Buttons("TransmitTextFile").Enabled = True
            tbrToolbar.Buttons("OpenLogFile").Enabled = True
            'To enable displayed control's button
            tbrToolbar.Buttons("DisplayFile").Enabled = True

            If Not mimicOn Then
                tbrToolbar.Buttons("EmbossFile").Enabled = True
                tbrToolbar.Buttons("Directory").Enabled = True
            End If

            If mnuClearScreen.Enabled Then
                tbrToolbar.Buttons("SaveFile").Enabled = True
            End If
            StartSending = False
        End If
        ' CancelSend is left True after every send that reaches here; it is set back to False only
        ' just before the next transfer starts.
        CancelSend = True

        frmCancelSend.DefInstance.Close()

        ' Text send without mimicOn: waits for Timer3, restarted at 1000 ms, then sends "end".
        If Not SpeedSet And Not BootVersion Then

            Timer3.Enabled = False
            Timer3.Interval = 1000
            Timer3.Enabled = True
            Do While Timer3.Enabled
                System.Windows.Forms.Application.DoEvents()
            Loop

            Call SendCommand2(StartCmd & "end" & EndCmd, 0, False)

        End If

        If Not BootVersion Then
            ' A text send ends with the port command " off" when Echo is set, otherwise " on".
            If Echo Then
                Call SendCommand2(StartCmd & MBPort & " off" & EndCmd, 0, False)
            Else
                Call SendCommand2(StartCmd & MBPort & " on" & EndCmd, 0, False)
            End If
        ElseIf flash_wait > 0 Then
            ' flash_wait 4 gets a single message. Any other nonzero value builds a message from
            ' three fixed lines plus a detail line chosen by flash_wait, with separate tables for
            ' SFX/DIX and hex flashing; unmatched values get a shared line.
            If flash_wait = 4 Then
                MsgBox(LoadResString(offset + 301), MsgBoxStyle.Exclamation, LoadResString(offset + 285))
            Else
                tmpText = LoadResString(offset + 302) & vbCrLf
                tmpText = tmpText & LoadResString(offset + 293) & vbCrLf
                tmpText = tmpText & LoadResString(offset + 303)
                If TestVer > 0 Then
                    Select Case flash_wait
                        Case 3, 11
                            tmpText = tmpText & LoadResString(offset + 304)
                        Case 7
                            tmpText = tmpText & LoadResString(offset + 305)
                        Case 8
                            tmpText = tmpText & LoadResString(offset + 306)
                        Case 9
                            tmpText = tmpText & LoadResString(offset + 307)
                        Case 12
                            tmpText = tmpText & LoadResString(offset + 308)
                        Case 13
                            tmpText = tmpText & LoadResString(offset + 309)
                        Case Else
                            tmpText = tmpText & LoadResString(offset + 310)
                    End Select
                Else
                    Select Case flash_wait
                        Case 5
                            tmpText = tmpText & LoadResString(offset + 307)
                        Case 6
                            tmpText = tmpText & LoadResString(offset + 311)
                        Case 7
                            tmpText = tmpText & LoadResString(offset + 312)
                        Case Else
                            tmpText = tmpText & LoadResString(offset + 310)
                    End Select
                End If
                MsgBox(tmpText, MsgBoxStyle.Exclamation, LoadResString(offset + 285))
            End If
            ' "foff" is sent only when flash_wait is below 4 or equal to 10, and flash_wait is
            ' reset to 0 in either case.
            If flash_wait < 4 Or flash_wait = 10 Then
                flash_wait = 0
                BootIgnored = True
                Call SendCommand2(StartCmd & "foff" & EndCmd, 100, True)
                BootIgnored = False
            Else
                flash_wait = 0
            End If
        End If
220:
        ' A DirRet still at 2 means the directory-dialog path set the display to disconnected; "em
        ' on" and the connected display are restored, then DirRet is cleared.
        If Not embOff And DirRet = 2 Then
            Call SendCommand2(StartCmd & "em on" & EndCmd, 0, False)
            Text1.Enabled = True
            Text1.Text = LoadResString(offset + 109)
            Text1.Enabled = False
            mnuMimicConnect.Enabled = False
            mnuMimicDisconnect.Enabled = True
            imgConnected(1).BringToFront()
        End If
        DirRet = 0

        frmCancelSend.DefInstance.Command1.Visible = True
        DoProcessShow = False
250:
        ' Chat mode switched off for this transfer is switched back on; the ProFinished jumps also
        ' land here.
        If Not BootVersion And ChatOn Then
            mnuChatMode_Click(eventSender, eventArgs)
        End If
    End Sub
End Class
