Option Strict Off
Option Explicit On
Friend Class frmCheck
	Inherits System.Windows.Forms.Form

	Private Sub frmCheck_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.VisibleChanged
		' Closing the window without a button counts as Cancel; a closed dialog is shown again, not loaded.
		If Visible Then DirRet = 0
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		DirRet = 1
		Me.Close()
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		DirRet = 0
		Me.Close()
	End Sub
End Class
