' Receives serial data for the terminal window, filters it, and then shows, logs or collects it.
' It also turns keystrokes into characters sent out of the port. AxMSCom_OnComm turns each
' received chunk into text and routes it to ShowData, to ShowData3, to a boot handshake flag or to
' SendKeys, depending on GoodPort, BootVersion and the ValidLanguage 24 test mode. ShowData shares
' class-level flags such as WaitCmd, DoDir, DisplayFile, MimicDisplay, MemFlash and ReceiveNoEcho
' with the rest of the form. It restarts Timer4 on each chunk, so Timer4_Tick ends a directory
' listing or file display once data stops arriving. The key handlers send through SendChar, which
' uses Timer3 as its timeout, and KorCount and AlreadySend pair each sent keystroke with one later
' receive event that is skipped.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTerminal
	Inherits System.Windows.Forms.Form
	
	'******************************************************************************************
	'* show_data: This is to put data into the screen.                                        *
	'* Remarks:                                                                               *
	'*                              This is part of MB_Comm                                   *
	'*   Input:                                                                               *
	'*              byval Data As String                                                      *
	'*                      Data -- The data string expected to display                       *
	'*   Returns:                                                                             *
	'*                                                                                        *
	'*   An error handler will be used for the case of 'Buffer Overflow'!  RTB control       *
	'*         only allows 32767 chars to be filled in its buffer.                            *
	'*   And when Mimic is display file only, the communication channel is disconnected, if   *
	'*   the text length of RTB is greater than 32767, the error handler will be triggered   *
	'*   I won't let it come up to bother you. I won't display anything to pause a command,  *
	'*   but simply pass the displayfile parameter to make MB display '{d F:\directory}'. At  *
	'*   the same time, Mimic automatically refresh the screen for you and keep going on      *
	'*   display until finished.                                                              *
	'*                                                                                        *
	'******************************************************************************************
	
	Private Sub ShowData(ByRef Data As String)
		' Static locals keep their values between calls.
		Static i, cc As Short
		Static achar, s1 As String
		Static tt As Long
		Static pc_code As Short
		
		' Any error jumps to err_handler, which only acts on error number 28 while a file or mimic
		' display runs; every other error just ends the call at that point.
		On Error GoTo err_handler
		
		' err_handler sets MBTest while it pauses a display, so data arriving during the pause
		' only sets MBOk and is neither shown nor logged.
		If MBTest Then
			MBOk = True
			Exit Sub
		End If
		
		' There are three paths. During a file or mimic display the text is filtered at the
		' current text length. During a command reply or file transfer the display is skipped.
		' Otherwise the caret is first moved to the end of the box so the later SelectedText
		' assignment appends.
		If Not (DisplayFile > 1 Or MimicDisplay) Then
			If WaitCmd = False And SendFile = False And ReceiveFile = False Then
				If MemFlash = False Then
					tt = Len(txtTerm.Text)
					' The box is capped: once it holds more than 32768 characters the oldest 2048
					' are dropped, so a length of 33000 becomes 30952.
					If tt > 32768 Then
						txtTerm.Text = Mid(txtTerm.Text, 2049)
						tt = Len(txtTerm.Text)
					End If
					txtTerm.SelectionStart = tt
				Else
					' MemFlash skips the backspace and line-ending steps and, at L1, the brace
					' filter; the raw chunk is then only counted under ReceiveNoEcho or written to
					' the log.
					GoTo L1
				End If
			Else
				' While a command reply, a file send or a file receive is in progress the text is
				' not displayed; replies are collected in TmpStr at L10, and the log gets the data.
				s1 = Data
				GoTo L10
			End If
		Else
			tt = Len(txtTerm.Text)
		End If
		
		' Each backspace (character code 8) erases the character before it inside the chunk, so
		' "abc" & Chr(8) & "d" becomes "abd". A backspace at the very start has nothing to erase
		' in the chunk, so it selects the last character already in the box, and the display step
		' later overwrites it.
		Do While True
			cc = InStr(Data, Chr(8))
			If cc Then
				If cc = 1 Then
					If tt > 0 Then
						txtTerm.SelectionStart = tt - 1
						txtTerm.SelectionLength = 1
					End If
					Data = Mid(Data, cc + 1)
				Else
					Data = VB.Left(Data, cc - 2) & Mid(Data, cc + 1)
				End If
			Else
				Exit Do
			End If
		Loop 
		
		' All line feeds are removed first, and the next loop inserts one after every carriage
		' return. Any mix of CR, LF and CR LF therefore ends up as CR LF: "a" & vbCr & vbLf & "b"
		' & vbLf & "c" becomes "a" & vbCrLf & "bc".
		Do While True
			cc = InStr(Data, Chr(10))
			If cc Then
				Data = VB.Left(Data, cc - 1) & Mid(Data, cc + 1)
			Else
				Exit Do
			End If
		Loop 
		
		cc = 1
		Do While True
			cc = InStr(cc, Data, Chr(13))
			If cc Then
				Data = VB.Left(Data, cc) & Chr(10) & Mid(Data, cc + 1)
				' The next search starts at the inserted line feed, past this carriage return, so
				' the same carriage return is never found twice.
				cc = cc + 1
			Else
				Exit Do
			End If
		Loop 
		
