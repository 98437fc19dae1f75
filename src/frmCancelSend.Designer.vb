Option Strict Off
Option Explicit On
Partial Class frmCancelSend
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
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents ProgressBar1 As AxMSComctlLib.AxProgressBar
	Public WithEvents Command1 As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.ProgressBar1 = New AxMSComctlLib.AxProgressBar
		Me.Command1 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.Label1.Location = New System.Drawing.Point(16, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(392, 20)
		Me.Label2.Location = New System.Drawing.Point(16, 36)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(280, 20)
		Me.Label3.Location = New System.Drawing.Point(304, 36)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(104, 20)
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.ProgressBar1.Location = New System.Drawing.Point(16, 62)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(392, 20)
		Me.Command1.Location = New System.Drawing.Point(164, 94)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(96, 30)
		Me.Command1.TabIndex = 0
		Me.Command1.Text = "&Cancel"
		Me.ClientSize = New System.Drawing.Size(424, 136)
		Me.ControlBox = False
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Command1)
		Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "frmCancelSend"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)
	End Sub
#End Region
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmCancelSend
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmCancelSend
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmCancelSend()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmCancelSend)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
End Class
