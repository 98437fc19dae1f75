' Start, MB Connect and Disconnect, chat mode and the embosser, through frmTerminal's own handlers.
Public Class ConnectTests

    ''' <summary>Answers the port dialog and the confirm dialog with OK and connects.</summary>
    Friend Shared Sub Connect(ByVal f As frmTerminal)
        ' Both dialog answers are queued before mnuMBConnect_Click runs, because that handler
        ' opens the port dialog and then the confirm dialog. Command1 is the button that accepts
        ' each of them. The tests in the other files that connect an MB go through this helper as
        ' well.
        Click(Of PortSelect)(Function(d) d.Command1)
        Click(Of frmCheck)(Function(d) d.Command1)
        f.mnuMBConnect_Click(f.mnuMBConnect, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub MainWindowLoadsWithEnglishMenusAndToolbar()
        Ui.Run(Sub()
                   Dim f As frmTerminal = NewTerminal()
                   Assert.Equal("&File", f.mnuFile.Text)
                   Assert.Equal("&MB Connect...", f.mnuMBConnect.Text)
                   Assert.Equal("Help &Topics", f.mnuHelpTopics.Text)
                   Assert.Equal("MB Disconnected", f.Text0.Text)
                   Assert.False(f.tbrToolbar.Buttons("UpgradeMBSoftware").Visible)
                   Assert.Equal(LoadResString(86), f.tbrToolbar.Buttons("TransmitTextFile").ToolTipText)
                   ' The OK answer is queued before the About handler runs, so the box that
                   ' handler shows is answered and the test does not wait on it.
                   Reply(DialogResult.OK)
                   f.mnuHelpAbout_Click(f.mnuHelpAbout, EventArgs.Empty)
               End Sub)
    End Sub

    <Fact>
    Public Sub ConnectChatEmbosserAndDisconnect()
        Using mb As New StandIn()
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       Connect(f)
                       Assert.True(MBOpen)
                       Assert.Equal("s1", MBPort)
                       Assert.Contains("V8.05", f.Settings.Text)
                       Assert.Equal(LoadResString(132), f.Text0.Text)
                       Assert.True(f.mnuMBDisconnect.Enabled)
                       ' ConnectTime starting with 00:00:0 means between 0 and 9 seconds have
                       ' passed, which shows that the connection clock has started.
                       PumpUntil(Function() f.ConnectTime.Text.StartsWith("00:00:0"))

                       ' Chat: typed keys go to the MB, which echoes them; its own keys appear too.
                       f.mnuChatMode_Click(f.mnuChatMode, EventArgs.Empty)
                       Assert.True(f.mnuChatMode.Checked)
                       mb.WaitFor("cmd: chat")
                       Type(f.txtTerm, "hi")
                       mb.WaitFor("hi")
                       PumpUntil(Function() f.txtTerm.Text.Contains("hi"))
                       mb.Type("from the MB")
                       PumpUntil(Function() f.txtTerm.Text.Contains("from the MB"))
                       ' Esc and End type the command braces.
                       Type(f.txtTerm, Chr(27) & "nw on")
                       Raise(f.txtTerm, "OnKeyUp", New KeyEventArgs(Keys.End))
                       ' The MB reports the text between the Esc and End braces as the command "nw
                       ' on", not as chat text.
                       mb.WaitFor("cmd: nw on")
                       f.mnuChatMode_Click(f.mnuChatMode, EventArgs.Empty)
                       ' A second click on Chat Mode turns chat off, and the screen goes back to
                       ' read-only.
                       Assert.True(f.txtTerm.ReadOnly)

                       ' The right indicator switches the embosser.
                       Raise(f.imgNotConnected(1), "OnClick", EventArgs.Empty)
                       mb.WaitFor("cmd: em on")
                       ' embOff is the shared flag that follows the embosser's state after each
                       ' click on the indicator.
                       Assert.False(embOff)
                       Raise(f.imgConnected(1), "OnClick", EventArgs.Empty)
                       mb.WaitFor("cmd: em off")
                       Assert.True(embOff)

                       ' The No answer is queued for the question that the disconnect handler asks
                       ' before it closes the port.
                       Reply(DialogResult.No)
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                       ' The off command names s1, the same port that MBPort held after
                       ' connecting.
                       mb.WaitFor("cmd: pc s1 off")
                       Assert.False(MBOpen)
                       ' The program's flag and the comm control's port are checked separately,
                       ' because either one could stay open on its own.
                       Assert.False(f.AxMSCom.PortOpen)
                       Assert.Equal(LoadResString(133), f.Text0.Text)
                       Assert.True(f.mnuMBConnect.Enabled)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub OldFirmwareConnectsThroughCs()
        Using mb As New StandIn("--old")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       Connect(f)
                       Assert.True(MBOpen)
                       Assert.Equal("cs", MBPort)
                       Assert.False(MBNewVersion)
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                       ' With old firmware the off command is sent without a port name.
                       mb.WaitFor("cmd: pc off")
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectWithoutMBSaysNoneAnswered()
        Using mb As New StandIn()
            mb.Dispose()
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       Click(Of PortSelect)(Function(d) d.Command1)
                       Click(Of frmCheck)(Function(d) d.Command1)
                       ' This OK answers the message box shown when no MB answers. Captions.Last()
                       ' then gives that box's caption.
                       Reply(DialogResult.OK)
                       f.mnuMBConnect_Click(f.mnuMBConnect, EventArgs.Empty)
                       Assert.Equal(LoadResString(127), Captions.Last())
                       Assert.False(MBOpen)
                       ' A failed connect leaves MB Connect enabled so the user can try again.
                       Assert.True(f.mnuMBConnect.Enabled)
                   End Sub)
        End Using
    End Sub
End Class
