' A modal-style dialog that asks for one of four mode choices and a text value, then returns them
' through shared variables rather than a return value. On load, captions come from resource
' strings at offset plus fixed ids, the text box is cleared, optFlow0 is selected and NoChange is
' set True. Only Command1 writes HVersion and SerialTxt and sets NoChange False before closing, so
' every other way out leaves NoChange True and lets the caller tell a cancel from a confirm.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class PagingSet
	Inherits System.Windows.Forms.Form
	
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As PagingSet
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Returns the cached form, building a new one when none exists or the last one was disposed
	''' after closing; the initializing flag is True only while that constructor runs.
	''' </summary>
	Public Shared Property DefInstance() As PagingSet
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New PagingSet()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		SerialTxt = ""
		' Maps the selection to one letter: optFlow3 gives L, optFlow0 F, optFlow1 P, and any
		' other case, such as optFlow2, gives W.
		If optFlow3.Checked Then
			HVersion = "L"
		ElseIf optFlow0.Checked Then 
			HVersion = "F"
		ElseIf optFlow1.Checked Then
			HVersion = "P"
		Else
			HVersion = "W"
		End If
		
		SerialTxt = Text3.Text
		NoChange = False
		Me.Close()
	End Sub
	
	Private Sub Command1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command1.KeyPress
		' Escape (27) closes without changing NoChange, so it acts as cancel; a zero character is
		' marked handled and swallowed.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 Then Me.Close()
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	Private Sub Command2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 Then Me.Close()
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub PagingSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Text = LoadResString(offset + 270)
		GroupBox3.Text = LoadResString(offset + 271)
		optFlow0.Text = LoadResString(offset + 273)
		optFlow1.Text = LoadResString(offset + 274)
		optFlow2.Text = LoadResString(offset + 275)
		optFlow3.Text = LoadResString(offset + 272)
		Label3.Text = LoadResString(offset + 276)
		Command2.Text = LoadResString(offset + 26)
		Text3.Text = ""
		optFlow0.Checked = True
		NoChange = True
	End Sub
	
	Private Sub Option1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Option1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim idx As Short = Option1.GetIndex(eventSender)
		If KeyAscii = 27 Then Me.Close()
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub Text3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 Then Me.Close()
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
End Class
