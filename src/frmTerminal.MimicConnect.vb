Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTerminal
    Inherits System.Windows.Forms.Form

	Public Sub mnuMimicConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMimicConnect.Click
		' While the machine connection is open, the connected image's click handler handles this
		' instead of terminal mode.
		If MBOpen Then
			imgConnected_Click(imgConnected.Item(1), New System.EventArgs())
			Return
		End If
		Echo = False
		If mimic_connected() = False Then
			' The warning appears only when DirRet is 0.
			If DirRet = 0 Then
				MsgBox(LoadResString(offset + 184), MsgBoxStyle.Exclamation + MsgBoxStyle.OKCancel, LoadResString(offset + 139))
			End If
		Else
			Me.Text = LoadResString(offset + 140)
			Settings.Text = AxMSCom.Settings
			Settings.Text = Settings.Text & " - " & "Com" & CStr(AxMSCom.CommPort)
			Settings.ToolTipText = LoadResString(offset + 102)
			Text1.Enabled = True
			Text1.Text = LoadResString(offset + 134)
			Text1.Enabled = False
            Me.imgConnected.Item(1).BringToFront()
			mimicOn = True
			' This captures Echo after mimic_connected and before the baud check can turn it on.
			' mnuMimicDisconnect_Click restores this value.
			OldEcho = Echo
			Text0.Visible = False
			Frame1(0).Visible = False
			txtTerm.ReadOnly = False
			txtTerm.Text = ""
			txtTerm.SelectionStart = 0
			mnuMimicConnect.Enabled = False
			mnuMimicDisconnect.Enabled = True
			mnuMBConnect.Enabled = False
            Me.Bar1.Visible = False
			mnuUpgradeMB.Visible = False
			mnuMBConnect.Visible = False
			mnuMBDisconnect.Visible = False
			mnuMBMemory.Visible = False
			mnuChatMode.Enabled = False
			mnuChatMode.Checked = False
			mnuEmbossFile.Visible = False
			sbrStatus.Panels(0).Text = LoadResString(offset + 251) & ":"
			'Transmit Text File
			Me.tbrToolbar.Buttons.Item("sepBar3").Visible = False
			'Directory
			tbrToolbar.Buttons.Item("Directory").Visible = False
			'EmbossFile
			tbrToolbar.Buttons.Item("EmbossFile").Visible = False
			tbrToolbar.Buttons.Item("UpgradeMBSoftware").Visible = False
			ToolTip1.SetToolTip(imgNotConnected.Item(1), LoadResString(offset + 105))
			ToolTip1.SetToolTip(imgConnected.Item(1), LoadResString(offset + 105))
			' Settings begins with the baud rate. At 115200, Echo stays False and the file menus
			' and buttons keep their current state. Any other rate turns Echo on and enables them.
			If VB.Left(AxMSCom.Settings, 6) = "115200" Then
				checkIgn = True
			Else
				Echo = True
				mnuReceiveFile.Text = LoadResString(offset + 60)
				mnuDisplayFile.Text = LoadResString(offset + 61)
				mnuSendText.Text = LoadResString(offset + 62)
				mnuReceiveFile.Enabled = True
				mnuSendText.Enabled = True
				sbrStatus.Visible = True
				tbrToolbar.Buttons.Item("OpenLogFile").Enabled = True
				tbrToolbar.Buttons.Item("OpenLogFile").ToolTipText = LoadResString(offset + 81)
				tbrToolbar.Buttons.Item("TransmitTextFile").ToolTipText = LoadResString(offset + 83)
				tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = True
				tbrToolbar.Buttons.Item("DisplayFile").ToolTipText = LoadResString(offset + 82)
				tbrToolbar.Buttons.Item("DisplayFile").Enabled = True
				mnuDisplayFile.Enabled = True
			End If
			'UPGRADE_WARNING: The X parameter for method TwipsToPixelsX has changed from Long to Double. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
			'UPGRADE_WARNING: The Width property has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BD9-F0A0-404C-B680-4D972D834C4E"'
			Frame1(1).Left = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - PixelsToTwipsX(Frame1(1).Width) * 2.2)
			'UPGRADE_WARNING: The X parameter for method TwipsToPixelsX has changed from Long to Double. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
			'UPGRADE_WARNING: The Width property has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BD9-F0A0-404C-B680-4D972D834C4E"'
			Text1.Left = TwipsToPixelsX(PixelsToTwipsX(Frame1(1).Left) - PixelsToTwipsX(Text1.Width))
			CancelPicture()
			sbrStatus.Visible = True
			' A fresh session has unsaved content, so disconnecting will prompt.
			ScreenSaved = False
			Me.MaximizeBox = True
			' Language 24 sets TestVer and a Batang 19 pt font. The text was just emptied and the
			' caret placed at 0, so the font applies to everything typed next.
			If ValidLanguage = 24 Then
				TestVer = 1
				txtTerm.SelectionFont = New System.Drawing.Font("Batang", 19, System.Drawing.FontStyle.Regular)
			End If
			StartTiming()
		End If
	End Sub
	
	''' <summary>
	''' Opening this menu performs the disconnect directly.
	''' </summary>
	Public Sub mnuMimicDisconnect_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMimicDisconnect.Popup
		mnuMimicDisconnect_Click(eventSender, eventArgs)
	End Sub
	
	Public Sub mnuMimicDisconnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMimicDisconnect.Click
		' While the machine connection is open, the not-connected image's click handler does the
		' disconnect.
		If MBOpen Then
			Call imgNotConnected_Click(imgNotConnected.Item(1), New System.EventArgs())
			Exit Sub
		End If
		' Ask to save only when the screen has content to clear, the machine is not in boot mode,
		' and nothing has been saved since connecting.
		If mnuClearScreen.Enabled = True And Not BootVersion And Not ScreenSaved Then
			ret = VB.MsgBox(LoadResString(offset + 178), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, LoadResString(offset + 179))
			If ret = MsgBoxResult.Cancel Then Exit Sub
			If ret = MsgBoxResult.Yes Then
				Call mnuSaveScreen_Click(mnuSaveScreen, New System.EventArgs())
				' ret is a form field, so mnuSaveScreen_Click can set it to Cancel to stop the
				' disconnect after a save attempt.
				If ret = MsgBoxResult.Cancel Then Exit Sub
			End If
		End If
		Me.Text = LoadResString(offset + 100)
		Text1.Enabled = True
		Text1.Text = LoadResString(offset + 135)
		Text1.Enabled = False
        Me.imgNotConnected.Item(1).BringToFront()
		'UPGRADE_WARNING: Couldn't resolve default property of object AxMSCom.PortOpen. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If AxMSCom.PortOpen = True Then
			' The port is closed only if open, so a second disconnect does not touch it.
			AxMSCom.PortOpen = False
		End If
		mimicOn = False
		' This restores the Echo state from before terminal mode set it.
		Echo = OldEcho
		'UPGRADE_WARNING: The X parameter for method TwipsToPixelsX has changed from Long to Double. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		'UPGRADE_WARNING: The Width property has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BD9-F0A0-404C-B680-4D972D834C4E"'
		Frame1(0).Left = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - PixelsToTwipsX(Frame1(0).Width) * 1.2)
		'UPGRADE_WARNING: The X parameter for method TwipsToPixelsX has changed from Long to Double. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		'UPGRADE_WARNING: The Width property has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BD9-F0A0-404C-B680-4D972D834C4E"'
		Text0.Left = TwipsToPixelsX(PixelsToTwipsX(Frame1(0).Left) - PixelsToTwipsX(Text0.Width))
		'UPGRADE_WARNING: The X parameter for method TwipsToPixelsX has changed from Long to Double. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		'UPGRADE_WARNING: The Width property has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BD9-F0A0-404C-B680-4D972D834C4E"'
		Frame1(1).Left = TwipsToPixelsX(PixelsToTwipsX(Text0.Left) - PixelsToTwipsX(Frame1(1).Width) * 1.2)
		'UPGRADE_WARNING: The X parameter for method TwipsToPixelsX has changed from Long to Double. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		'UPGRADE_WARNING: The Width property has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BD9-F0A0-404C-B680-4D972D834C4E"'
		Text1.Left = TwipsToPixelsX(PixelsToTwipsX(Frame1(1).Left) - PixelsToTwipsX(Text1.Width))
		Text0.Visible = True
		Frame1(0).Visible = True
		mnuMimicConnect.Enabled = True
		mnuMimicDisconnect.Enabled = False
		mnuMBConnect.Enabled = True
		mnuReceiveFile.Text = LoadResString(offset + 1)
		mnuSendText.Text = LoadResString(offset + 3)
		mnuDisplayFile.Text = LoadResString(offset + 2)
		mnuReceiveFile.Enabled = False
		mnuDisplayFile.Enabled = False
		mnuSendText.Enabled = False
		mnuEmbossFile.Visible = True
		mnuChatMode.Enabled = False
		mnuChatMode.Checked = False
		Bar1.Visible = True
		mnuUpgradeMB.Visible = True
		mnuMBConnect.Visible = True
		mnuMBDisconnect.Visible = True
		mnuMBMemory.Visible = True
		sbrStatus.Visible = False
		Me.tbrToolbar.Buttons.Item("sepBar3").Visible = True
		tbrToolbar.Buttons.Item("Directory").Visible = True
		tbrToolbar.Buttons.Item("EmbossFile").Visible = True
		tbrToolbar.Buttons.Item("UpgradeMBSoftware").Visible = True
		tbrToolbar.Buttons.Item("OpenLogFile").Enabled = False
		tbrToolbar.Buttons.Item("TransmitTextFile").ToolTipText = LoadResString(offset + 86)
		tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = False
		tbrToolbar.Buttons.Item("OpenLogFile").ToolTipText = LoadResString(offset + 84)
		tbrToolbar.Buttons.Item("DisplayFile").ToolTipText = LoadResString(offset + 85)
		tbrToolbar.Buttons.Item("DisplayFile").Enabled = False
		txtTerm.Text = ""
		' The screen was just cleared, so there is nothing to save until the next connect resets
		' this.
		ScreenSaved = True
		Me.MaximizeBox = False
		Me.Picture1.Visible = True
		sbrStatus.Visible = False
	End Sub
	
	Private Function modelStatusText() As String
		Dim i, w As Short
		Dim str1 As String
		
		str1 = vbNullString
		' With an empty VerStr the model text stays empty, the status bar is left as it was, and
		' only the language suffix below is added.
		If Len(VerStr) > 0 Then
			If MBNewVersion Then
				' The character before the first "." is compared, as text, and a digit before it
				' makes a two-digit major number. "8.05" gives V803 and V805; "8.03" gives V803
				' only; "9.00" and "10.1" give both.
				w = InStr(1, VerStr, ".")
				If w > 1 Then
					If VB.Mid(VerStr, w - 1, 1) > "8" Or (w > 2 AndAlso IsNumeric(VB.Mid(VerStr, w - 2, 1))) Then
						' V803 and V805 are only ever set True here, never cleared, so a value
						' from an earlier call persists.
						V803 = True
						V805 = True
					ElseIf VB.Mid(VerStr, w - 1, 1) = "8" Then
						' Two characters must follow the ".". "8.0" sets no flag.
						If Len(VerStr) >= w + 2 Then
							If VB.Mid(VerStr, w + 1, 1) > "0" Then
								V803 = True
								V805 = True
							ElseIf VB.Mid(VerStr, w + 2, 1) > "2" Then
								V803 = True
								If VB.Mid(VerStr, w + 2, 1) > "4" Then
									V805 = True
								End If
							End If
						End If
					End If
				Else
					V803 = True
					V805 = True
				End If
			End If
			sbrStatus.Visible = True
			If Option2 > 0 Then
				If MBNewVersion Then
					' The status bar shows for Option2 of 1 only when the firmware reached V805.
					sbrStatus.Visible = V805 Or Option2 >= 2
					i = Len(VerStr)
					If Option2 = 3 Then
						str1 = "Mountbatten Learning System "
					ElseIf i > 9 Or Option2 = 2 Then 
						str1 = "Mountbatten Professional "
					Else
						str1 = "Mountbatten Writer Plus "
					End If
					str1 = str1 & LoadResString(offset + 271) & VerStr
				Else
					str1 = "Mountbatten Option 2 " & LoadResString(offset + 271) & VerStr
					sbrStatus.Visible = False
				End If
			Else
				If MBNewVersion Then
					str1 = "Mountbatten Writer "
				Else
					str1 = "Mountbatten Standard "
				End If
				str1 = str1 & LoadResString(offset + 271) & VerStr
				sbrStatus.Visible = False
			End If
		End If
		
		Select Case ValidLanguage
			Case 1
				str1 = str1 & LoadResString(offset + 200)
			Case 2
				str1 = str1 & LoadResString(offset + 201)
			Case 3
				str1 = str1 & LoadResString(offset + 202)
			Case 4
				str1 = str1 & LoadResString(offset + 203)
			Case 5
				' Languages 5 and 8 swap resources 204 and 207 depending on V803.
				If V803 Then
					str1 = str1 & LoadResString(offset + 204)
				Else
					str1 = str1 & LoadResString(offset + 207)
				End If
			Case 6
				str1 = str1 & LoadResString(offset + 205)
			Case 7
				str1 = str1 & LoadResString(offset + 206)
			Case 8
				If V803 Then
					str1 = str1 & LoadResString(offset + 207)
				Else
					str1 = str1 & LoadResString(offset + 204)
				End If
			Case 9
				str1 = str1 & LoadResString(offset + 208)
			Case 10
				str1 = str1 & LoadResString(offset + 209)
			Case 11
				str1 = str1 & LoadResString(offset + 210)
			Case 12
				str1 = str1 & LoadResString(offset + 211)
			Case 13
				str1 = str1 & LoadResString(offset + 212)
			Case 14
				str1 = str1 & LoadResString(offset + 213)
			Case 15
				str1 = str1 & LoadResString(offset + 214)
			Case 16
				str1 = str1 & LoadResString(offset + 215)
			Case 17
				str1 = str1 & LoadResString(offset + 216)
			Case 18
				' Resource numbers are not in step with the language from here: 18 maps to 218, 19
				' to 219 and 20 to 217. A ValidLanguage outside 1 to 26 adds no suffix.
				str1 = str1 & LoadResString(offset + 218)
			Case 19
				str1 = str1 & LoadResString(offset + 219)
			Case 20
				str1 = str1 & LoadResString(offset + 217)
			Case 21
				str1 = str1 & LoadResString(offset + 220)
			Case 22
				str1 = str1 & LoadResString(offset + 221)
			Case 23
				str1 = str1 & LoadResString(offset + 222)
			Case 24
				str1 = str1 & LoadResString(offset + 223)
			Case 25
				str1 = str1 & LoadResString(offset + 224)
			Case 26
				str1 = str1 & LoadResString(offset + 225)
		End Select
		
		modelStatusText = str1
	End Function
	
	'UPGRADE_WARNING: Event mnuReceiveFile.Popup may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Public Sub mnuReceiveFile_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReceiveFile.Popup
		' Opening this menu runs the receive-file action directly.
		mnuReceiveFile_Click(eventSender, eventArgs)
	End Sub
End Class
