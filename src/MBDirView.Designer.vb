Option Strict Off
Option Explicit On
Partial Class MBDirView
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
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.List1 = New System.Windows.Forms.ListBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Text1 = New System.Windows.Forms.TextBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.Command3 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.Label1.Location = New System.Drawing.Point(12, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(240, 18)
		Me.Label1.Text = "Files on the MB:"
		Me.List1.Location = New System.Drawing.Point(12, 28)
		Me.List1.Name = "List1"
		Me.List1.Size = New System.Drawing.Size(260, 184)
		Me.List1.TabIndex = 0
		Me.Label2.Location = New System.Drawing.Point(12, 222)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(100, 18)
		Me.Label2.Text = "Name on the MB:"
		Me.Text1.Location = New System.Drawing.Point(116, 220)
		Me.Text1.Name = "Text1"
		Me.Text1.Size = New System.Drawing.Size(156, 22)
		Me.Text1.TabIndex = 1
		Me.Command1.Location = New System.Drawing.Point(288, 28)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(92, 32)
		Me.Command1.TabIndex = 2
		Me.Command1.Text = "&OK"
		Me.Command2.Location = New System.Drawing.Point(288, 68)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(92, 32)
		Me.Command2.TabIndex = 3
		Me.Command2.Text = "&Cancel"
		Me.Command3.Location = New System.Drawing.Point(288, 108)
		Me.Command3.Name = "Command3"
		Me.Command3.Size = New System.Drawing.Size(92, 32)
		Me.Command3.TabIndex = 4
		Me.Command3.Text = "&Delete"
		Me.CancelButton = Me.Command2
		Me.ClientSize = New System.Drawing.Size(396, 254)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.List1)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Text1)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command3)
		Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "MBDirView"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "MB Directory"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As MBDirView
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As MBDirView
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New MBDirView()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As MBDirView)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
End Class