L1: 
		If MemFlash Then
			s1 = Data
		Else
			' The brace filter removes in-band codes of the form "{PC", one character, "}" from
			' the text. preStr and preLen are not locals, so a sequence split across two received
			' chunks is still recognised.
			cc = 0
			i = Len(Data)
			s1 = ""
			
			Do While cc < i
				cc = cc + 1
				achar = Mid(Data, cc, 1)
				' A new "{" flushes any candidate already held as plain text and starts a fresh
				' one.
				If achar = "{" Then
					s1 = s1 & preStr
					preStr = "{"
					preLen = 1
				Else
					' preLen 4 means "{" plus three characters are held, and the next character
					' decides. For "{PC" & Chr(253) & "}" the code is 253 and only ReceiveFinished
					' is set; none of the five characters reach s1.
					If preLen = 4 Then
						If achar = "}" Then
							If VB.Left(preStr, 3) = "{PC" Then
								pc_code = Asc(VB.Right(preStr, 1))
								If pc_code = 253 Then 
                                    ReceiveFinished = True
                                ElseIf pc_code = 252 Then 
                                    ' Codes 252 and 251 put character codes 0 and 26 into the text
                                    ' in place of the whole sequence.
                                    s1 = s1 & Chr(0)
                                ElseIf pc_code = 251 Then 
                                    s1 = s1 & Chr(26)
                                Else
                                    ' Any other code sets the command delimiters this form puts
                                    ' around commands: codes 0, 17 and 26 give doubled braces, all
                                    ' others give single braces.
                                    If pc_code = 0 Or pc_code = 17 Or pc_code = 26 Then
                                        StartCmd = "{{"
                                        EndCmd = "}}"
                                    Else
                                        StartCmd = "{"
                                        EndCmd = "}"
                                    End If
                                    If pc_code = 17 Then
                                        DevInfo(4) = 1
                                        TaiwanSpecial = True
                                    Else
                                        TaiwanSpecial = False
                                    End If
                                    ' When ValidLanguage is 17, DevInfo(4) is rewritten again: 10
                                    ' becomes 1, and any other value becomes 0, including the 1
                                    ' set just above for code 17.
                                    If ValidLanguage = 17 Then
                                        If DevInfo(4) = 10 Then
                                            DevInfo(4) = 1
                                        Else
                                            DevInfo(4) = 0
                                        End If
                                    End If
                                End If
							Else
								s1 = s1 & preStr & achar
							End If
						Else
							s1 = s1 & preStr & achar
						End If
						preStr = ""
						preLen = 0
					Else
						If preLen > 0 Then
							' A space or carriage return inside a candidate ends it, and the held
							' text is emitted unchanged with that character.
							If achar = " " Or achar = Chr(13) Then
								s1 = s1 & preStr & achar
								preStr = ""
								preLen = 0
							Else
								preStr = preStr & achar
								preLen = preLen + 1
							End If
						Else
							s1 = s1 & achar
						End If
					End If
				End If
			Loop 
		End If
		
		' With ReceiveNoEcho the text is not shown, and SCount counts received characters. In boot
		' mode the cancel dialog advances in 5000 steps, at most one per chunk: SCount 12000 with
		' FLength 5000 moves FLength to 10000. Disabling and re-enabling Timer4 restarts its
		' countdown.
		If ReceiveNoEcho Then
			Timer4.Enabled = False
			SCount = SCount + Len(s1)
			If BootVersion And ((SCount - FLength) >= 5000) Then
				FLength = FLength + 5000
				frmCancelSend.DefInstance.Label3.Text = Str(FLength)
				frmCancelSend.DefInstance.ProgressBar1.Value = FLength
			End If
            ' The 2000 ms interval is set only in mimic or boot mode; otherwise the interval last
            ' set elsewhere stays in force.
            If mimicOn Or BootVersion Then
                Timer4.Interval = 2000
            End If
			Timer4.Enabled = True
		Else
			If Not MemFlash Then
				' A read-only box receives nothing. Otherwise s1 replaces the current selection,
				' which is either the caret at the end or the character a leading backspace
				' selected.
				If Not txtTerm.ReadOnly Then
					back_screen_string(s1)
					txtTerm.SelectedText = s1
				End If
			End If
		End If
		
