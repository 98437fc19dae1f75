' The rules the jobs rest on: how received text reaches the screen, the port the dialog picks, the
' model text, and alt codes typed on the keypad.
Public Class RulesTests

    <Fact>
    Public Sub ReceivedTextFollowsTheScreenRules()
        Using mb As New StandIn()
            ' Backspace takes the character before it, a lone LF is dropped, CR becomes a line end,
            ' "{PC" code "}" is a control code, other braces are text, and the MB's DOS code page
            ' (0x82 is e acute) is shown as the screen's characters.
            Dim text As String = "ab" & Chr(8) & "c" & vbLf & "d" & vbCr & "{PC" & Chr(1) & "}e {x} caf"
            File.WriteAllBytes(Path.Combine(mb.Folder, "RULES.TXT"), Encoding.GetEncoding(1252).GetBytes(text).Concat({CByte(&H82)}).ToArray())
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       Click(Of MBDirView)(Function(d) d.Command1)
                       f.mnuDisplayFile_Click(f.mnuDisplayFile, EventArgs.Empty)
                       PumpUntil(Function() f.txtTerm.Text.EndsWith("caf" & ChrW(&HE9)), Function() "screen shows: " & f.txtTerm.Text)
                       Assert.Equal("acd" & vbLf & "e {x} caf" & ChrW(&HE9), f.txtTerm.Text.Replace(vbCr, ""))
                       PumpUntil(Function() f.mnuDisplayFile.Enabled)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectTakesThePortTheRegistryListsAndAUsbMB()
        Using mb As New StandIn("--com", "2")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       Assert.True(MBOpen)
                       Assert.Equal(2, f.AxMSCom.CommPort)
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                   End Sub)
        End Using
        Using mb As New StandIn("--usb")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       Assert.Equal("usb", f.AxMSCom.AccessibleName)
                       Assert.Equal("usb", MBPort)
                       mb.WaitFor("cmd: pc usb on")
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                   End Sub)
        End Using
    End Sub

    ''' <summary>The serial drivers' ports as the registry lists them (name, port); stand-ins write their own.</summary>
    Private Shared Sub ListPorts(ParamArray pairs() As String)
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Hardware\Devicemap\Serialcomm")
            For Each name As String In key.GetValueNames()
                key.DeleteValue(name)
            Next
            For i As Integer = 0 To pairs.Length - 1 Step 2
                key.SetValue(pairs(i), pairs(i + 1))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub PortDialogTakesTheListedPortsAndPutsTheOldOneBackOnCancel()
        ListPorts()
        Ui.Run(Sub()
                   Dim f As frmTerminal = NewTerminal()
                   ' No port at all: the dialog opens empty, and connecting finds no MB.
                   Click(Of PortSelect)(Function(d) d.Command1)
                   Click(Of frmCheck)(Function(d) d.Command1)
                   Reply(DialogResult.OK)
                   f.mnuMBConnect_Click(f.mnuMBConnect, EventArgs.Empty)
                   Assert.Equal(LoadResString(127), Captions.Last())

                   ' The current port is not listed: the first one is taken, two digits and all.
                   ListPorts("\Device\Serial0", "COM12")
                   f.AxMSCom.CommPort = 1
                   Click(Of PortSelect)(Function(d) d.Command1)
                   Click(Of frmCheck)(Function(d) d.Command2)
                   f.mnuMBConnect_Click(f.mnuMBConnect, EventArgs.Empty)
                   Assert.Equal(12, f.AxMSCom.CommPort)
                   Assert.Equal("COM12", f.AxMSCom.AccessibleName)

                   ' The USB port chosen, then Cancel: the port and its name are the old ones.
                   ListPorts("\Device\Serial0", "COM12", "\Device\Silabser0", "COM3")
                   Click(Of PortSelect)(Function(d)
                                            d.Combo1.SelectedIndex = d.Combo1.FindString("COM3")
                                            Return d.Command2
                                        End Function)
                   f.mnuMBConnect_Click(f.mnuMBConnect, EventArgs.Empty)
                   Assert.Equal(12, f.AxMSCom.CommPort)
                   Assert.Equal("COM12", f.AxMSCom.AccessibleName)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheStatusBarNamesTheModelAndVersion()
        For Each model As String In {"0", "3"}
            Using mb As New StandIn("--model", model, "--version", "V9.10")
                Ui.Run(Sub()
                           Dim f As frmTerminal = NewTerminal()
                           ConnectTests.Connect(f)
                           Assert.EndsWith(LoadResString(271) & "V9.10" & LoadResString(200), f.Settings.Text)
                           Assert.Contains(If(model = "0", "Writer ", "Learning System "), f.Settings.Text)
                           f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                       End Sub)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub AltCodesTypedOnTheKeypadGoOutAsOneCharacter()
        Using mb As New StandIn()
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       f.mnuChatMode_Click(f.mnuChatMode, EventArgs.Empty)
                       ' Num Lock off: Alt with Right (6) and Clear (5) gives 65; releasing Alt sends it.
                       Raise(f, "OnKeyUp", New KeyEventArgs(Keys.Alt Or Keys.Right))
                       Raise(f, "OnKeyUp", New KeyEventArgs(Keys.Alt Or Keys.Clear))
                       Raise(f, "OnKeyUp", New KeyEventArgs(Keys.Menu))
                       PumpUntil(Function() mb.Console.Split({"cmd: chat"}, StringSplitOptions.None)(1).Contains("A"), Function() "stand-in printed: " & mb.Console)
                   End Sub)
        End Using
    End Sub
End Class
