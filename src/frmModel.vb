Option Strict Off
Option Explicit On
''' <summary>
''' Confirms an edition change and returns the answer through module-level flags. Load checks
''' Option1 and sets NoChange True. OK records Option1 in ModelUpdate, copies NVersion into
''' HVersion, clears NoChange and closes. Cancel or Escape only close, so the caller sees NoChange
''' still True.
''' </summary>
Friend Class frmModel
	Inherits System.Windows.Forms.Form
	
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmModel
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmModel
		Get
			' A new form is built on first use or once the previous instance is disposed, so Load
			' runs again and resets Option1 and NoChange.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmModel()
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
		' The edition chosen in frmUpdate becomes current; ModelUpdate tells the caller to send no software.
		ModelUpdate = Option1.Checked
		HVersion = NVersion
		NoChange = False
		Me.Close()
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	Private Sub Control_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command1.KeyPress, Command2.KeyPress, Option1.KeyPress, Option2.KeyPress
		' 27 is Escape; it closes like Cancel, so NoChange stays True.
		If Asc(eventArgs.KeyChar) = 27 Then Me.Close()
	End Sub
	
	Private Sub frmModel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Option1.Checked = True
		NoChange = True
	End Sub
End Class
