<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPortProperty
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
	Public WithEvents cboSpeed As System.Windows.Forms.ComboBox
	Public WithEvents cboParity As System.Windows.Forms.ComboBox
	Public WithEvents cboDataBits As System.Windows.Forms.ComboBox
	Public WithEvents cboStopBits As System.Windows.Forms.ComboBox
	Public WithEvents cboHandshaking As System.Windows.Forms.ComboBox
	Public WithEvents chkEcho As System.Windows.Forms.CheckBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.cboSpeed = New System.Windows.Forms.ComboBox
		Me.cboParity = New System.Windows.Forms.ComboBox
		Me.cboDataBits = New System.Windows.Forms.ComboBox
		Me.cboStopBits = New System.Windows.Forms.ComboBox
		Me.cboHandshaking = New System.Windows.Forms.ComboBox
		Me.chkEcho = New System.Windows.Forms.CheckBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1 .. Label5
		'
		Me.Label1.Location = New System.Drawing.Point(16, 19)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(120, 24)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "&Bits per second:"
		Me.Label2.Location = New System.Drawing.Point(16, 51)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(120, 24)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "&Parity:"
		Me.Label3.Location = New System.Drawing.Point(16, 83)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(120, 24)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "&Data bits:"
		Me.Label4.Location = New System.Drawing.Point(16, 115)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(120, 24)
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "&Stop bits:"
		Me.Label5.Location = New System.Drawing.Point(16, 147)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(120, 24)
		Me.Label5.TabIndex = 8
		Me.Label5.Text = "&Handshaking:"
		'
		'cboSpeed: editable, so a speed outside the list still shows
		'
		Me.cboSpeed.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "38400", "57600", "115200"})
		Me.cboSpeed.Location = New System.Drawing.Point(144, 16)
		Me.cboSpeed.Name = "cboSpeed"
		Me.cboSpeed.Size = New System.Drawing.Size(176, 24)
		Me.cboSpeed.TabIndex = 1
		'
		'cboParity: the index selects the letter in "neoms"
		'
		Me.cboParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboParity.Items.AddRange(New Object() {"None", "Even", "Odd", "Mark", "Space"})
		Me.cboParity.Location = New System.Drawing.Point(144, 48)
		Me.cboParity.Name = "cboParity"
		Me.cboParity.Size = New System.Drawing.Size(176, 24)
		Me.cboParity.TabIndex = 3
		'
		'cboDataBits
		'
		Me.cboDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboDataBits.Items.AddRange(New Object() {"4", "5", "6", "7", "8"})
		Me.cboDataBits.Location = New System.Drawing.Point(144, 80)
		Me.cboDataBits.Name = "cboDataBits"
		Me.cboDataBits.Size = New System.Drawing.Size(176, 24)
		Me.cboDataBits.TabIndex = 5
		'
		'cboStopBits
		'
		Me.cboStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboStopBits.Items.AddRange(New Object() {"1", "1.5", "2"})
		Me.cboStopBits.Location = New System.Drawing.Point(144, 112)
		Me.cboStopBits.Name = "cboStopBits"
		Me.cboStopBits.Size = New System.Drawing.Size(176, 24)
		Me.cboStopBits.TabIndex = 7
		'
		'cboHandshaking: the index is the MSCommLib.HandshakeConstants value
		'
		Me.cboHandshaking.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboHandshaking.Items.AddRange(New Object() {"None", "XOn/XOff", "RTS", "RTS and XOn/XOff"})
		Me.cboHandshaking.Location = New System.Drawing.Point(144, 144)
		Me.cboHandshaking.Name = "cboHandshaking"
		Me.cboHandshaking.Size = New System.Drawing.Size(176, 24)
		Me.cboHandshaking.TabIndex = 9
		'
		'chkEcho
		'
		Me.chkEcho.Location = New System.Drawing.Point(144, 176)
		Me.chkEcho.Name = "chkEcho"
		Me.chkEcho.Size = New System.Drawing.Size(176, 24)
		Me.chkEcho.TabIndex = 10
		Me.chkEcho.Text = "&Echo"
		'
		'Command1
		'
		Me.Command1.Location = New System.Drawing.Point(136, 216)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(88, 32)
		Me.Command1.TabIndex = 11
		Me.Command1.Text = "&OK"
		'
		'Command2
		'
		Me.Command2.Location = New System.Drawing.Point(232, 216)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(88, 32)
		Me.Command2.TabIndex = 12
		Me.Command2.Text = "C&ancel"
		'
		'frmPortProperty
		'
		Me.ClientSize = New System.Drawing.Size(336, 264)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.cboSpeed)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.cboParity)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.cboDataBits)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.cboStopBits)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.cboHandshaking)
		Me.Controls.Add(Me.chkEcho)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmPortProperty"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Communication Port Settings"
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
