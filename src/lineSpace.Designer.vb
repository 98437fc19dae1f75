<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class lineSpace
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try 
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Public WithEvents optFlow0 As System.Windows.Forms.RadioButton
	Public WithEvents optFlow1 As System.Windows.Forms.RadioButton
	Public WithEvents optFlow2 As System.Windows.Forms.RadioButton
	Public WithEvents optFlow3 As System.Windows.Forms.RadioButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.optFlow0 = New System.Windows.Forms.RadioButton
		Me.optFlow1 = New System.Windows.Forms.RadioButton
		Me.optFlow2 = New System.Windows.Forms.RadioButton
		Me.optFlow3 = New System.Windows.Forms.RadioButton
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.GroupBox3.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.optFlow0)
		Me.GroupBox3.Controls.Add(Me.optFlow1)
		Me.GroupBox3.Controls.Add(Me.optFlow2)
		Me.GroupBox3.Controls.Add(Me.optFlow3)
		Me.GroupBox3.Location = New System.Drawing.Point(24, 16)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(200, 176)
		Me.GroupBox3.TabIndex = 0
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Version"
		'
		'optFlow0 .. optFlow3
		'
		Me.optFlow0.Location = New System.Drawing.Point(24, 48)
		Me.optFlow0.Name = "optFlow0"
		Me.optFlow0.Size = New System.Drawing.Size(160, 24)
		Me.optFlow0.TabIndex = 0
		Me.optFlow0.Text = "Professional"
		Me.optFlow1.Location = New System.Drawing.Point(24, 80)
		Me.optFlow1.Name = "optFlow1"
		Me.optFlow1.Size = New System.Drawing.Size(160, 24)
		Me.optFlow1.TabIndex = 1
		Me.optFlow1.Text = "Writer Plus"
		Me.optFlow2.Location = New System.Drawing.Point(24, 112)
		Me.optFlow2.Name = "optFlow2"
		Me.optFlow2.Size = New System.Drawing.Size(160, 24)
		Me.optFlow2.TabIndex = 2
		Me.optFlow2.Text = "Writer"
		Me.optFlow3.Location = New System.Drawing.Point(24, 144)
		Me.optFlow3.Name = "optFlow3"
		Me.optFlow3.Size = New System.Drawing.Size(160, 24)
		Me.optFlow3.TabIndex = 3
		Me.optFlow3.Text = "Learning System"
		'
		'Command1
		'
		Me.Command1.Location = New System.Drawing.Point(240, 112)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(88, 32)
		Me.Command1.TabIndex = 1
		Me.Command1.Text = "&OK"
		'
		'Command2
		'
		Me.Command2.Location = New System.Drawing.Point(240, 152)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(88, 32)
		Me.Command2.TabIndex = 2
		Me.Command2.Text = "C&ancel"
		'
		'lineSpace
		'
		Me.ClientSize = New System.Drawing.Size(344, 208)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "lineSpace"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.GroupBox3.ResumeLayout(False)
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
