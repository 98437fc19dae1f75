' Receives a file from the connected device into a local file, saves the terminal text to a file,
' and converts hex records into a binary image. The receive handler gets a target name from the
' device directory dialog (or from boot or mimic defaults), asks for a local path with an
' overwrite prompt, and sends a start command. It then pumps messages until the cancel, finish or
' timer state ends the wait. Form-level state such as Temp, FileDir, ret, CancelSend, SCount,
' FLength and DoProcessShow is shared with other handlers and with the frmCancelSend progress
' window. HexToBin needs hSend open on the hex input and hSend1 open on the output before it is
' called.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTerminal
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' In boot or mimic mode the device directory dialog is skipped; otherwise it must set DirRet,
	''' and a DirRet of 0 skips straight to closing the log and restoring the toolbar.
	''' </summary>
	Public Sub mnuReceiveFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReceiveFile.Click
		Dim Answer As Short
		Dim DigChar As String
		Dim eCount As Integer
		Dim TitleID As Short
		Dim NameLen As Short
		' Errors do not stop the handler; each risky step checks Err.Number itself and jumps to
		' 1004 to undo the receive setup.
		On Error Resume Next

		' Any open log is closed first because hLogFile is reused for the received file.
		Call mnuCloseLog_Click(False)

		If BootVersion Or mimicOn Then
			' FLength starts at 1048576 here so it can serve as the progress bar maximum further
			' down; it is reset to 0 before the receive starts.
			FLength = 1048576
			MemFlash = True
			DirRet = 2
		ElseIf MBOpen Then
			ReceiveFile = True
			MBDirView.DefInstance.ShowDialog()
			If Not embOff Then
				' DirRet 2 from the directory dialog shows the disconnected state; any other
				' non-zero value turns the device back on for older versions.
				If DirRet <> 2 Then
					If Not MBNewVersion Then SendCommand2(StartCmd & "em on" & EndCmd, 0, False)
				Else
					Text1.Enabled = True
					Text1.Text = LoadResString(offset + 110)
					Text1.Enabled = False
					mnuMimicConnect.Enabled = True
					mnuMimicDisconnect.Enabled = False
					imgNotConnected.Item(1).BringToFront()
					If Not MBNewVersion Then embOff = True
				End If
			End If
		Else
			Exit Sub
		End If

		' DirRet is non-zero only when a target was chosen, or when boot or mimic mode forced it
		' to 2.
		If DirRet <> 0 Then
			OpenLog.Flags = &H80004
			OpenLog.CancelError = True
			If BootVersion Then
				OpenLog.DialogTitle = LoadResString(offset + 142)
				OpenLog.Filter = LoadResString(offset + 143) & "(*.Bin)|*.Bin"
				OpenLog.FileName = ".bin"
				TitleID = 142
			ElseIf mimicOn Then
				OpenLog.DialogTitle = LoadResString(offset + 177)
				TitleID = 177
				OpenLog.Filter = "Text File(*.TXT)|*.txt"
				OpenLog.FilterIndex = 1
				OpenLog.FileName = LCase(ReceiveFileName)
				NameLen = Len(ReceiveFileName)
				' Names shorter than 5 characters, or with no dot fourth from the end, get ".txt"
				' added. For example, "NOTES" becomes "notes.txt", while "A.BRL" keeps its name
				' and switches the filter to braille files.
				If NameLen < 5 Then
					OpenLog.FileName = LCase(ReceiveFileName & ".txt")
				ElseIf Mid(ReceiveFileName, NameLen - 3, 1) <> "." Then
					OpenLog.FileName = LCase(ReceiveFileName & ".txt")
				ElseIf UCase(Strings.Right(ReceiveFileName, 4)) = ".BRL" Then
					OpenLog.Filter = "Braille File(*.BRL)|*.brl"
				ElseIf UCase(Strings.Right(ReceiveFileName, 4)) = ".BMF" Then
					OpenLog.Filter = "Braille Music File(*.BMF)|*.bmf"
				ElseIf UCase(Strings.Right(ReceiveFileName, 4)) = ".BRG" Then
					OpenLog.Filter = "Braille Graphic File(*.BRG)|*.brg"
				ElseIf UCase(Strings.Right(ReceiveFileName, 4)) = ".BRF" Then
					OpenLog.Filter = "Duxbury Braille File(*.BRF)|*.brf"
				Else
					OpenLog.FileName = ReceiveFileName
				End If
			Else
				OpenLog.DialogTitle = LoadResString(offset + 141)
				TitleID = 141
				OpenLog.Filter = "Text File(*.TXT)|*.txt"
				OpenLog.FilterIndex = 1
				OpenLog.FileName = LCase(ReceiveFileName)
				NameLen = Len(ReceiveFileName)
				If NameLen < 5 Then
					OpenLog.FileName = LCase(ReceiveFileName & ".txt")
				ElseIf Mid(ReceiveFileName, NameLen - 3, 1) <> "." Then
					OpenLog.FileName = LCase(ReceiveFileName & ".txt")
				ElseIf UCase(Strings.Right(ReceiveFileName, 4)) = ".BRL" Then
					OpenLog.Filter = "Braille File(*.BRL)|*.brl"
				ElseIf UCase(Strings.Right(ReceiveFileName, 4)) = ".BMF" Then
					OpenLog.Filter = "Braille Music File(*.BMF)|*.bmf"
				ElseIf UCase(Strings.Right(ReceiveFileName, 4)) = ".BRG" Then
					OpenLog.Filter = "Braille Graphic File(*.BRG)|*.brg"
				ElseIf UCase(Strings.Right(ReceiveFileName, 4)) = ".BRF" Then
					OpenLog.Filter = "Duxbury Braille File(*.BRF)|*.brf"
				Else
					OpenLog.FileName = ReceiveFileName
				End If
			End If

			OpenLog.InitDir = FileDir
