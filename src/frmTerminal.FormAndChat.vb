' Drives the main terminal window's lifecycle and its chat and embosser toggles for the connected
' device. Load lays out the controls, fills menu and tooltip text from the resource table at
' offset, checks for the braille font and applies saved serial-port settings. Closing reverses
' this by offering to save the screen, leaving chat mode, cancelling a send, disconnecting, and
' closing the port and files. The status images, menu handlers and Alt+keypad input share
' form-level flags such as MBOpen, embOff, mimicOn, ScreenSaved and AltCode. They send device
' commands wrapped in the StartCmd and EndCmd markers set during Load, and Popup handlers simply
' forward to the matching Click handlers.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Reflection
Partial Friend Class frmTerminal
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every step runs under On Error Resume Next, so a failing step such as a missing toolbar
    ''' button or font file is skipped and the rest still initializes. StartCmd and EndCmd must be
    ''' set here before any command is built, since each device command in this file is wrapped as
    ''' StartCmd &amp; text &amp; EndCmd, e.g. "{{em on}}".
    ''' </summary>
    Private Sub frmTerminal_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim j As FontFamily
        Dim s, HandshakeSetting As String
        Dim ret As Integer
        Dim rc As RECT

        ' add to avoid errors on some systems
        On Error Resume Next
        ' Selecting the whole text and replacing it with an empty string clears any designer text
        ' from the terminal box.
        txtTerm.SelectionLength = Len(txtTerm.Text)
        txtTerm.SelectedText = ""
        txtTerm.AutoSize = True
        'Change maximum text box length to zero (0) to receive unlimited number of characters
        txtTerm.MaxLength = 0
        'Specify on which side text box appears with scroll bar
        txtTerm.ScrollBars = RichTextBoxScrollBars.Both
        MemFlash = False
        StartCmd = "{{"
        EndCmd = "}}"
        'get current path
        ChDir(GetPath)
        ' The working directory and drive are both moved to the path GetPath returns, so relative
        ' file operations resolve there.
        ChDrive(GetPath)
        ' Centers the form on the primary screen: left = (screen width - form width) * 0.5, e.g.
        ' (1920 - 800) * 0.5 = 560. The twips conversions cancel out, and only X and Y are
        ' applied, so the size is unchanged.
        DefInstance.SetBounds(CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) * 0.5)), CInt(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) * 0.5)), 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        ' The terminal box sits directly below the toolbar and gets the client height minus
        ' toolbar and status bar, e.g. 600 - 22 - 30 = 548 pixels; Resize repeats the same sum.
        txtTerm.SetBounds(0, tbrToolbar.Height, DefInstance.ClientRectangle.Width, CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(DefInstance.ClientRectangle.Height) - VB6.PixelsToTwipsY(sbrStatus.Height) - VB6.PixelsToTwipsY(tbrToolbar.Height))))
        ret = SendMessage(txtTerm.Handle.ToInt32, &HB2, 0, rc)

        ' Both not-connected images go to the front so the window starts showing device and
        ' embosser as off, matching embOff = True and mimicOn = False below.
        imgNotConnected(0).BringToFront()
        imgNotConnected(1).BringToFront()
        embOff = True
        mimicOn = False
        BufferSize = 0
        Call init_mbterminal(True)

        ' Every caption in this method is looked up as offset plus a fixed index, so all of them
        ' move together when offset changes.
        Me.Text = LoadResString(offset + 100)

        'should check if the braille font is already installed
        For Each j In FontFamily.Families
            If j.Name = "AMILA_SP" Then
                BrlFontInstalled = True
                Exit For
            End If
        Next
        If Not BrlFontInstalled Then
            BrlFontInstalled = (AddFontResource(GetPath & "\AMILANO_SP.TTF") > 0)
        End If

        'Put all necessary strings in the resource file
        'then use it for initialization
        'So we can use this for any language
        mnuFile.Text = LoadResString(offset + 0)
        mnuReceiveFile.Text = LoadResString(offset + 1)


        Call Module1.init_mb()
        mnuDisplayFile.Text = LoadResString(offset + 2)
        mnuSendText.Text = LoadResString(offset + 3)
        mnuEmbossFile.Text = LoadResString(offset + 4)
        mnuChatMode.Text = LoadResString(offset + 5)
        mnuUpgradeMB.Text = LoadResString(offset + 6)
        mnuSaveScreen.Text = LoadResString(offset + 7)
        mnuClearScreen.Text = LoadResString(offset + 8)
        mnuFileExit.Text = LoadResString(offset + 9)
        mnuMountBatten.Text = LoadResString(offset + 11)
        mnuMBConnect.Text = LoadResString(offset + 12)
        mnuMBDisconnect.Text = LoadResString(offset + 13)
        mnuMimicConnect.Text = LoadResString(offset + 14)
        mnuMimicDisconnect.Text = LoadResString(offset + 15)
        mnuMBMemory.Text = LoadResString(offset + 16)
        mnuHelp.Text = LoadResString(offset + 17)
        mnuHelpAbout.Text = LoadResString(offset + 18)
        mnuHelpTopics.Text = LoadResString(offset + 35)

        ' add code to avoid error when toolbar is not found
        tbrToolbar.Buttons("TransmitTextFile").ToolTipText = LoadResString(offset + 86)
        tbrToolbar.Buttons("OpenLogFile").ToolTipText = LoadResString(offset + 84)
        tbrToolbar.Buttons("DisplayFile").ToolTipText = LoadResString(offset + 85)
        tbrToolbar.Buttons("EmbossFile").ToolTipText = LoadResString(offset + 89)
        tbrToolbar.Buttons("SaveFile").ToolTipText = LoadResString(offset + 175)
        tbrToolbar.Buttons("Directory").ToolTipText = LoadResString(offset + 70)

        ToolTip1.SetToolTip(Me.imgNotConnected.Item(0), LoadResString(offset + 132))
        ToolTip1.SetToolTip(Me.imgConnected.Item(0), LoadResString(offset + 132))

        ConnectTime.ToolTipText = LoadResString(offset + 103)

        ' initially disable Upgrade button
        tbrToolbar.Buttons("UpgradeMBSoftware").Visible = False

        ToolTip1.SetToolTip(Me.imgNotConnected.Item(1), LoadResString(offset + 105))
        Me.Text1.Text = LoadResString(offset + 135)
        Me.Text0.Text = LoadResString(offset + 133)
        ' set tool tip here
        sbrStatus.Panels.Item(0).ToolTipText = LoadResString(offset + 28)

        'UPGRADE_WARNING: Preferences property AxMSCom.Settings has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        ' An error skipped earlier in Load is cleared, so the checks below see only their own.
        Err.Clear()
        ' Saved settings live under the executing assembly's name in section Properties; an empty
        ' string means nothing was saved and the port keeps its current settings. If applying a
        ' saved value raises an error, a message is shown and Load stops, leaving Echo, the
        ' Picture1 size and Timer2 unset.
        s = GetSetting(Assembly.GetExecutingAssembly.GetName().Name, "Properties", "Settings", "")
        If s <> "" Then
            AxMSCom.Settings = s
            If Err.Number Then
                MsgBox(ErrorToString(), MsgBoxStyle.Exclamation) : Exit Sub
            End If
        End If

        'UPGRADE_WARNING: Preferences property AxMSCom.Handshaking has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        HandshakeSetting = GetSetting(Assembly.GetExecutingAssembly.GetName().Name, "Properties", "Handshaking", "")
        If HandshakeSetting <> "" Then
            ' The stored handshaking text is converted to a Short and then to the MSComm
            ' enumeration; a non-numeric value raises an error that the check below reports.
            AxMSCom.Handshaking = CType(CShort(HandshakeSetting), MSCommLib.HandshakeConstants)
            If Err.Number Then
                MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If
        ' Echo starts from the saved setting; entering chat mode later forces it off and leaving
        ' chat forces it on.
        Echo = CBool(GetSetting(Assembly.GetExecutingAssembly.GetName().Name, "Properties", "Echo", ""))
        Picture1.SetBounds(0, 0, DefInstance.ClientRectangle.Width, DefInstance.ClientRectangle.Height)
        ' Timer2 is enabled only when every earlier step was reached without one of the early
        ' exits above.
        Timer2.Enabled = True
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Alt+keypad codes are gathered across KeyUp events in AltCode and sent once a key is released
    ''' without Alt held.
    ''' </summary>
    Private Sub frmTerminal_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData keeps the modifier flags above the low 16 bits; dividing by &H10000 yields 1 for
        ' Shift, 2 for Control and 4 for Alt, so Shift And 4 tests Alt.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim en As Boolean
        Dim j As Short
        Dim kc, st As Short
        Const VK_NUMLOCK As Short = 144
        ' if alt pressed
        If (Shift And 4) Then
            'Check current state of Num Lock key
            'UPGRADE_WARNING: GetKeyState has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            st = GetKeyState(VK_NUMLOCK)
            'UPGRADE_WARNING: Bitwise operator usage has changed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="619DD9FE-0AD1-47D5-A515-A11D4DC24EA2"'
            If st And 1 Then
                ' The low bit of GetKeyState for Num Lock is its toggle state; when on, keypad
                ' digits arrive as NumPad0 to NumPad9 and the digit is KeyCode minus NumPad0.
                If KeyCode >= Keys.NumPad0 And KeyCode <= Keys.NumPad9 Then
                    'If Num Lock was on, enable alt codes from a numeric keypad
                    j = (AltCode * 10) + KeyCode - Keys.NumPad0
                    ' Each digit shifts AltCode one decimal place, and results of 256 or more wrap
                    ' by subtracting 256, e.g. AltCode 25 then digit 7 gives 257, kept as 1.
                    ' AltCode therefore stays below 256, and the Short arithmetic stays in range.
                    If j >= 256 Then j = j - 256
                    AltCode = j
                End If
            Else
                ' en records whether the released key is one of the ten keypad navigation keys.
                en = True
                Select Case KeyCode
                    ' With Num Lock off the keypad reports navigation keys, so they are mapped
                    ' back to their digit positions.
                    Case Keys.Insert : kc = 0
                    Case Keys.End : kc = 1
                    Case Keys.Down : kc = 2
                    Case Keys.PageDown : kc = 3
                    Case Keys.Left : kc = 4
                    ' Clear is what keypad 5 reports with Num Lock off.
                    Case Keys.Clear : kc = 5
                    Case Keys.Right : kc = 6
                    Case Keys.Home : kc = 7
                    Case Keys.Up : kc = 8
                    Case Keys.PageUp : kc = 9
                    Case Else
                        en = False
                End Select
                If en Then
                    ''If Num Lock was off, enable ONLY alt 0-9 codes IN PLACE of numeric keypad
                    j = (AltCode * 10) + kc
                    ' Same wraparound as the Num Lock on path, e.g. AltCode 30 then Home (digit 7)
                    ' gives 307, kept as 51.
                    If j >= 256 Then j = j - 256
                    AltCode = j
                End If
            End If
        ElseIf (AltCode > 0) Then
            ' Reached when a key is released with Alt no longer held; a collected value of 0 sends
            ' nothing.
            AlreadySend = True
            ' send the collected alt code
            SendChar(Chr(AltCode Mod 256))
            ' Resetting AltCode starts the next Alt sequence from zero.
            AltCode = 0
        End If
    End Sub
    ''' <summary>
    ''' Cancel starts from the incoming flag and is written back at ExitProc; True assigned to the
    ''' Short becomes -1, which CBool turns back into True.
    ''' </summary>
    Private Sub frmTerminal_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim Cancel As Short = (eventArgs.Cancel)

        ' try to save the screen before terminalclosing

        ProClosed = True
        ' The save prompt appears only when the screen has content to clear, the device is not in
        ' its boot version and the screen was not already saved.
        If mnuClearScreen.Enabled And Not BootVersion And Not ScreenSaved Then
            ret = MsgBox(LoadResString(offset + 107), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, LoadResString(offset + 108))

            If ret = MsgBoxResult.Cancel Then
                'stop here
                Cancel = True
                GoTo ExitProc
            ElseIf ret = MsgBoxResult.Yes Then
                ' try to save it but retry of no file is given or file exist
                mnuSaveScreen_Click(mnuSaveScreen, New System.EventArgs())
                ' again make retry of no file is given or file exist
                ' and check if user cancel
                If ret = MsgBoxResult.Cancel Then
                    'stop here
                    Cancel = True
                    GoTo ExitProc
                End If

            End If
        End If
        ' The chat toggle runs before the disconnect and port close below, so its off commands are
        ' sent while the connection is still open.
        If mnuChatMode.Checked Then
            mnuChatMode_Click(eventSender, eventArgs)
        End If
        ' if send is in progress await its cancel
        If DoProcessShow Then
            ' Setting both flags and closing the cancel dialog signals the running send to stop.
            CancelSend = True
            ProFinished = True
            frmCancelSend.DefInstance.Close()
            DoProcessShow = False
        End If
        If MBOpen Then
            'disconnect
            Call do_mbDisconnect()

        End If
        ' if log file is open try to close it by forcing to cancel
        If AxMSCom.PortOpen Then AxMSCom.PortOpen = False
        ' A nonzero handle means the file is open; resetting it to 0 keeps a later check from
        ' closing it twice.
        If hLogFile Then FileClose(hLogFile) : hLogFile = 0
        If hSend Then FileClose(hSend) : hSend = 0
        ' Mirrors the init_mbterminal(True) call made in Load.
        Call init_mbterminal(False)
