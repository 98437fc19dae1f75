' Connects the terminal form to the MB device, disconnects from it, and probes the serial port for
' a Mimic link. Connecting runs the PortSelect dialog and then the frmCheck dialog, and stops if
' DirRet is 0 after either one. It then calls devConnection and, when MBOk is set, sends setup
' commands and lays out menus and toolbar according to MBNewVersion and BootVersion. Disconnecting
' first offers to save the screen and leaves chat mode, then do_mbDisconnect sends the shutdown
' commands, disables the connected-only items and closes AxMSCom. The form-level flags MBOpen,
' Connected, GoodPort, ScreenSaved and DirRet carry state between these handlers.
Option Strict Off
Option Explicit On
Partial Friend Class frmTerminal
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Under On Error Resume Next a failing step is skipped instead of ending the handler, so the
	''' UI updates further down still run after a failed send.
	''' </summary>
	Public Sub mnuMBConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMBConnect.Click
		On Error Resume Next
		Dim i As Short
		Dim Cmd2 As String
		Dim SettingsText As String
		PortSelect.DefInstance.ShowDialog()
		' DirRet is read after each modal dialog; 0 ends the connect before anything is changed.
		If DirRet = 0 Then Exit Sub
		frmCheck.DefInstance.Text = LoadResString(offset + 127)
		frmCheck.DefInstance.Text1.Text = LoadResString(offset + 128)
		frmCheck.DefInstance.Command1.Text = LoadResString(offset + 34)
		frmCheck.DefInstance.Command2.Text = LoadResString(offset + 26)
		frmCheck.DefInstance.ShowDialog()
		If DirRet = 0 Then Exit Sub
		' Cleared once both dialogs have passed.
		DirRet = 0
		MBOpen = True
		If MBOpen Then
			devConnection()
			' When devConnection leaves Connected at 0, the cursor and frmWait are reset here,
			' because the normal path does this only at the end.
			If Connected = 0 Then
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				frmWait.DefInstance.Close()
				Exit Sub
			End If
			Dim cnt As Short
			cnt = 0
			For i = 0 To 3
				If ValidPort(i) Then cnt = cnt + 1
			Next i
			' MBOk chooses between the connected setup and the failure path, which resets
			' Connected and GoodPort and shows a message.
			If MBOk Then
				VerStr = ""
				V803 = False
				V805 = False
				
				' For all connects the MB text window is cleared.
				
				txtTerm.Text = ""
				txtTerm.SelectionStart = 0
				
				' The version query is skipped in boot mode unless user_only is set.
				If Not BootVersion Or user_only Then VerCmd()
				
				' An older MB (MBNewVersion false) gets the blit command only when Option2 is
				' positive, and the Mimic connect menu is enabled for it.
				If Not MBNewVersion Then
					' First command alters Mimic baud rate to MB baud rate.
					If Option2 > 0 Then
						Cmd2 = StartCmd & "blit on" & EndCmd
						SendCommand2(Cmd2, 0, False)
					End If
					Text1.Enabled = True
					Text1.Text = LoadResString(offset + 110)
					Text1.Enabled = False
					mnuMimicConnect.Enabled = True
					mnuMimicDisconnect.Enabled = False
				Else
					Text1.Enabled = True
					Text1.Text = LoadResString(offset + 109)
					Text1.Enabled = False
				End If
				
				mnuHelpTopics.Enabled = Not BootVersion
				
				' turn on the n word
				If Not BootVersion Then
					Cmd2 = StartCmd & "nw on" & EndCmd
					SendCommand3(Cmd2, 0, False)
				End If
				' The title depends on offset: at 18000 it is resource offset+121 followed by "
				' 5.0SL", otherwise offset+129 followed by " V5.0SL".
				If offset = 18000 Then
					Me.Text = LoadResString(offset + 121) & " 5.0SL"
				Else
					Me.Text = LoadResString(offset + 129) & " V5.0SL"
				End If
				
				mnuMBConnect.Enabled = False
				mnuMBDisconnect.Enabled = True
				mnuPortSettings.Text = LoadResString(offset + 250)
				mnuMimicConnect.Text = LoadResString(offset + 78)
				mnuMimicDisconnect.Text = LoadResString(offset + 79)
				ToolTip1.SetToolTip(imgConnected(1), LoadResString(offset + 106))
				ToolTip1.SetToolTip(imgNotConnected(1), LoadResString(offset + 106))
				'toolbar stuff
				If MBNewVersion And BootVersion Then
					Text1.Visible = False
					Frame1(1).Visible = False
					mnuMimicConnect.Enabled = False
					mnuUpgradeMB.Enabled = True
					mnuReceiveFile.Enabled = False
					mnuPortSettings.Visible = Not (BootLoad)
					If TestVer > 0 Then
						mnuUpgradeMB.Text = LoadResString(offset + 269)
					Else
						mnuUpgradeMB.Text = LoadResString(offset + 6)
					End If
					mnuDisplayFile.Visible = False
					mnuEmbossFile.Visible = False
					mnuChatMode.Visible = False
					
					If TestVer > 0 Then
						tbrToolbar.Buttons.ControlDefault("UpgradeMBSoftware").ToolTipText = LoadResString(offset + 269)
					Else
						tbrToolbar.Buttons.ControlDefault("UpgradeMBSoftware").ToolTipText = LoadResString(offset + 268)
					End If
					tbrToolbar.Buttons.ControlDefault("OpenLogFile").Visible = False
					tbrToolbar.Buttons.ControlDefault("UpgradeMBSoftware").Visible = True
					tbrToolbar.Buttons.ControlDefault("UpgradeMBSoftware").Enabled = True
					tbrToolbar.Buttons.ControlDefault("sepBar3").Visible = False
					tbrToolbar.Buttons.ControlDefault("sepBar4").Visible = False
					tbrToolbar.Buttons.ControlDefault("DisplayFile").Visible = False
					tbrToolbar.Buttons.ControlDefault("Directory").Visible = False
					tbrToolbar.Buttons.ControlDefault("SaveFile").Visible = False
					tbrToolbar.Buttons.ControlDefault("EmbossFile").Visible = False
					tbrToolbar.Buttons.ControlDefault("TransmitTextFile").Visible = False
					
					' Only TestVer = 1 selects the alternate settings label, while the upgrade
					' texts above switch on any positive TestVer.
					If TestVer = 1 Then
						SettingsText = LoadResString(offset + 266)
					Else
						SettingsText = LoadResString(offset + 131)
					End If
					
				Else
					mnuReceiveFile.Text = LoadResString(offset + 1)
					tbrToolbar.Buttons.ControlDefault("OpenLogFile").ToolTipText = LoadResString(offset + 84)
					tbrToolbar.Buttons.ControlDefault("sepBar3").Visible = True
					tbrToolbar.Buttons.ControlDefault("sepBar4").Visible = True
					tbrToolbar.Buttons.ControlDefault("UpgradeMBSoftware").Visible = False
					
					mnuSendText.Enabled = True
					mnuEmbossFile.Enabled = True
					mnuMBMemory.Enabled = True
					mnuChatMode.Enabled = True
					mnuChatMode.Checked = False
					mnuPortSettings.Visible = False
					Echo = True
					sbrStatus.Panels.Item(0).Text = LoadResString(offset + 111)
					tbrToolbar.Buttons.ControlDefault("Directory").Visible = True
					tbrToolbar.Buttons.ControlDefault("Directory").Enabled = True
					tbrToolbar.Buttons.ControlDefault("TransmitTextFile").Visible = True
					tbrToolbar.Buttons.ControlDefault("TransmitTextFile").Enabled = True
					mnuReceiveFile.Enabled = True
					mnuDisplayFile.Visible = True
					mnuDisplayFile.Enabled = True
					tbrToolbar.Buttons.ControlDefault("OpenLogFile").Visible = True
					tbrToolbar.Buttons.ControlDefault("OpenLogFile").Enabled = True
					tbrToolbar.Buttons.ControlDefault("DisplayFile").Visible = True
					tbrToolbar.Buttons.ControlDefault("DisplayFile").Enabled = True
					tbrToolbar.Buttons.ControlDefault("EmbossFile").Visible = True
					tbrToolbar.Buttons.ControlDefault("EmbossFile").Enabled = True
					tbrToolbar.Buttons.ControlDefault("SaveFile").Visible = True
					' In the full layout the settings label comes from modelStatusText.
					SettingsText = modelStatusText()
					
					Cmd2 = StartCmd & MBPort & " off" & EndCmd
					SendCommand3(Cmd2, 0, False)
				End If
				Settings.Text = SettingsText
				Settings.ToolTipText = LoadResString(offset + 88)
				Text0.Enabled = True
				Text0.Text = LoadResString(offset + 132)
				Text0.Enabled = False
				imgConnected(0).BringToFront()
				CancelPicture()
				
				sbrStatus.Visible = True
				ScreenSaved = False
				Me.MaximizeBox = True
				StartTiming()
				' ValidLanguage 24 and 26 get their own terminal fonts; for 26 the AMILA_SP font
				' is applied only when BrlFontInstalled, and chat mode is toggled by calling its
				' click handler.
				If ValidLanguage = 24 Then
					txtTerm.Font = New System.Drawing.Font("Batang", 19.0!, System.Drawing.FontStyle.Regular)
				ElseIf ValidLanguage = 26 Then
					If BrlFontInstalled Then
						txtTerm.Font = New System.Drawing.Font("AMILA_SP", 14.0!, System.Drawing.FontStyle.Regular)
					End If
					mnuChatMode_Click(eventSender, eventArgs)
				End If
			Else
				' The terminal is shown as not connected only if a connection had been counted in
				' Connected.
				MBOpen = False
				If Connected > 0 Then
					Text0.Enabled = True
					Text0.Text = LoadResString(offset + 133)
					Text0.Enabled = False
					imgNotConnected(0).BringToFront()
					Connected = 0
					GoodPort = 0
				End If
				ret = MsgBox(LoadResString(offset + 126), MsgBoxStyle.Exclamation, LoadResString(offset + 127))
			End If
			' The cursor reset and frmWait close run after both MBOk outcomes.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			frmWait.DefInstance.Close()
		End If
	End Sub
	
	
	''' <summary>
	''' New-version MB clears BootVersion and user_only and sends the pc command with a 1000
	''' argument and True; an older MB gets four commands, including em on. Afterwards the menus,
	''' toolbar and status texts return to the disconnected state and AxMSCom is closed if open.
	''' </summary>
	Private Sub do_mbDisconnect()
		Dim Cmd2 As String
		
		' do for all disconnects
		If MBNewVersion Then
			If BootVersion Then BootVersion = False
			user_only = False
			
			Cmd2 = StartCmd & "nw off" & EndCmd
			SendCommand2(Cmd2, 0, False)
			Cmd2 = StartCmd & "pc " & MBPort & " off" & EndCmd
			SendCommand2(Cmd2, 1000, True)
		Else
			Cmd2 = StartCmd & MBPort & " off" & EndCmd
			SendCommand2(Cmd2, 0, False)
			
			Cmd2 = StartCmd & "em on" & EndCmd
			SendCommand2(Cmd2, 0, False)
			Cmd2 = StartCmd & "nw off" & EndCmd
			SendCommand2(Cmd2, 0, False)
			Cmd2 = StartCmd & "pc off" & EndCmd
			SendCommand2(Cmd2, 0, False)
			
		End If
		
		' toolbar stuff
		mnuMBConnect.Enabled = True
		mnuMBDisconnect.Enabled = False
		mnuMBMemory.Enabled = False
		tbrToolbar.Buttons.ControlDefault("Directory").Enabled = False
		mnuSendText.Enabled = False
		mnuEmbossFile.Enabled = False
		tbrToolbar.Buttons.ControlDefault("EmbossFile").Enabled = False
		tbrToolbar.Buttons.ControlDefault("TransmitTextFile").Enabled = False
		mnuChatMode.Enabled = False
		mnuChatMode.Checked = False
		mnuUpgradeMB.Enabled = False
		tbrToolbar.Buttons.ControlDefault("UpgradeMBSoftware").Enabled = False
		mnuReceiveFile.Enabled = False
		mnuDisplayFile.Enabled = False
		tbrToolbar.Buttons.ControlDefault("OpenLogFile").Enabled = False
		tbrToolbar.Buttons.ControlDefault("DisplayFile").Enabled = False
		MBOpen = False
		' embOpen runs unless embOff is set.
		If Not embOff Then embOpen()
		
		' Version state is cleared here as it is at connect.
		VerStr = ""
		V803 = False
		V805 = False
		
		
		Text0.Enabled = True
		Text0.Text = LoadResString(offset + 133)
		Text0.Enabled = False
		Text1.Enabled = True
		Text1.Text = LoadResString(offset + 135)
		Text1.Enabled = False
		Text1.Visible = True
		Frame1(1).Visible = True
		mnuMimicConnect.Enabled = True
		mnuMimicConnect.Text = LoadResString(offset + 14)
		mnuMimicDisconnect.Text = LoadResString(offset + 15)
		ToolTip1.SetToolTip(imgNotConnected(1), LoadResString(offset + 134))
		ToolTip1.SetToolTip(imgConnected(1), LoadResString(offset + 134))
		imgNotConnected(0).BringToFront()
		
		sbrStatus.Visible = False
		
		If AxMSCom.PortOpen Then AxMSCom.PortOpen = False
		Connected = 0
		
	End Sub
	
	''' <summary>
	''' Opening this menu runs the full disconnect handler.
	''' </summary>
	Public Sub mnuMBDisconnect_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMBDisconnect.Popup
		mnuMBDisconnect_Click(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' The save prompt appears when Clear Screen is enabled, boot mode is off and the screen is
	''' unsaved; Cancel stops the disconnect, and so does a Cancel left in ret by the save handler.
	''' </summary>
	Public Sub mnuMBDisconnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMBDisconnect.Click
		Dim x As Short
		
		
		If (mnuClearScreen.Enabled) And (Not BootVersion) And (Not ScreenSaved) Then
			' No disconnects without saving.
			x = MsgBox(LoadResString(offset + 178), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, LoadResString(offset + 137))
			If x = MsgBoxResult.Cancel Then Exit Sub
			If x = MsgBoxResult.Yes Then
				mnuSaveScreen_Click(mnuSaveScreen, New System.EventArgs())
				If ret = MsgBoxResult.Cancel Then Exit Sub
			End If
		End If
		
		' ScreenSaved is set whichever answer was given, before the teardown starts.
		ScreenSaved = True
		
		' Chat mode is switched off through its own handler before the shutdown commands are sent.
		If mnuChatMode.Checked Then
			mnuChatMode_Click(eventSender, eventArgs)
		End If
		
		do_mbDisconnect()
		
		If AxMSCom.PortOpen Then AxMSCom.PortOpen = False
		Connected = 0
		
		
		mnuHelpTopics.Enabled = True
		Me.Text = LoadResString(offset + 100)
		txtTerm.Text = ""
		Me.MaximizeBox = False
		Picture1.Visible = True
		sbrStatus.Visible = False
		' BufferSize goes back to 0 along with the cleared terminal text.
		BufferSize = 0
		mnuPortSettings.Visible = False
	End Sub
	
	''' <summary>
	''' Opening this menu runs the memory click handler.
	''' </summary>
	Public Sub mnuMBMemory_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMBMemory.Popup
		mnuMBMemory_Click(eventSender, eventArgs)
	End Sub
	
	Public Sub mnuMBMemory_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMBMemory.Click
		
		' MBManagement is true only for the duration of the directory call.
		MBManagement = True
		mnuMBDirectory_Click()
		MBManagement = False
		
		' When Echo is on, MBPort off is sent again afterwards, as at connect.
		If Echo = True Then
			Dim Cmd2 As String = StartCmd & MBPort & " off" & EndCmd
			SendCommand3(Cmd2, 0, False)
		End If
		
		txtTerm.Focus()
		
	End Sub
	
	''' <summary>
	''' Runs the two dialogs with Mimic texts, then probes the port. It returns True when SendChar
	''' of Chr(3) succeeds, with GoodPort set to the port index plus one; on failure DirRet is set
	''' to 1.
	''' </summary>
	Private Function mimic_connected() As Boolean
		
		GoodPort = 0
		
		PortSelect.DefInstance.ShowDialog()
		If DirRet = 0 Then
			mimic_connected = False
			Exit Function
		End If
		
		frmCheck.DefInstance.Text = LoadResString(offset + 139)
		frmCheck.DefInstance.Text1.Text = LoadResString(offset + 183)
		frmCheck.DefInstance.Command1.Text = LoadResString(offset + 34)
		frmCheck.DefInstance.Command2.Text = LoadResString(offset + 26)
		frmCheck.DefInstance.ShowDialog()
		If DirRet = 0 Then
			mimic_connected = False
			Exit Function
		End If
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Dim i As Short
		For i = 0 To 3
			ValidPort(i) = False
		Next 
		' From here errors do not raise, so Err.Number is checked right after opening the port.
		On Error Resume Next
		
		
		' Only index 0 is probed, so a successful probe sets GoodPort to 1.
		For i = 0 To 0
			System.Windows.Forms.Application.DoEvents()
			If Not AxMSCom.PortOpen Then
				AxMSCom.PortOpen = True
				If Err.Number Then GoTo NextPort
			End If
			
			ValidPort(i) = True
			' A failed SendChar marks the port invalid and closes it.
			If Not SendChar(Chr(3)) Then
				ValidPort(i) = False
				If AxMSCom.PortOpen Then AxMSCom.PortOpen = False
			Else
				GoodPort = i + 1
				Exit For
			End If
NextPort: 
		Next 
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		mimic_connected = (GoodPort > 0)
		If Not mimic_connected Then DirRet = 1
	End Function
	
	''' <summary>
	''' Opening this menu runs the Mimic connect click handler.
	''' </summary>
	Public Sub mnuMimicConnect_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMimicConnect.Popup
		mnuMimicConnect_Click(eventSender, eventArgs)
	End Sub
End Class
