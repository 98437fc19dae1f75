' Stand-in for the Common Dialog ActiveX control (AxMSComDlg.AxCommonDialog): the file dialog,
' handed on to the WinForms OpenFileDialog. ActiveX controls do not exist under Mono. Paths come
' back with backslashes, as the Windows dialog gives them (MONO_IOMAP=all lets them stand).
Namespace AxMSComDlg

    Public Class AxCommonDialog
        Inherits Control
        Implements ISupportInitialize

        Public Property OcxState As AxHost.State
        Public Property DialogTitle As String = ""
        Public Property Filter As String = ""
        Public Property FilterIndex As Short = 1
        Public Property FileName As String = ""
        Public Property InitDir As String = ""
        Public Property Flags As Integer
        Public Property CancelError As Boolean

        Public Sub New()
            Visible = False
        End Sub

        ''' <summary>
        ''' Shows the file dialog. A name that does not exist yet is taken unless Flags holds &amp;H1000
        ''' (file must exist); Cancel raises error 32755 when CancelError is set.
        ''' </summary>
        Public Sub ShowOpen()
            Using dlg As New OpenFileDialog()
                dlg.Title = DialogTitle
                dlg.Filter = Filter
                dlg.FilterIndex = FilterIndex
                dlg.FileName = FileName
                dlg.InitialDirectory = InitDir.Replace("\", "/")
                dlg.CheckFileExists = (Flags And &H1000) <> 0
                If dlg.ShowDialog() = DialogResult.OK Then
                    FileName = dlg.FileName.Replace("/", "\")
                ElseIf CancelError Then
                    Err.Raise(32755, , "Cancel was selected.")
                End If
            End Using
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