20:			OpenLog.ShowOpen()
			' The cancel error that the dialog raises when CancelError is set skips straight to
			' the cleanup at 1004.
			If Err.Number = 32755 Then GoTo 1004
			Temp = OpenLog.FileName
			' Dir returns the name only if the file exists, so a non-zero length means an
			' overwrite must be confirmed. No reopens the dialog at label 20, and Yes deletes the
			' old file.
			ret = Len(Dir(Temp))
			If Err.Number Then
				MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
				GoTo 1004
			End If
			If ret Then
				Answer = MsgBox(LoadResString(offset + 144) & Temp & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, LoadResString(offset + TitleID))
			Else
				Answer = 0
			End If
			If Answer = MsgBoxResult.No Then GoTo 20

			If Answer = MsgBoxResult.Yes Then
				Kill(Temp)
				If Err.Number Then
					MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
					GoTo 1004
				End If
			End If

			' Scans back from the end to the last backslash. For "C:\a\b.txt" (length 10), eCount
			' stops at 5, so FileDir becomes "C:\a" for the next dialog.
			eCount = Len(Temp)
30:			If eCount > 0 Then
				DigChar = Mid(Temp, eCount, 1)
				If DigChar <> "\" Then
					eCount = eCount - 1
					GoTo 30
				End If
			End If

			FileDir = Strings.Left(Temp, eCount - 1)

			hLogFile = FreeFile
			' The file is opened for binary write; the seek to LOF + 1 places writes after any
			' existing content.
			FileOpen(hLogFile, Temp, OpenMode.Binary, OpenAccess.Write)
			If Err.Number Then
				MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
				GoTo 1004
			End If
			' opens log file
			Seek(hLogFile, LOF(hLogFile) + 1)

			mnuReceiveFile.Enabled = False
			tbrToolbar.Buttons("OpenLogFile").Enabled = False
			tbrToolbar.Buttons("DisplayFile").Enabled = False
			CancelSend = False
			If BootVersion Then
				frmCancelSend.DefInstance.Label1.Text = LoadResString(offset + 145) & Temp
				frmCancelSend.DefInstance.Label2.Text = LoadResString(offset + 146)
			ElseIf mimicOn Then
				frmCancelSend.DefInstance.Label1.Text = LoadResString(offset + 147) & Temp
				frmCancelSend.DefInstance.Label2.Text = LoadResString(offset + 148)
				tbrToolbar.Buttons("TransmitTextFile").Enabled = False
				If mnuClearScreen.Enabled Then
					tbrToolbar.Buttons("SaveFile").Enabled = False
				End If
				StartSending = True
			Else
				frmCancelSend.DefInstance.Label1.Text = LoadResString(offset + 147) & Temp
				frmCancelSend.DefInstance.Label2.Text = LoadResString(offset + 148)
				tbrToolbar.Buttons("TransmitTextFile").Enabled = False
				If mnuClearScreen.Enabled Then
					tbrToolbar.Buttons("SaveFile").Enabled = False
				End If
				StartSending = True
			End If
			If mimicOn Then
				frmCancelSend.DefInstance.Text = LoadResString(offset + 81)
				frmCancelSend.DefInstance.ProgressBar1.Visible = False
				ret = MsgBox(LoadResString(offset + 149), , LoadResString(offset + 172))
			Else
				If Not BootVersion Then
					frmCancelSend.DefInstance.Text = LoadResString(offset + 174)
					tbrToolbar.Buttons("EmbossFile").Enabled = False
					tbrToolbar.Buttons("Directory").Enabled = False
				Else
					frmCancelSend.DefInstance.Command1.Visible = False
					frmCancelSend.DefInstance.Text = LoadResString(offset + 173)
				End If
				frmCancelSend.DefInstance.ProgressBar1.Max = FLength
				frmCancelSend.DefInstance.ProgressBar1.Value = 1
			End If
			frmCancelSend.DefInstance.Command1.Text = LoadResString(offset + 26)

			' The counters are cleared after the progress bar has been sized from FLength, because
			' the loop below reuses FLength as the byte count last shown.
			ReceiveNoEcho = True
			FLength = 0
			SCount = 0
			preLen = 0
			preStr = ""
			' starts receive
			If BootVersion Then
				' BootIgnored is set only around the "mr" command sent in boot mode.
				BootIgnored = True
				MBFile = True
				SendCommand3(StartCmd & "mr" & EndCmd, 0, False)
				BootIgnored = False
			End If
			frmCancelSend.DefInstance.Show()
			DoProcessShow = True
			If mimicOn Then
				' Mimic mode allows 30 seconds before the timer ends the wait; other modes allow 5
				' seconds.
				Timer4.Interval = 30000
			Else
				Timer4.Interval = 5000
			End If
			Timer4.Enabled = True
			ReceiveFinished = False
			If Not BootVersion Then
				SendCommand3(StartCmd & "pr " & ReceiveFileName & EndCmd, 0, False)
			End If
			Call StartTiming()
			' DoEvents keeps the form responsive while this loop only reads SCount, CancelSend,
			' ReceiveFinished and Timer4. The loop ends on cancel, on finish, or when Timer4 is
			' disabled.
			Do
				System.Windows.Forms.Application.DoEvents()
				' The display refreshes only after 100 more bytes; FLength holds the count last
				' shown.
				If Not BootVersion And SCount - FLength >= 100 Then ' update every 100 bytes
					frmCancelSend.DefInstance.Label3.Text = Str(SCount)
					FLength = SCount
					frmCancelSend.DefInstance.ProgressBar1.Value = SCount
					If mimicOn And frmCancelSend.DefInstance.Command1.Visible Then
						frmCancelSend.DefInstance.Command1.Visible = False
					End If
				End If
			Loop Until CancelSend Or ReceiveFinished Or Timer4.Enabled = False
			ReceiveNoEcho = False
			' CancelSend is forced to True once the loop exits, whatever ended the wait.
			CancelSend = True
			frmCancelSend.DefInstance.Close()

