' Lets the user pick a serial port for frmTerminal's AxMSCom control from the ports listed in the
' Windows registry. On load it fills Combo1 from HARDWARE\DEVICEMAP\SERIALCOMM and selects the
' entry matching the current CommPort, or the first entry if none matches. It then records
' CommPort, AccessibleName and MBPort so they can be put back. DirRet is 1 during load so the
' change handler ignores selections made by code, then 0 so the user's picks update the control at
' once. OK sets DirRet back to 1 and saves the settings, so the Closed handler keeps the new port;
' any other close restores the recorded values.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class PortSelect
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Snapshot taken at the end of load and written back in PortSelect_Closed when the dialog
	''' closes without OK.
	''' </summary>
	Private oldCommPort As Short
	Private oldName, oldPort As String
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Dim Index As Integer
        ' Acts only after load has set DirRet to 0, because the SelectedIndex assignments made
        ' during load raise this event too.
        If DirRet = 0 Then
            ' Characters 4 to 6 of the entry are read as the port number: "COM12    VCP" gives "12
            ' " and CInt yields 12, while "COM3    " gives "3  ", which CInt also accepts as 3.
            Index = CInt(Mid(Combo1.Text, 4, 3))
            frmTerminal.DefInstance.AxMSCom.CommPort = Index
            ' Entries carrying the USB label set AccessibleName to "usb" and leave MBPort
            ' unchanged.
            If (Microsoft.VisualBasic.Right(Combo1.Text, 17) = "Mountbatten (USB)") Then
                frmTerminal.DefInstance.AxMSCom.AccessibleName = "usb"
            Else
                ' Other entries use the text before the first space, the port name such as COM3,
                ' as AccessibleName, and MBNewVersion decides MBPort.
                Index = InStr(Combo1.Text, " ")
                frmTerminal.DefInstance.AxMSCom.AccessibleName = Microsoft.VisualBasic.Left(Combo1.Text, Index - 1)
                If MBNewVersion Then
                    MBPort = "s1"
                Else
                    MBPort = "cs"
                End If
            End If
        End If
	End Sub
	
	Private Sub Combo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Esc (27) closes without OK, so PortSelect_Closed restores the old port; both buttons
		' repeat this handling.
		If KeyAscii = 27 Then Me.Close()
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Errors from saving are ignored, so OK still accepts the choice and closes.
        On Error Resume Next
        ' Stores the control's Settings string with SaveSetting under the assembly name, section
        ' "Properties", key "Settings".
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Properties", "Settings", frmTerminal.DefInstance.AxMSCom.Settings)
        ' Marks the choice as accepted so PortSelect_Closed skips the restore.
        DirRet = 1
        Me.Close()
	End Sub
	
	Private Sub Command1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 Then Me.Close()
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
	End Sub
	
	Private Sub Command2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Command2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 Then Me.Close()
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		' Opens frmPortProperty modeless, alongside this dialog.
		Dim frm As New frmPortProperty
		frm.Show()
	End Sub
	
	Private Sub PortSelect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim IsUSB As Boolean
        Dim Found As Boolean
        Dim i As Integer
        Dim sepLoc As Integer
        Dim PortName As String
        Dim Index As Integer

        ' Keeps Combo1_SelectedIndexChanged inert while the list is filled and selected in code.
        DirRet = 1

        'portsbox is the list instance for reporting ports available
        Combo1.Items.Clear()

        Try

            'start searching for ports
            Dim view_key As RegistryKey = Registry.LocalMachine.OpenSubKey("Hardware\Devicemap\Serialcomm")
            'fetch all names/value pairs from the key
            Dim value_names() As String = view_key.GetValueNames()

            'process resulting array
            Dim ValueCount As Integer = value_names.Length
            If ValueCount > 0 Then
                'for each pair detected, show outputs
                Do While i < ValueCount
                    ' Value names look like \Device\Serial0. The leading backslash is dropped,
                    ' then the loop below removes every path part up to the last backslash,
                    ' leaving Serial0.
                    If Microsoft.VisualBasic.Left(value_names(i), 1) = "\" Then
                        PortName = Mid(value_names(i), 2)
                    Else
                        PortName = value_names(i)
                    End If
                    'remove leading path informations
                    Do
                        sepLoc = InStr(PortName, "\")
                        If sepLoc Then
                            PortName = Mid(PortName, sepLoc + 1)
                        End If
                    Loop While sepLoc
                    'remove device id
                    If LCase(Microsoft.VisualBasic.Left(PortName, 6)) = "serial" Then
                        PortName = ""
                    ElseIf LCase(Microsoft.VisualBasic.Left(PortName, 3)) = "com" Then
                        PortName = ""
                    ElseIf LCase(Microsoft.VisualBasic.Left(PortName, 4)) = "slab" Or LCase(Microsoft.VisualBasic.Left(PortName, 4)) = "sila" Then

                        '* USB entry fix
                        IsUSB = True
                        PortName = "Mountbatten (USB)"

                    Else
                        'strip out no radix form the end
                        PortName = Microsoft.VisualBasic.Left(PortName, Len(PortName) - 1)
                    End If
                    ' The shown entry is the value data (the port name such as COM3), four spaces,
                    ' then the label. Serial0 therefore shows as "COM3    ", and the first space
                    ' ends the port name.
                    PortName = view_key.GetValue(value_names(i)) & "    " & PortName
                    'fill portbox list
                    Combo1.Items.Add(PortName)

                    '* extract the numerical value of the port for use as commport ID
                    Index = CInt(Mid(PortName, 4, 3))
                    ' The combo index equals i because each value adds one item. Only the first
                    ' entry whose number equals CommPort is selected, and Found then blocks the
                    ' fallback below.
                    If Index = frmTerminal.DefInstance.AxMSCom.CommPort Then
                        If Not Found Then
                            Combo1.SelectedIndex = i
                            If (Microsoft.VisualBasic.Right(Combo1.Text, 17) = "Mountbatten (USB)") Then
                                frmTerminal.DefInstance.AxMSCom.AccessibleName = "usb"
                            Else
                                sepLoc = InStr(Combo1.Text, " ")
                                frmTerminal.DefInstance.AxMSCom.AccessibleName = Microsoft.VisualBasic.Left(Combo1.Text, sepLoc - 1)
                                If MBNewVersion Then
                                    MBPort = "s1"
                                Else
                                    MBPort = "cs"
                                End If
                            End If
                        End If
                        Found = True
                    End If

                    i = i + 1
                Loop

                ' With no match the first entry is selected, and its name and MBPort are applied
                ' the same way as above.
                If Not Found Then
                    Combo1.SelectedIndex = 0
                    If (Microsoft.VisualBasic.Right(Combo1.Text, 17) = "Mountbatten (USB)") Then
                        frmTerminal.DefInstance.AxMSCom.AccessibleName = "usb"
                    Else
                        sepLoc = InStr(Combo1.Text, " ")
                        frmTerminal.DefInstance.AxMSCom.AccessibleName = Microsoft.VisualBasic.Left(Combo1.Text, sepLoc - 1)
                        If MBNewVersion Then
                            MBPort = "s1"
                        Else
                            MBPort = "cs"
                        End If
                    End If
                End If
            End If

            view_key.Close()

        Catch ex As Exception
            ' Any exception while reading the key is reported here, and load continues with the
            ' captions and the snapshot.
            MsgBox("Error: """ & ex.Message & """", MsgBoxStyle.Critical, "RegistryClient")
        End Try

        ' Captions are resource strings numbered from offset.
        Me.Text = LoadResString(offset + 180)
        Command1.Text = LoadResString(offset + 25)
        Command2.Text = LoadResString(offset + 26)
        Command3.Text = LoadResString(offset + 251)

        Frame1.Text = LoadResString(offset + 181)
        Label1.Text = LoadResString(offset + 182)

        ' Records the port shown when the dialog opens, for restoring on cancel; with no port
        ' listed the current one stays.
        If Combo1.Items.Count = 0 Then Index = frmTerminal.DefInstance.AxMSCom.CommPort Else Index = CInt(Mid(Combo1.Text, 4, 3))
        oldCommPort = Index
        oldName = frmTerminal.DefInstance.AxMSCom.AccessibleName
        oldPort = MBPort
        ' Aligns CommPort with the entry shown, which differs from the previous port when no entry
        ' matched.
        frmTerminal.DefInstance.AxMSCom.CommPort = Index
        ' From here on, user selections apply to the control immediately.
        DirRet = 0
	End Sub
	
	Private Sub PortSelect_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Cancel, Esc or closing the window leaves DirRet at 0, so the port from load is put back.
        If DirRet = 0 Then
            frmTerminal.DefInstance.AxMSCom.CommPort = oldCommPort
            frmTerminal.DefInstance.AxMSCom.AccessibleName = oldName
            MBPort = oldPort
        End If
        Me.Close()
	End Sub
End Class
