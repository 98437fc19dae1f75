Option Strict Off
Option Explicit On
''' <summary>
''' Edits the terminal port's serial settings. Load splits the current Settings string into the four
''' lists and reads handshaking and local echo. OK rebuilds the string, applies it and the
''' handshaking to the port, updates Echo and saves all three for the next start.
''' </summary>
Friend Class frmPortProperty
	Inherits System.Windows.Forms.Form
	
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmPortProperty
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmPortProperty
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmPortProperty()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	
	' Parity letters of the Settings string, in the order of the cboParity names.
	Private Const Parity As String = "neoms"
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim s As String
		Dim App As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
		' Any error, from the port or from saving, is shown and the dialog stays open.
		Try
			' Parity index 0, speed 9600, 8 data bits and 1 stop bit give "9600,n,8,1"; Mid is
			' one-based, hence the +1.
			s = cboSpeed.Text & "," & Mid(Parity, cboParity.SelectedIndex + 1, 1) & "," & cboDataBits.Text & "," & cboStopBits.Text
			With frmTerminal.DefInstance.AxMSCom
				.Settings = s
				.Handshaking = CType(cboHandshaking.SelectedIndex, MSCommLib.HandshakeConstants)
				Echo = chkEcho.Checked
				' Saved under the names frmTerminal_Load reads back at the next start.
				SaveSetting(App, "Properties", "Settings", s)
				SaveSetting(App, "Properties", "Handshaking", CStr(CShort(.Handshaking)))
				SaveSetting(App, "Properties", "Echo", CStr(Echo))
			End With
		Catch
			MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
			Exit Sub
		End Try
		Me.Close()
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	Private Sub Control_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command1.KeyPress, Command2.KeyPress, cboSpeed.KeyPress, cboParity.KeyPress, cboDataBits.KeyPress, cboStopBits.KeyPress, cboHandshaking.KeyPress, chkEcho.KeyPress
		' 27 is Escape; it closes without applying anything.
		If Asc(eventArgs.KeyChar) = 27 Then Me.Close()
	End Sub
	
	Private Sub frmPortProperty_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Settings is "speed,parity,databits,stopbits", for example "9600,n,8,1".
		Dim s() As String = Split(frmTerminal.DefInstance.AxMSCom.Settings, ",")
		' Padding to four entries keeps s(1) to s(3) in range when Settings has fewer commas.
		ReDim Preserve s(3)
		cboSpeed.Text = s(0)
		' InStr is one-based and returns 0 when the letter is absent, so "e" becomes index 1 and
		' an unknown letter becomes -1, which leaves nothing selected.
		cboParity.SelectedIndex = InStr(Parity, LCase(s(1))) - 1
		cboDataBits.SelectedIndex = cboDataBits.Items.IndexOf(s(2))
		cboStopBits.SelectedIndex = cboStopBits.Items.IndexOf(s(3))
		' The handshaking value serves directly as the list index, and Command1 casts the index
		' back, so the list items must stay in the enumeration's order.
		cboHandshaking.SelectedIndex = frmTerminal.DefInstance.AxMSCom.Handshaking
		chkEcho.Checked = Echo
	End Sub
End Class