ExitProc:
        ' ProClosed is reset on every path, including a cancelled close, so it is set only while
        ' this handler runs.
        ProClosed = False
        eventArgs.Cancel = CBool(Cancel)
    End Sub
    Private Sub frmTerminal_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Dim elen As Integer
        Dim rc As RECT
        ' A minimized window has a zero client size, so the terminal box is resized only when both
        ' dimensions are positive.
        If VB6.PixelsToTwipsX(DefInstance.ClientRectangle.Width) > 0 And VB6.PixelsToTwipsY(DefInstance.ClientRectangle.Height) > 0 Then

            txtTerm.SetBounds(0, tbrToolbar.Height, DefInstance.ClientRectangle.Width, CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(DefInstance.ClientRectangle.Height) - VB6.PixelsToTwipsY(sbrStatus.Height) - VB6.PixelsToTwipsY(tbrToolbar.Height))))
            elen = SendMessage(txtTerm.Handle.ToInt32, &HB2, 0, rc)
        End If
        ' The status frames and text boxes are laid out right to left. Frame1(0) leaves a gap of a
        ' fifth of its width at the right edge, each text box sits flush left of its frame, and
        ' Frame1(1) repeats the gap. E.g. client 1000, frames 100, Text0 150: Frame1(0) at 880,
        ' Text0 at 730, Frame1(1) at 610.
        Me.Frame1.Item(0).Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX((Me.ClientRectangle.Width)) - VB6.PixelsToTwipsX(Me.Frame1.Item(0).Width) * 1.2))
        Me.Text0.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Frame1.Item(0).Left) - VB6.PixelsToTwipsX(Me.Text0.Width)))
        Me.Frame1.Item(1).Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Text0.Left) - VB6.PixelsToTwipsX(Me.Frame1.Item(1).Width) * 1.2))
        Me.Text1.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Frame1.Item(1).Left) - VB6.PixelsToTwipsX(Me.Text1.Width)))
    End Sub

    Private Sub imgConnected_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgConnected.Click
        ' Index 0 is the device connection and index 1 the embosser or mimic link, and clicks are
        ' ignored while StartSending is set. With the device open, index 1 toggles the embosser
        ' through embOpen; otherwise it disconnects the mimic.
        Dim Index As Short = imgConnected.GetIndex(eventSender)
        If StartSending Then Exit Sub
        If Index = 0 Then
            mnuMBDisconnect_Click(mnuMBDisconnect, New System.EventArgs())
        ElseIf MBOpen Then
            embOpen()
        Else
            mnuMimicDisconnect_Click(mnuMimicDisconnect, New System.EventArgs())
        End If
    End Sub

    Private Sub imgNotConnected_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgNotConnected.Click
        ' Mirror of imgConnected_Click for the off-state images: index 0 connects the device, and
        ' index 1 toggles the embosser when the device is open or otherwise connects the mimic.
        Dim Index As Short = imgNotConnected.GetIndex(eventSender)
        If StartSending Then Exit Sub
        If Index = 0 Then
            mnuMBConnect_Click(mnuMBConnect, New System.EventArgs())
        ElseIf MBOpen Then
            embOpen()
        Else
            mnuMimicConnect_Click(mnuMimicConnect, New System.EventArgs())
        End If
    End Sub
    ''' <summary>
    ''' Toggles the embosser using embOff as its current state, and keeps the status text, mimic
    ''' menu items and status image in step with it.
    ''' </summary>
    Private Sub embOpen()
        ' call EMB procedure if open or quite if not
        Dim s As String
        Dim n As Short
        Dim b As Boolean

        ' Nothing changes when DirRet is 2 or the device is in its boot version.
        If DirRet = 2 Or BootVersion = True Then Exit Sub
        If embOff Then
            ' set embosser on
            If MBOpen Then
                ' With the markers from Load this sends {{em on}}; n and b are passed as fresh 0
                ' and False each time.
                s = StartCmd & "em on" & EndCmd
                n = 0
                b = False
                SendCommand2(s, n, b)
                ' Text1 is enabled only while its text changes and is left disabled afterwards.
                Text1.Enabled = True

                Text1.Text = LoadResString(offset + 109)
                Text1.Enabled = False
                mnuMimicConnect.Enabled = False
                mnuMimicDisconnect.Enabled = True
                imgConnected(1).BringToFront()
                embOff = False

                If MBNewVersion And BootVersion Then
                    mnuUpgradeMB.Enabled = False
                    tbrToolbar.Buttons("UpgradeMBSoftware").Enabled = False
                End If
            End If
        ElseIf Not embOff Then
            ' set embosser off
            If MBOpen Then
                ' The off command is sent only with the device open, but the status text, menus
                ' and image below are reset either way.
                s = StartCmd & "em off" & EndCmd
                n = 0
                b = False
                SendCommand2(s, n, b)
            End If
            Text1.Enabled = True

            Text1.Text = LoadResString(offset + 110)
            Text1.Enabled = False
            mnuMimicConnect.Enabled = True
            mnuMimicDisconnect.Enabled = False
            imgNotConnected.Item(1).BringToFront()
            embOff = True
            If MBNewVersion And MBOpen And BootVersion Then
                mnuUpgradeMB.Enabled = True
                tbrToolbar.Buttons("UpgradeMBSoftware").Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opening this menu entry runs the same toggle as clicking it.
    ''' </summary>
    Public Sub mnuChatMode_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuChatMode.Popup
        mnuChatMode_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Checked holds the current chat state, so the branch taken reverses it: checked turns chat
    ''' off, unchecked turns it on. Device commands are skipped while mimicOn is set, but the menu,
    ''' read-only state, status text and Echo still change.
    ''' </summary>
    Public Sub mnuChatMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuChatMode.Click
        'Terminal Mode toggle

        Dim s As String
        Dim n As Short
        Dim b As Boolean
        If mnuChatMode.Checked Then 'On

            If Not mimicOn Then

                ' A version string starting with M or V, with Option2 above 0, gets the {{chat}}
                ' command, and realChat records the new state; a usb port additionally gets {{usb
                ' off}}. Any other device gets only the port command, e.g. {{usb off}} when MBPort
                ' is usb.
                If (Mid(VerStr, 1, 1) = "M" Or Mid(VerStr, 1, 1) = "V") And Option2 > 0 Then
                    s = StartCmd & "chat" & EndCmd
                    n = 0
                    b = False
                    SendCommand3(s, n, b)
                    realChat = False
                    If MBPort = "usb" Then
                        s = StartCmd & MBPort & " off" & EndCmd
                        n = 0
                        b = False
                        SendCommand3(s, n, b)
                    End If
                Else
                    s = StartCmd & MBPort & " off" & EndCmd
                    n = 0
                    b = False
                    SendCommand3(s, n, b)
                End If
            End If
            mnuChatMode.Checked = False
            ' Outside chat the terminal is read-only and Echo is on, and TestVer returns to 0.
            txtTerm.ReadOnly = True
            sbrStatus.Panels.Item(0).Text = LoadResString(offset + 111)
            TestVer = 0
            Echo = True
        Else
            'check MB connected

            If Not mimicOn Then

                ' Same device test as the off branch, now sending the on form, e.g. {{usb on}}
                ' when MBPort is usb.
                If (Mid(VerStr, 1, 1) = "M" Or Mid(VerStr, 1, 1) = "V") And Option2 > 0 Then
                    s = StartCmd & "chat" & EndCmd
                    n = 0
                    b = False
                    SendCommand3(s, n, b)
                    realChat = True
                    If MBPort = "usb" Then
                        s = StartCmd & MBPort & " on" & EndCmd
                        n = 0
                        b = False
                        SendCommand3(s, n, b)
                    End If
                Else
                    s = StartCmd & MBPort & " on" & EndCmd
                    n = 0
                    b = False
                    SendCommand3(s, n, b)
                End If
            End If

            ' For ValidLanguage 24 the test strings are emptied and TestVer is set to 1 each time
            ' chat starts.
            If ValidLanguage = 24 Then
                test1_str = ""
                test2_str = ""
                TestVer = 1
            End If
            mnuChatMode.Checked = True
            txtTerm.ReadOnly = False
            sbrStatus.Panels.Item(0).Text = LoadResString(offset + 112)
            Echo = False
        End If
    End Sub
    ''' <summary>
    ''' Opening this menu entry clears the screen as a click would.
    ''' </summary>
    Public Sub mnuClearScreen_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuClearScreen.Popup
        mnuClearScreen_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Yes saves and then clears, No clears without saving, and Cancel leaves the screen untouched.
    ''' </summary>
    Public Sub mnuClearScreen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuClearScreen.Click
        'Clears Screen only if Screen had earlier been saved
        If Not ScreenSaved Then
            ret = MsgBox(LoadResString(offset + 178), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, LoadResString(offset + 76))
            If ret = MsgBoxResult.Yes Then
                mnuSaveScreen_Click(mnuSaveScreen, New System.EventArgs())
                If ret = MsgBoxResult.Cancel Then GoTo ExitProc
            ElseIf ret = MsgBoxResult.Cancel Then
                GoTo ExitProc
            End If
        End If
        ' After clearing there is nothing left to save, so the screen counts as saved and the save
        ' and clear commands are disabled.
        txtTerm.Text = ""
        txtTerm.SelectionStart = 0
        ScreenSaved = True
        mnuClearScreen.Enabled = False
        mnuSaveScreen.Enabled = False
        tbrToolbar.Buttons("SaveFile").Enabled = False

