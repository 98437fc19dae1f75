Option Strict Off
Option Explicit On
Friend Class frmCancelSend
	Inherits System.Windows.Forms.Form

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' The send and receive loops test CancelSend and close this window themselves.
		CancelSend = True
	End Sub
End Class
