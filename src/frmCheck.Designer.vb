Option Strict Off
Option Explicit On
Partial Class frmCheck
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			End If
		End If
		InitializeComponent()
	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Text1 = New System.Windows.Forms.TextBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.Text1.BackColor = System.Drawing.SystemColors.Control
		Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Text1.Location = New System.Drawing.Point(16, 16)
		Me.Text1.Multiline = True
		Me.Text1.Name = "Text1"
		Me.Text1.ReadOnly = True
		Me.Text1.Size = New System.Drawing.Size(328, 72)
		Me.Text1.TabStop = False
		Me.Command1.Location = New System.Drawing.Point(72, 100)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(96, 32)
		Me.Command1.TabIndex = 0
		Me.Command1.Text = "&OK"
		Me.Command2.Location = New System.Drawing.Point(192, 100)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(96, 32)
		Me.Command2.TabIndex = 1
		Me.Command2.Text = "&Cancel"
		Me.AcceptButton = Me.Command1
		Me.CancelButton = Me.Command2
		Me.ClientSize = New System.Drawing.Size(360, 146)
		Me.Controls.Add(Me.Text1)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCheck"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmCheck
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmCheck
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmCheck()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmCheck)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
End Class