L10: 
		' During a command reply the chunk in Data, not the brace-filtered s1, is appended to
		' TmpStr for the waiting caller. For a directory listing each chunk pushes Timer4 back by
		' one second, so Timer4_Tick clears DoDir and WaitCmd after a one-second gap.
		If WaitCmd Then
			If DoDir Then
				Timer4.Enabled = False
				Timer4.Interval = 1000
				Timer4.Enabled = True
			End If
			TmpStr = TmpStr & Data
		Else
			' hLogFile 0 means no log is open. The log gets s1, which on the skip-display path is
			' the chunk exactly as received.
			If hLogFile <> 0 Then
                cc = vbCancel
                ' cc starts at vbCancel, so a pass with no error ends the loop
                ' after one write; only Retry repeats the write, and Cancel closes the log before
                ' leaving. A failed write is caught here, not by err_handler.
                On Error Resume Next
                Do
                    Err.Clear()
                    back_screen_string(s1)
                    FilePut(hLogFile, s1)
                    If Err.Number Then
                        cc = MsgBox(ErrorToString(), MsgBoxStyle.Critical + MsgBoxStyle.RetryCancel)
                        If cc = vbCancel Then
                            mnuCloseLog_Click(True)
                        End If
                    End If
                Loop Until cc = vbCancel
                On Error GoTo err_handler
			End If
		End If
		If Not MemFlash Then
			' In display mode every chunk restarts a 5 second Timer4 countdown, and Timer4_Tick
			' ends the display and restores the menus once no data arrives for that long.
			If DisplayFile > 1 Or MimicDisplay Then
				Timer4.Enabled = False
				Timer4.Interval = 5000
				Timer4.Enabled = True
			Else
				txtTerm.SelectionStart = Len(txtTerm.Text)
			End If
		End If
		Exit Sub
		