ExitProc:
    End Sub
    ''' <summary>
    ''' While a send is in progress this cancels the send instead of closing the log; otherwise it
    ''' closes the log and re-enables the receive and display commands.
    ''' </summary>
    Private Sub mnuCloseLog_Click(ByVal show As Boolean)
        If DoProcessShow = True Then
            Dim s As String
            Dim n As Short
            Dim b As Boolean
            ' if acknoloedgement is selected the sender need to know if we cancel send
            If ReceiveNoEcho Then
                ' When ReceiveNoEcho is set, {{a}} goes out before CancelSend is set.
                s = StartCmd & "a" & EndCmd
                n = 0
                b = False
                SendCommand3(s, n, b)
            End If
            ' to stop send
            CancelSend = True
            ' Returning here leaves the log file open and the menus unchanged.
            Exit Sub
        End If
        ' close open log file

        FileClose(hLogFile) : hLogFile = 0

        ' show False leaves the terminal read-only; show True makes it editable again only when
        ' chat mode is on.
        If Not show Then
            txtTerm.ReadOnly = True
        Else
            If mnuChatMode.Checked Then txtTerm.ReadOnly = False
        End If
        mnuReceiveFile.Enabled = True
        tbrToolbar.Buttons("OpenLogFile").Enabled = True
        mnuDisplayFile.Enabled = True
        tbrToolbar.Buttons("DisplayFile").Enabled = True
    End Sub

    ''' <summary>
    ''' Opening this menu entry runs the display-file click handler.
    ''' </summary>
    Public Sub mnuDisplayFile_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDisplayFile.Popup
        mnuDisplayFile_Click(eventSender, eventArgs)
    End Sub


End Class