1004:
			DoProcessShow = False

			' Newer device versions get "em on" and the connected indicator back here, after the
			' transfer ends.
			If Not BootVersion And (Not embOff) And (MBNewVersion) Then
				SendCommand2(StartCmd & "em on" & EndCmd, 0, False)
				Text1.Enabled = True
				Text1.Text = LoadResString(offset + 109)
				Text1.Enabled = False
				mnuMimicConnect.Enabled = False
				mnuMimicDisconnect.Enabled = True
				imgConnected.Item(1).BringToFront()
			End If

			MemFlash = False
			DirRet = 0
		End If

		' The log handle holding the received file is closed, then the toolbar buttons disabled
		' for the transfer are enabled again.
		Call mnuCloseLog_Click(True)
		If Not BootVersion Then
			tbrToolbar.Buttons("TransmitTextFile").Enabled = True
			If mnuClearScreen.Enabled Then
				tbrToolbar.Buttons("SaveFile").Enabled = True
			End If
			StartSending = False
			If Not mimicOn Then
				tbrToolbar.Buttons("EmbossFile").Enabled = True
				tbrToolbar.Buttons("Directory").Enabled = True
			End If
		End If

		' When Echo is set, the port's off command is sent after every path through the handler,
		' including the early skip.
		If Echo Then
			SendCommand3(StartCmd & MBPort & " off" & EndCmd, 0, False)
		End If

		Exit Sub
	End Sub


	''' <summary>
	''' The popup event runs the same save as a click.
	''' </summary>
	Public Sub mnuSaveScreen_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSaveScreen.Popup
		mnuSaveScreen_Click(eventSender, eventArgs)
	End Sub

	''' <summary>
	''' Saves the terminal text as plain text at a path the user chooses. No at the overwrite prompt
	''' reopens the dialog at label 70, and Yes deletes the existing file first.
	''' </summary>
	Public Sub mnuSaveScreen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSaveScreen.Click
		Dim DigChar As String
		Dim eCount As Short
		On Error Resume Next

		OpenLog.Flags = &H80004
		OpenLog.CancelError = True
		OpenLog.DialogTitle = LoadResString(offset + 150)
		OpenLog.Filter = LoadResString(offset + 115) & "(*.Txt)|*.Txt"
		OpenLog.InitDir = FileDir
70:		OpenLog.FileName = ""
		OpenLog.ShowOpen()
		' ret is Cancel after a cancelled dialog, and ScreenSaved stays unchanged.
		If Err.Number = 32755 Then
			ret = MsgBoxResult.Cancel
			Exit Sub
		End If
		Temp = OpenLog.FileName
		ret = Len(Dir(Temp))
		If Err.Number Then
			MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
			Exit Sub
		End If
		If ret Then
			eCount = MsgBox(LoadResString(offset + 144) & Temp & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, LoadResString(offset + 175))
		Else
			eCount = 0
		End If
		If eCount = MsgBoxResult.No Then GoTo 70

		If eCount = MsgBoxResult.Yes Then
			Kill(Temp)
			If Err.Number Then
				MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
				Exit Sub
			End If
		End If
		txtTerm.SaveFile(Temp, System.Windows.Forms.RichTextBoxStreamType.PlainText)
		' A failed save answers as a cancelled dialog does, so the text is neither marked saved
		' nor cleared.
		If Err.Number Then
			MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
			ret = MsgBoxResult.Cancel
			Exit Sub
		End If

		' Same backslash scan as the receive handler, so the next dialog opens in the folder just
		' used.
		eCount = Len(Temp)
100:	If eCount > 0 Then
			DigChar = Mid(Temp, eCount, 1)
			If DigChar <> "\" Then
				eCount = eCount - 1
				GoTo 100
			End If
		End If
		FileDir = Strings.Left(Temp, eCount - 1)

		' ScreenSaved is set only after the file was written without error.
		ScreenSaved = True
		Exit Sub
	End Sub

	Public Sub mnuUpgradeMB_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUpgradeMB.Popup
		mnuUpgradeMB_Click(eventSender, eventArgs)
	End Sub

	''' <summary>
	''' The upgrade toolbar button stays disabled while the send-text handler runs, so it cannot be
	''' started twice.
	''' </summary>
	Public Sub mnuUpgradeMB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUpgradeMB.Click
		tbrToolbar.Buttons("UpgradeMBSoftware").Enabled = False
		mnuSendText_Click(mnuSendText, New System.EventArgs())
		tbrToolbar.Buttons("UpgradeMBSoftware").Enabled = True
	End Sub

	''' <summary>
	''' Maps an extension to a code by its last four characters, ignoring case: ".TXT" gives 1,
	''' ".BRL" and ".DOC" give 2, and anything else gives 0.
	''' </summary>
	Private Function FileType(ByRef filename As String) As Short
		Dim preFilter As String

		preFilter = Strings.Right(UCase(filename), 4)
		If preFilter = ".TXT" Then
			FileType = 1
		ElseIf preFilter = ".BRL" Then
			FileType = 2
		ElseIf preFilter = ".DOC" Then
			FileType = 2
		Else
			FileType = 0
		End If
	End Function

	''' <summary>
	''' The baud rate is the settings text minus its last 6 characters, or 8 when a dot is present.
	''' For example, "9600,n,8,1" gives "9600". From 9600 the rate is stepped to 19200 and then
	''' 38400, stopping if the first step fails. Any other rate returns True unchanged.
	''' </summary>
	Private Function changeBaud() As Boolean
		Dim oldSettings As String
		Dim posn As Short
		Dim newBaud As String
		On Error Resume Next
		oldSettings = AxMSCom.Settings
		If InStr(oldSettings, ".") > 0 Then
			posn = 2
		Else
			posn = 0
		End If

		newBaud = Strings.Left(oldSettings, Len(oldSettings) - 6 - posn)
		If newBaud = "9600" Then
			newBaud = "19200"
			changeBaud = set_mbBaud(newBaud, oldSettings, posn)
			If Not changeBaud Then Exit Function
			newBaud = "38400"
			changeBaud = set_mbBaud(newBaud, oldSettings, posn)
		Else
			changeBaud = True
		End If
	End Function

	''' <summary>
	''' Newer device versions return True without touching the port. Otherwise any rate other than
	''' 9600 is set back to 9600, using the same parsing as changeBaud.
	''' </summary>
	Private Function changeBaudBack() As Boolean
		Dim oldSettings As String
		Dim posn As Short
		Dim newBaud As String
		On Error Resume Next
		If MBNewVersion Then
			changeBaudBack = True
			Exit Function
		End If
		oldSettings = AxMSCom.Settings
		If InStr(oldSettings, ".") > 0 Then
			posn = 2
		Else
			posn = 0
		End If

		newBaud = Strings.Left(oldSettings, Len(oldSettings) - 6 - posn)
		If newBaud <> "9600" Then
			newBaud = "9600"
			changeBaudBack = set_mbBaud(newBaud, oldSettings, posn)
		Else
			changeBaudBack = True
		End If
	End Function

	''' <summary>
	''' Combines the two uppercase ASCII hex digits in ubyte and lbyte into one byte. For example,
	''' "3" and "A" give 3 * 16 + 10 = 58. A character outside 0-9 and A-F adds nothing.
	''' </summary>
	Private Function htoi() As Byte
		Dim ubyte4 As Byte

		If (ubyte >= Asc("0")) And (ubyte <= Asc("9")) Then
			ubyte4 = CByte(ubyte And &HFS)
		ElseIf (ubyte >= Asc("A")) And (ubyte <= Asc("F")) Then
			ubyte4 = CByte(ubyte - 55)
		End If
		ubyte4 = ubyte4 * 16
		If (lbyte >= Asc("0")) And (lbyte <= Asc("9")) Then
			ubyte4 = CByte(ubyte4 Or (lbyte And &HFS))
		ElseIf (lbyte >= Asc("A")) And (lbyte <= Asc("F")) Then
			ubyte4 = CByte(ubyte4 + (lbyte - 55))
		End If
		htoi = ubyte4
	End Function

	''' <summary>
	''' Parses Intel HEX records byte by byte with a state value in hexout. State 1 reads the
	''' length, 2 reads the address, 3 reads the type, 5 writes data, 6 and 9 read the upper
	''' address, 4 reads the start address, and 7 ignores bytes to the record's end.
	''' </summary>
	Private Function HexToBin() As Boolean
		Dim datacnt As Integer, bincnt As Integer, idx As Integer
		Dim add_adjust As Boolean, linear_adjust As Boolean
		Dim FLen As Integer
		Dim hexout As Integer, hexlength As Integer
		Dim bcharcount As Integer, startcnt As Integer
		Dim bval As Byte, chksum As Integer, bchksum As Integer
		Dim reccheck As Byte
		Dim binaddress As Integer
		Dim seekpos As Long
		Dim i As Long
		ubyte = 0
		lbyte = 0
		startadd = 0

		FLen = LOF(hSend)
		CancelSend = False
		frmCancelSend.DefInstance.Text = LoadResString(offset + 151)
		frmCancelSend.DefInstance.Label1.Text = "Convert " & Temp & " to dumphex.bin"
		frmCancelSend.DefInstance.Label2.Text = "Formatting ..."
		frmCancelSend.DefInstance.ProgressBar1.Max = FLen
		frmCancelSend.DefInstance.Command1.Text = LoadResString(offset + 26)
		frmCancelSend.DefInstance.ProgressBar1.Value = 1
		frmCancelSend.DefInstance.Show()
		DoProcessShow = True
		SCount = 0
		bincnt = 0
		System.Windows.Forms.Application.DoEvents()

		Seek(hSend, 1)
		' Bytes outside a record, such as line breaks, are skipped because hexout is not 1 and
		' datacnt is 0.
		While Not (EOF(hSend) Or CancelSend)
			FileGet(hSend, bval)
			bincnt = bincnt + 1
			If bval = Asc(":") Then
				hexout = 1
				hexlength = 0
				reccheck = 0
				chksum = 0
			ElseIf hexout = 1 Or datacnt > 0 Then
				If hexlength = 0 Then
					ubyte = bval
					hexlength = hexlength + 1
				Else
					lbyte = bval
					bval = htoi()
					chksum = chksum + bval
					If chksum > 255 Then chksum = chksum - 256
					reccheck = CByte(chksum)
					If hexout = 1 Then
						FLen = bval
						' datacnt covers every byte of the record from the length byte through the
						' checksum, which is the length plus 5. The running sum must be 0 mod 256
						' when datacnt reaches 0, or the conversion is cancelled.
						datacnt = FLen + 5
						hexout = 2
						startcnt = 0
					ElseIf hexout = 2 Then
						If startcnt = 0 Then
							binaddress = bval
							startcnt = startcnt + 1
						Else
							binaddress = binaddress * 256 + bval
							hexout = 3
						End If
					ElseIf hexout = 3 Then
						' Type 0 data seeks once per record, type 2 and type 4 set the upper
						' address, type 3 reads four start bytes, and type 1 has no handler, so
						' its bytes only feed the checksum.
						If bval = 0 Then
							hexout = 5
							add_adjust = True
						ElseIf bval = 1 Then
							hexout = 8
						ElseIf bval = 2 Then
							hexout = 6
						ElseIf bval = 3 Then
							startcnt = 4
							hexout = 4
						ElseIf bval = 4 Then
							hexout = 9
						End If
					ElseIf hexout = 6 Then
						' For type 2 only the first hex digit is kept, so ":02000002 1000" gives
						' idx 1. For type 4, state 9 skips the first byte and the second byte
						' becomes idx, so ":02000004 0001" also gives idx 1. Either way the offset
						' is 65536.
						If Not linear_adjust Then
							lbyte = ubyte
							ubyte = 0
						End If
						linear_adjust = False
						idx = htoi
						hexout = 7
					ElseIf hexout = 4 Then
						If startcnt > 0 Then
							If startcnt = 4 Then
								startadd = bval
							Else
								startadd = startadd * 256 + bval
							End If
							startcnt = startcnt - 1
						Else
							hexout = 7
						End If
					ElseIf hexout = 5 Then
						If FLen > 0 Then
							If add_adjust Then
								' For an idx of 16 or more, the first such record's idx \ 16 is
								' stored in bcharcount and the offset keeps only idx Mod 16.
								If idx >= 16 Then
									If bcharcount = 0 Then bcharcount = idx \ 16
									idx = idx Mod 16
								End If
								seekpos = idx * 65536 + binaddress
								Seek(hSend1, seekpos + 1)
								add_adjust = False
							End If
							FilePut(hSend1, bval)
							bchksum = bchksum + bval
							If bchksum > 255 Then bchksum = bchksum - 256
							i = i + 1
							FLen = FLen - 1
						Else
							hexout = 7
						End If
					ElseIf hexout = 9 Then
						hexout = 6
						linear_adjust = True
					End If
					hexlength = 0
					datacnt = datacnt - 1
					If datacnt = 0 AndAlso reccheck <> 0 Then
						CancelSend = True
						Exit While
					End If
				End If
			End If
			' The progress display refreshes after each 5000 input bytes.
			If (bincnt - SCount >= 5000) Then ' update every 5000 bytes
				frmCancelSend.DefInstance.Label3.Text = Str(bincnt)
				frmCancelSend.DefInstance.ProgressBar1.Value = SCount
				System.Windows.Forms.Application.DoEvents()
				SCount = bincnt
			End If
		End While
		frmCancelSend.DefInstance.Label3.Text = Str(SCount)
		System.Windows.Forms.Application.DoEvents()
		frmCancelSend.DefInstance.Close()

		If CancelSend Then Exit Function

		CancelSend = True
		DoProcessShow = False

		' startadd becomes the output end position. Every position past the i bytes written is
		' then counted as 255 in the checksum: with 10 bytes written and an end of 16, 255 is
		' added 6 times.
		startadd = Seek(hSend1) - 1
		FileClose(hSend)
		FileClose(hSend1)

		Do While (i < startadd)
			bchksum = bchksum + 255
			If bchksum > 255 Then bchksum = bchksum - 256
			i = i + 1
		Loop
		' made chksum combine the data
		chkor = CByte(bchksum)
		' Str puts a leading space before each non-negative number, which separates the three
		' values in flash_cmd.
		flash_cmd = Str(startadd) + Str(bchksum) + Str(bcharcount)
		Temp = Microsoft.VisualBasic.Compatibility.VB6.GetPath & "\dumphex.bin"
		hSend = FreeFile
		' dumphex.bin in the application folder is opened for reading on hSend1.
		FileOpen(hSend1, Temp, OpenMode.Binary, OpenAccess.Read)
		HexToBin = True
	End Function

	''' <summary>
	''' Compares characters 2-3 and 6-7 of SendFileName and VersionOld as text; for example, "09" is
	''' less than "10". A matching or older version asks for confirmation, and answering No returns
	''' True to flag a conflict.
	''' </summary>
	Private Function ver_conflit() As Boolean
		ver_conflit = False
		If Mid(SendFileName, 2, 2) = Mid(VersionOld, 2, 2) And Mid(SendFileName, 6, 2) = Mid(VersionOld, 6, 2) Then
			ret = MsgBox(LoadResString(offset + 290), MsgBoxStyle.YesNo + MsgBoxStyle.Question, LoadResString(offset + 285))
			If ret = MsgBoxResult.No Then ver_conflit = True
		ElseIf Mid(SendFileName, 2, 2) < Mid(VersionOld, 2, 2) Or Mid(SendFileName, 6, 2) < Mid(VersionOld, 6, 2) Then
			ret = MsgBox(LoadResString(offset + 291), MsgBoxStyle.YesNo + MsgBoxStyle.Question, LoadResString(offset + 285))
			If ret = MsgBoxResult.No Then ver_conflit = True
		End If
	End Function

	''' <summary>
	''' The popup event runs the same send-text handler as a click.
	''' </summary>
	Public Sub mnuSendText_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSendText.Popup
		mnuSendText_Click(eventSender, eventArgs)
	End Sub
End Class
