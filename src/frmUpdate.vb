Option Strict Off
Option Explicit On
Friend Class frmUpdate
	Inherits System.Windows.Forms.Form
	
#Region "Upgrade Support "
	''' <summary>
	''' Holds the one shared form handed out by DefInstance; it is created on first read and
	''' replaced whenever the held form has been disposed.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmUpdate
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmUpdate
		Get
			' Once the form has been disposed, the next read builds a fresh instance instead of
			' handing back the dead one.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmUpdate()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	
	''' <summary>
	''' OK maps the checked option to an edition letter: optFlow3 gives "L", optFlow0 "F", optFlow1
	''' "P", and anything else, optFlow2 included, gives "W". Because Accept is overridable, a
	''' subclass decides where the letter is stored.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If optFlow3.Checked Then
			Accept("L")
		ElseIf optFlow0.Checked Then
			Accept("F")
		ElseIf optFlow1.Checked Then
			Accept("P")
		Else
			Accept("W")
		End If
		' This is the only path that clears NoChange; Cancel and Escape keep the True set in Load.
		NoChange = False
		Me.Close()
	End Sub
	
	''' <summary>The chosen edition goes to NVersion; the caller compares it with the current HVersion.</summary>
	Protected Overridable Sub Accept(ByVal edition As String)
		NVersion = edition
	End Sub
	
	''' <summary>
	''' Cancel closes without calling Accept, so no edition value is written.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' One handler serves both buttons and all four options, so Escape works whichever control has
	''' focus.
	''' </summary>
	Private Sub Control_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command1.KeyPress, Command2.KeyPress, optFlow0.KeyPress, optFlow1.KeyPress, optFlow2.KeyPress, optFlow3.KeyPress
		' 27 is Escape; it closes like Cancel, so NoChange stays True.
		If Asc(eventArgs.KeyChar) = 27 Then Me.Close()
	End Sub
	
	Private Sub frmUpdate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Captions are resource strings at offset plus a fixed index. Note that 272 goes to
		' optFlow3, the "L" option, while 273 to 275 go to optFlow0 through optFlow2.
		Me.Text = LoadResString(offset + 270)
		GroupBox3.Text = LoadResString(offset + 271)
		optFlow0.Text = LoadResString(offset + 273)
		optFlow1.Text = LoadResString(offset + 274)
		optFlow2.Text = LoadResString(offset + 275)
		optFlow3.Text = LoadResString(offset + 272)
		Command2.Text = LoadResString(offset + 26)
		' Start from the current edition; anything unknown shows as Writer, as OK maps it.
		Select Case HVersion
			Case "F" : optFlow0.Checked = True
			Case "P" : optFlow1.Checked = True
			Case "L" : optFlow3.Checked = True
			Case Else : optFlow2.Checked = True
		End Select
		' This is reset on every load so that an earlier OK does not carry over into a new
		' showing.
		NoChange = True
	End Sub
End Class
