<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmModel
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
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Option1 As System.Windows.Forms.RadioButton
	Public WithEvents Option2 As System.Windows.Forms.RadioButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.Option1 = New System.Windows.Forms.RadioButton
		Me.Option2 = New System.Windows.Forms.RadioButton
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(24, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(376, 40)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "The chosen edition differs from the current one. What do you want to do?"
		'
		'Option1
		'
		Me.Option1.Location = New System.Drawing.Point(24, 64)
		Me.Option1.Name = "Option1"
		Me.Option1.Size = New System.Drawing.Size(376, 24)
		Me.Option1.TabIndex = 1
		Me.Option1.Text = "Change the model only"
		'
		'Option2
		'
		Me.Option2.Location = New System.Drawing.Point(24, 96)
		Me.Option2.Name = "Option2"
		Me.Option2.Size = New System.Drawing.Size(376, 24)
		Me.Option2.TabIndex = 2
		Me.Option2.Text = "Upgrade the software and change the model"
		'
		'Command1
		'
		Me.Command1.Location = New System.Drawing.Point(216, 136)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(88, 32)
		Me.Command1.TabIndex = 3
		Me.Command1.Text = "&OK"
		'
		'Command2
		'
		Me.Command2.Location = New System.Drawing.Point(312, 136)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(88, 32)
		Me.Command2.TabIndex = 4
		Me.Command2.Text = "C&ancel"
		'
		'frmModel
		'
		Me.ClientSize = New System.Drawing.Size(424, 184)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Option1)
		Me.Controls.Add(Me.Option2)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmModel"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Model"
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
