Option Strict Off
Option Explicit On
''' <summary>The edition dialog of frmUpdate, where OK keeps or changes the current edition, HVersion.</summary>
Friend Class lineSpace
	Inherits frmUpdate
	
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As lineSpace
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Shadows gives lineSpace its own shared instance, kept apart from the one behind
	''' frmUpdate.DefInstance.
	''' </summary>
	Public Shared Shadows Property DefInstance() As lineSpace
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New lineSpace()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	
	Public Sub New()
		MyBase.New()
		' When DefInstance is building it, the new object stores itself before the getter assigns
		' it. A plain New leaves the shared instance alone.
		If m_vb6FormDefInstance Is Nothing And m_InitializingDefInstance Then m_vb6FormDefInstance = Me
	End Sub
	
	''' <summary>
	''' OK writes the letter straight into HVersion instead of NVersion. The base handler still
	''' clears NoChange and closes.
	''' </summary>
	Protected Overrides Sub Accept(ByVal edition As String)
		HVersion = edition
	End Sub
End Class