err_handler: 
		' Error 28 during a display pauses output. StartCmd & "a" is sent, incoming chunks are
		' discarded through MBTest, and events are pumped until Timer4 ticks after 2 s and
		' disables itself.
		If (Err.Number = 28) Then
			If (DisplayFile > 1 Or MimicDisplay) Then
				MBTest = True
				SendCommand3(StartCmd & "a", 0, False)
				Timer4.Enabled = False
				Timer4.Interval = 2000
				Timer4.Enabled = True
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				While Timer4.Enabled
					System.Windows.Forms.Application.DoEvents()
				End While
				MBTest = False
			End If
		End If
	End Sub
	
	''' <summary>
	''' AxMSCom_OnComm calls this instead of ShowData when GoodPort is false, passing the chunk
	''' uppercased; it is only appended to TmpStr, with nothing shown or logged.
	''' </summary>
	Private Sub ShowData3(ByRef Data As String)
		'******************************************************************************************
		'* This is used to cycle a string to process all data received from MB by calling         *
		'*      ShowData subroutine.                                                              *
		'*   Input:                                                                               *
		'*              byval Data As string                                                      *
		'*                      Data -- The data string expected to display                       *
		'*                                                                                        *
		'*   Output:                                                                              *
		'*              TmpStr -- Store(Accumulate) the	data						                    *
		'*                                                                                        *
		'* Date:        8/29/95                                                                   *
		'******************************************************************************************
		Dim i As Short
		Static Le As Short
		Static CheckByte As Short
		Dim s1 As String
		
		Le = Len(Data)
		CheckByte = Asc(Mid(Data, 1, 1))
		If Le > 1 Then
			CheckByte = Asc(Mid(Data, 2, 1))
		End If
		TmpStr = TmpStr & Data
	End Sub
	
	Private Sub AxMSCom_OnComm(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AxMSCom.OnComm
		'**************************************************************************************************
        '* Description:                                                                                    *
        '*              This is OnComm of MSCom.                                                           *
        '*                                                                                                 *
        '* Date Created:              Date Last Modified:                                                  *
        '* 8/29/95                    11/29/95                                                             *
        '**************************************************************************************************
		Dim i, sflen As Short
		Dim XtmpStr As String
		Dim sfByte() As Byte
		Dim sf_cc As String
		
		ReDim sfByte(1024)
		XtmpStr = vbNullString
		
		'Do not call these functions within this subroutine
		'WRITELOG,WLOG2,WLOG3,WLOG4,ErrHandle
		
		'************************************************************************
		' Process Input(Data Available ) event, which triggers when reading data *
		'************************************************************************
		Select Case AxMSCom.CommEvent
			' Other CommEvent values are ignored.
			Case 2
				sfByte = AxMSCom.Input
				i = 0
				' Each byte becomes one character through Chr, and zero bytes become "?", so the
				' text passed on never holds a null; an empty read returns at once.
				sflen = sfByte.GetLength(0)
				If sflen = 0 Then Exit Sub
				Do While i < sflen
					sf_cc = Chr(sfByte(i))
					If Asc(sf_cc) = 0 Then
						XtmpStr = XtmpStr & "?"
					Else
						XtmpStr = XtmpStr & sf_cc
					End If
					i = i + 1
				Loop 
				
				' A port not marked good only has its replies collected by ShowData3.
				If GoodPort Then
					' In boot mode, while a permission or flash reply is awaited, the code of the
					' first received character is stored in get_permission, or else in flash_wait.
					' The rest of the chunk is dropped and nothing is shown.
					If (BootVersion And (flash_wait Or get_permission)) Then
						If get_permission Then
							get_permission = Asc(XtmpStr)
						Else
							flash_wait = Asc(XtmpStr)
						End If
					Else
						' In the ValidLanguage 24 test mode each key the key handlers send raises
						' KorCount, and each chunk received while it is above zero only lowers it.
						' Later chunks are typed into the focused window with SendKeys.SendWait
						' one character at a time. Timer2 is enabled, which holds back KeyPress
						' and KeyUp sends until it ticks.
						If ValidLanguage = 24 And TestVer = 1 Then
							If KorCount > 0 Then
								KorCount = KorCount - 1
							Else
								sflen = sfByte.GetLength(0)
								i = 0
								Timer2.Enabled = True
								Do While i < sflen
									sf_cc = Chr(sfByte(i))
									If Asc(sf_cc) = 0 Then
										sf_cc = "?"
									Else
										' ^, +, %, ~, braces, parentheses and brackets have
										' special meanings to SendKeys; wrapping them in braces
										' makes SendKeys type them as literal characters.
										Select Case sf_cc
											Case "^"
												sf_cc = "{^}"
												Exit Select
											Case "+"
												sf_cc = "{+}"
												Exit Select
											Case "%"
												sf_cc = "{%}"
												Exit Select
											Case "~"
												sf_cc = "{~}"
												Exit Select
											Case "{", "}", "(", ")", "[", "]"
												sf_cc = "{" & sf_cc & "}"
												Exit Select
										End Select
									End If
									SendKeys.SendWait(sf_cc)
									test2_str = test2_str & sf_cc
									i = i + 1
								Loop 
							End If
						Else
							ShowData(XtmpStr)
						End If
					End If
				Else
					ShowData3(VB.StrConv(XtmpStr, vbUpperCase))
				End If
		End Select
	End Sub
	
	'UPGRADE_WARNING: Event tbrToolbar.ButtonClick may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub tbrToolBar_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.IToolbarEvents_ButtonClickEvent) Handles tbrToolbar.ButtonClick
'********************************************************************************************
'* Description: Assign Functionality of Tool Bar Buttons                                    *
'*                                                                                          *
'* Parameters: Standard                                                                     *
'*                                                                                          *
'* Returns:   none                                                                          *
'*                                                                                          *
'* Assumptions: none                                                                        *
'*                                                                                          *
'* Effects: none                                                                            *
'*                                                                                          *
'* Date: 5/7/96                                                                             *
'*                                                                                          *
'* Inputs: MENU.FRM 5/7/96                                                                  *
'********************************************************************************************
        On Error Resume Next

        ' Each toolbar key runs the menu handler as if its item were clicked: "OpenLogFile" runs
        ' mnuReceiveFile_Click and "Directory" runs mnuMBMemory_Click. Unknown keys do nothing,
        ' and On Error Resume Next drops any error escaping a handler.
        Select Case [eventArgs].button.Key
            Case "OpenLogFile"
                mnuReceiveFile_Click(mnuReceiveFile, New System.EventArgs())
            Case "DisplayFile"
                mnuDisplayFile_Click(mnuDisplayFile, New System.EventArgs())
            Case "SaveFile"
                mnuSaveScreen_Click(mnuSaveScreen, New System.EventArgs())
            Case "TransmitTextFile"
                mnuSendText_Click(mnuSendText, New System.EventArgs())
            Case "EmbossFile"
                mnuEmbossFile_Click(mnuEmbossFile, New System.EventArgs())
            Case "Directory"
                mnuMBMemory_Click(mnuMBMemory, New System.EventArgs())
            Case "UpgradeMBSoftware"
                mnuUpgradeMB_Click(mnuUpgradeMB, New System.EventArgs())
        End Select


    End Sub
	
	''' <summary>
	''' Timer2 is started by AxMSCom_OnComm and by KeyPress in ValidLanguage 24 mode, and it stops
	''' itself on its first tick. Picture1 is shown again only when neither disconnect menu is
	''' enabled.
	''' </summary>
	Private Sub Timer2_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer2.Tick
		
		If Not mnuMBDisconnect.Enabled And Not mnuMimicDisconnect.Enabled Then
			Picture1.Visible = True
		End If
		
		Timer2.Enabled = False
	End Sub
	
	''' <summary>
	''' SendChar arms Timer3 at 500 ms as its send timeout. Whoever armed it, the tick stops it,
	''' puts the interval back to 1000 ms and clears WaitCmd. After a SendChar that finishes early
	''' the timer is still running, so this still happens later.
	''' </summary>
	Private Sub Timer3_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer3.Tick
		Timer3.Enabled = False
		Timer3.Interval = 1000
		WaitCmd = False
	End Sub
	
	
	Private Sub Timer4_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer4.Tick
		Dim s1 As String
		
		' A directory listing ends after one quiet second, set by ShowData, which releases the
		' caller waiting on WaitCmd.
		If DoDir Then
			DoDir = False
			WaitCmd = False
		Else
			If DisplayFile > 1 Or MimicDisplay Then
				If Not MimicDisplay Then
					' For a file display DisplayFile carries an extra 2 while running. A remainder
					' above 0 means "em on" is sent back and embOff cleared: 3 gives 1 and sends
					' it, 2 gives 0 and sends nothing. With Echo set, a second command, MBPort
					' followed by " off", is sent.
					DisplayFile = DisplayFile - 2
					If DisplayFile > 0 Then
						s1 = StartCmd & "em on" & EndCmd
						SendCommand3(s1, 0, False)
						embOff = False
					End If
					If Echo Then
						s1 = StartCmd & MBPort & " off" & EndCmd
						SendCommand3(s1, 0, False)
					End If
					DisplayFile = 0
					' embOff decides which mimic menu comes back: when it is clear Disconnect is
					' enabled, and when it is set Connect is enabled.
					If Not embOff Then
						mnuMimicDisconnect.Enabled = True
					Else
						mnuMimicConnect.Enabled = True
					End If
					tbrToolbar.Buttons.Item("EmbossFile").Enabled = True
					tbrToolbar.Buttons.Item("Directory").Enabled = True
					mnuEmbossFile.Enabled = True
					mnuMBMemory.Enabled = True
					mnuMBDisconnect.Enabled = True
				Else
					mnuMimicDisconnect.Enabled = True
				End If
				tbrToolbar.Buttons.Item("DisplayFile").Enabled = True
				tbrToolbar.Buttons.Item("OpenLogFile").Enabled = True
				tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = True
				' Outside chat mode the box returns to read-only, which also makes ShowData stop
				' writing into it.
				If Not mnuChatMode.Checked Then txtTerm.ReadOnly = True
				mnuDisplayFile.Enabled = True
				mnuReceiveFile.Enabled = True
				mnuSendText.Enabled = True
				mnuFileExit.Enabled = True
				mnuChatMode.Enabled = True
				mnuHelpAbout.Enabled = True
				' Save and Clear are re-enabled only when the box holds text.
				If Len(txtTerm.Text) > 0 Then
					tbrToolbar.Buttons.Item("SaveFile").Enabled = True
					mnuClearScreen.Enabled = True
					mnuSaveScreen.Enabled = True
				End If
				StartSending = False
				MimicDisplay = False
				txtTerm.SelectionStart = Len(txtTerm.Text)
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			End If
		End If
		' Every tick, whichever branch ran, leaves Timer4 stopped, so it acts once per quiet gap
		' until ShowData restarts it.
		Timer4.Enabled = False
	End Sub
	
	Private Function SendChar(ByVal chstr As String) As Boolean
		Dim i As Short
		Dim FullCircle As Boolean
		
		' With Echo set nothing is sent and the function returns False.
		If Echo Then Exit Function
		
		SendChar = False
		' The loop runs once, for port index 0 only.
		For i = 0 To 0
			If ValidPort(i) Then
				If Not checkIgn Then
					' checkIgn is set by KeyUp around F1 and F2 and keeps those codes out of
					' scan_screen_string. Otherwise the character is passed to it when AltCode is
					' 0 or ValidLanguage is 14.
					If AltCode = 0 Or ValidLanguage = 14 Then scan_screen_string(chstr)
				End If
				
				' With ValidLanguage 17 in real chat, character code 241 goes out as 240 unless
				' polSpecial is set. KeyUp sets polSpecial for F1, so F1 sends 241 unchanged; the
				' flag is cleared after every send.
				If Asc(chstr) = 241 And ValidLanguage = 17 And realChat And Not polSpecial Then
					chstr = Chr(240)
				End If
				
				AxMSCom.Output = chstr
				polSpecial = False
				
				test1_str = test1_str & chstr
				' Events are pumped until the output buffer is empty and the handshake line is up,
				' or until Timer3 ticks and disables itself. The handshake line is DSR, or CTS
				' when MBPort is "s1".
				Timer3.Enabled = False
				Timer3.Interval = 500
				Timer3.Enabled = True
				Do 
					FullCircle = True
					System.Windows.Forms.Application.DoEvents()
					If MBPort <> "s1" Then
						FullCircle = FullCircle And AxMSCom.OutBufferCount = 0 And AxMSCom.DSRHolding
					Else
						FullCircle = FullCircle And AxMSCom.OutBufferCount = 0 And AxMSCom.CTSHolding
					End If
				Loop Until FullCircle Or Not Timer3.Enabled
				
				' The result is True when the write finished before the timeout and False when
				' Timer3 ran out first.
				SendChar = Timer3.Enabled
				If mimicOn Then Exit For
			End If
		Next i
	End Function
	
	''' <summary>
	''' Shows the time since StartTime as hh:mm:ss with a trailing space: 1 h 5 min 9 s gives
	''' "01:05:09 ". TimeSpan.Hours excludes whole days, so 25 hours shows as "01".
	''' </summary>
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		Dim ho As TimeSpan
		Dim s1 As String
		
		ho = Date.Now.Subtract(StartTime)
		s1 = vbNullString
		If ho.Hours < 10 Then s1 = "0"
		s1 = s1 & ho.Hours & ":"
		If ho.Minutes < 10 Then s1 = s1 & "0"
		s1 = s1 & ho.Minutes & ":"
		If ho.Seconds < 10 Then s1 = s1 & "0"
		s1 = s1 & ho.Seconds & " "
		ConnectTime.Text = s1
	End Sub
	
	''' <summary>
	''' StartTime is the reference Timer1_Tick measures from, and focus returns to the terminal box
	''' so typing goes there.
	''' </summary>
	Private Sub StartTiming()
		StartTime = Date.Now
		txtTerm.Focus()
		Timer1.Enabled = True
	End Sub
	
	Private Sub StopTiming()
		' Timer1 is stopped before the label is blanked, so no later tick writes the clock back.
		Timer1.Enabled = False
		ConnectTime.Text = ""
	End Sub
	
	Private Sub CancelPicture()
		Picture1.Visible = False
	End Sub
	
	Private Sub RestorePicture()
		Picture1.Visible = True
	End Sub
	
	Private Sub txtTerm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTerm.TextChanged
'**************************************************************************************************************************
'* Description: Set flag (ScreenSaved) if there is a screen change, but we don't want to save receiving messages,        *
'*                  and put the scrolling down                                                                            *
'*                                                                                                                        *
'* 08/09/95                                                                                                               *
'**************************************************************************************************************************
		If StartSending Or (ValidLanguage = 24 And TestVer = 1) Then
			ScreenSaved = False
		Else
			' mnuClearScreen.Enabled records whether the box had text. The first text enables
			' Clear and Save and marks the screen unsaved, and emptying the box disables them
			' again. Later changes while text remains do not reset ScreenSaved.
			If Not mnuClearScreen.Enabled Then
				If Len(txtTerm.Text) > 0 Then
					mnuClearScreen.Enabled = True
					mnuSaveScreen.Enabled = True
					tbrToolbar.Buttons.Item("SaveFile").Enabled = True
					ScreenSaved = False
				End If
			ElseIf txtTerm.Text = "" Then 
				mnuClearScreen.Enabled = False
				mnuSaveScreen.Enabled = False
				tbrToolbar.Buttons.Item("SaveFile").Enabled = False
			End If
		End If
	End Sub
	
	Private Sub txtTerm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTerm.KeyDown
'****************************************************************************************************
'* Subroutine:  Event  KeyDown                                                                      *
'*                                                                                                  *
'* Parameters:  vbKeyBack / vbKeyHome                                                               *
'*                                                                                                  *
'* Returns:  Rid KeyCode                                                                            *
'*                                                                                                  *
'* Remark:                                                                                          *
'*                                                                                                  *
'* Modified:   04/29/96                                                                             *
'* Inputs:  HOME.FRM  04/19/95                                                                      *
'****************************************************************************************************
		' When connected, Backspace is not applied to the local text; in real chat Enter is not
		' applied either.
		If e.KeyValue = System.Windows.Forms.Keys.Back And (Connected > 0 Or mimicOn) Then
			e.Handled = True
		End If
		
		If e.KeyValue = System.Windows.Forms.Keys.Enter And realChat Then
			e.Handled = True
		End If

    End Sub
	
	
	Private Sub txtTerm_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTerm.KeyPress
'****************************************************************************************************
'* Subroutine:  Event  KeyPress                                                                     *
'*                                                                                                  *
'* Parameters:  vbKeyBack / vbKeyHome                                                               *
'*                                                                                                  *
'* Returns:  Rid KeyCode                                                                            *
'*                                                                                                  *
'* Remark:                                                                                          *
'*                                                                                                  *
'* Modified:   06/07/96                                                                             *
'* Inputs:  HOME.FRM  04/19/95                                                                      *
'****************************************************************************************************
		
		Dim a_byte As Short
		
		a_byte = Asc(e.KeyChar)
		
		' In boot mode with TestVer 0 every typed key is swallowed.
		If BootVersion And TestVer = 0 Then
			a_byte = 0
		Else
			If Connected > 0 Or mimicOn Then
				' Escape sends the command start instead of itself: one "{", or two when StartCmd
				' is "{{". When offset is 18000 it also sets AlreadySend, so the next key is not
				' sent.
				If a_byte = 27 And Not mimicOn Then
					If offset = 18000 Then AlreadySend = True
					Call SendChar("{")
					If Len(StartCmd) > 1 Then Call SendChar("{")
				Else
					' AlreadySend makes one following keypress go unsent and then clears itself.
					' While Timer2 runs, keys are not sent either, and each clears AlreadySend. In
					' ValidLanguage 24 chat mode each sent key sets AlreadySend, adds one chunk
					' for OnComm to skip and starts Timer2.
					If Not AlreadySend And Not Timer2.Enabled Then
						If ValidLanguage = 24 And mnuChatMode.Checked Then
							KorCount = KorCount + 1
							Timer2.Enabled = True
							AlreadySend = True
						End If
						Call SendChar(Chr(a_byte))
					Else
						AlreadySend = False
					End If
				End If
				
				' Unless Echo and chat mode are both on, the caret moves to the end, and with
				' TestVer 0 the key is kept out of the box. With both on the key is always kept
				' out.
				If Not Echo Or Not mnuChatMode.Checked Then
					If TestVer = 0 Then a_byte = 0
					txtTerm.SelectionStart = Len(txtTerm.Text)
				Else
					a_byte = 0
				End If
			End If
		End If
		
		' A zero a_byte marks the key handled, so the text box does not insert it.
		If a_byte = 0 Then e.Handled = True
	End Sub
	
	Private Sub txtTerm_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTerm.KeyUp
'****************************************************************************************************
'* Subroutine:  Event  KeyUp                                                                        *
'*                                                                                                  *
'* Parameters:  vbKeyEND / vbKeyF1                                                                  *
'*                                                                                                  *
'* Returns: none                                                                                    *
'*                                                                                                  *
'* Remark:                                                                                          *
'*                                                                                                  *
'* Modified:   04/30/96 & 5/17/96                                                                   *
'* Inputs:  HOME.FRM  04/19/95                                                                      *
'****************************************************************************************************
		
		Dim KeyCode As System.Windows.Forms.Keys
		Dim Shift As Short
		
		KeyCode = (e.KeyCode)
		' KeyData keeps modifier flags from bit 16 up, so dividing by &H10000 leaves 0 only when
		' no Shift, Ctrl or Alt is held.
		Shift = e.KeyData \ &H10000
		
		If (KeyCode = System.Windows.Forms.Keys.End Or KeyCode = System.Windows.Forms.Keys.F1 Or KeyCode = System.Windows.Forms.Keys.F2) And Shift = 0 Then
			If Connected > 0 And Not mimicOn Then
				' End sends the command end, one "}" or two when EndCmd is "}}".
				If KeyCode = System.Windows.Forms.Keys.End Then
					Call SendChar("}")
					If Len(EndCmd) > 1 Then Call SendChar("}")
				Else
					' In real chat F1 and F2 send character codes 241 and 242. With ValidLanguage
					' 26 they are wrapped in StartCmd and EndCmd and go through SendCommand3
					' instead of SendChar.
					If realChat Then
						checkIgn = True
						If (KeyCode = System.Windows.Forms.Keys.F1) Then
							If ValidLanguage = 26 Then
								SendCommand3(StartCmd & Chr(241) & EndCmd, 0, False)
							ElseIf ValidLanguage = 17 Then
								polSpecial = True
								Call SendChar(Chr(241))
							Else
								Call SendChar(Chr(241))
							End If
						Else
							If ValidLanguage = 26 Then
								SendCommand3(StartCmd & Chr(242) & EndCmd, 0, False)
							Else
								Call SendChar(Chr(242))
							End If
						End If
						checkIgn = False
					End If
				End If
			End If
		ElseIf ValidLanguage = 24 And TestVer = 1 And Not Timer2.Enabled Then 
			If Not AlreadySend Then
				' The closing-bracket key is sent as "}".
				If KeyCode = System.Windows.Forms.Keys.OemCloseBrackets Then
					SendChar("}")
					KorCount = KorCount + 1
				Else
					' IME processing, Hangul mode and Shift key events are not sent and do not
					' count.
					If (KeyCode <> System.Windows.Forms.Keys.ProcessKey And KeyCode <> System.Windows.Forms.Keys.HangulMode And KeyCode <> System.Windows.Forms.Keys.ShiftKey) Then
						' Unshifted letters are sent lowercase: Keys.A is 65, and adding 32 gives
						' 97, "a". Other keys go out as Chr of their own key code.
						If KeyCode >= System.Windows.Forms.Keys.A And KeyCode <= System.Windows.Forms.Keys.Z And Not e.Shift Then
							SendChar(Chr(KeyCode + 32))
						ElseIf KeyCode = System.Windows.Forms.Keys.OemPeriod Then 
							SendChar(".")
						Else
							SendChar(Chr(KeyCode))
						End If
						KorCount = KorCount + 1
					End If
				End If
			Else
				AlreadySend = False
			End If
		End If
	End Sub
	
	Private Sub sbrStatus_PanelClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles sbrStatus.PanelClick
'**********************************************************************************************************************************************
'* Subroutine:  Event  PanelClick                                                                                                            *
'*                                                                                                                                           *
'* Parameters:	vbCmdRight and ChatPanel.Width                                                                                           *
'*                                                                                                                                           *
'* Returns:	chat mode toggle                                                                                                                *
'*                                                                                                                                           *
'* Remark:                                                                                                                                   *
'*                                                                                                                                           *
'* Modified:	4/30/96                                                                                                                         *
'*                                                                                                                                           *
'* Inputs:	HOME.FRM  3/28/95                                                                                                               *
'**********************************************************************************************************************************************
        If StartSending Then Exit Sub

        ' The chat panel is recognised by its MinWidth of 13. A click toggles chat mode through
        ' the menu handler only when connected or in mimic mode, and never while sending.
        If e.StatusBarPanel.MinWidth = 13 Then
            If Connected Or mimicOn Then
                mnuChatMode_Click(mnuChatMode, New System.EventArgs())
            End If
        End If
    End Sub
	
	Private Sub Picture1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        Dim Shadow As String = "MB_Comm"
        Dim sb4 As New SolidBrush(Color.Black)
        sb4.Dispose()

	End Sub
	
	Private Sub mnuMountBatten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMountBatten.Click

    End Sub
	
	
	Private Sub frmTerminal_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.LocationChanged

    End Sub
	
	Private Sub imlToolbarIcons_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imlToolbarIcons.Enter

    End Sub
	
	Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged

    End Sub
	
Private Sub mnuPortSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPortSettings.Click
    Dim frmPortProp As frmPortProperty
    ' Each click creates and shows a new non-modal window, so several can be open at once.
    frmPortProp = New frmPortProperty
    frmPortProp.Show()
End Sub
End Class
