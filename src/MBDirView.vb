Option Strict Off
Option Explicit On
''' <summary>
''' The MB's directory. What OK does follows the flag the caller set: ReceiveFile, SendFile,
''' MBManagement, or none of them for Display File.
''' </summary>
Friend Class MBDirView
	Inherits System.Windows.Forms.Form
	Private FileNames As New Collection
	Private FileSizes As New Collection
	Private Accepted As Boolean

	Private Sub MBDirView_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.VisibleChanged
		If Not Visible Then Exit Sub
		' A closed dialog is shown again, not loaded, so each opening starts here.
		Accepted = False
		Me.Text = LoadResString(offset + 70)
		Command1.Text = LoadResString(offset + 25)
		Command2.Text = LoadResString(offset + 26)
		Text1.Text = SendFileName
		Text1.Visible = SendFile
		Label2.Visible = SendFile
		Command3.Visible = MBManagement
		ReadDir()
	End Sub

	''' <summary>Asks the MB for its file list; each chunk re-arms Timer4, whose quiet tick ends the list.</summary>
	Private Sub ReadDir()
		Dim line As Object
		Dim n As Integer
		List1.Items.Clear()
		FileNames.Clear()
		FileSizes.Clear()
		Cursor.Current = Cursors.WaitCursor
		SendCommand3(StartCmd & "dir" & EndCmd, 0, True)
		DoDir = True
		With frmTerminal.DefInstance.Timer4
			.Enabled = False
			.Interval = 1000
			.Enabled = True
		End With
		Do While DoDir
			Application.DoEvents()
		Loop
		Cursor.Current = Cursors.Default
		For Each line In Split(Replace(TmpStr, vbCr, ""), vbLf)
			n = InStrRev(line, " ")
			If n > 1 Then
				FileNames.Add(VB.Left(line, n - 1))
				FileSizes.Add(CInt(Val(Mid(line, n + 1))))
				List1.Items.Add(VB.Left(line, n - 1) & vbTab & Mid(line, n + 1))
			End If
		Next
		If List1.Items.Count > 0 Then List1.SelectedIndex = 0
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim i As Integer = List1.SelectedIndex + 1
		If SendFile Then
			SendFileName = Trim(Text1.Text)
			If SendFileName = "" Then Exit Sub
			VZ80File = SendFileName
			VZ80 = True
		ElseIf i = 0 Then
			Exit Sub
		ElseIf ReceiveFile Then
			ReceiveFileName = FileNames(i)
			FLength = FileSizes(i)
			DirRet = 1
		ElseIf MBManagement Then
			DirRet = 0
		Else
			' Display File: the screen takes the text until Timer4 ends the display after 5 s of quiet.
			DisplayFile = DisplayFile + 2
			frmTerminal.DefInstance.txtTerm.ReadOnly = False
			With frmTerminal.DefInstance.Timer4
				.Enabled = False
				.Interval = 5000
				.Enabled = True
			End With
			SendCommand3(StartCmd & "d " & FileNames(i) & EndCmd, 0, False)
			DirRet = 1
		End If
		Accepted = True
		Me.Close()
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub

	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Dim i As Integer = List1.SelectedIndex + 1
		If i = 0 Then Exit Sub
		SendCommand3(StartCmd & "del " & FileNames(i) & EndCmd, 0, False)
		ReadDir()
	End Sub

	Private Sub MBDirView_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Cancel, Esc or closing the window.
		If Not Accepted Then DirRet = 0
		' ShowData shows nothing while these are set.
		ReceiveFile = False
		SendFile = False
	End Sub
End Class
