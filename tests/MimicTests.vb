' Mimic Connect and Disconnect, and the file jobs and typing while the Mimic is connected, through
' frmTerminal's own handlers; the stand-in plays the Mimic.
Public Class MimicTests

    ''' <summary>Answers the port dialog and the confirm dialog with OK and Connect.</summary>
    Private Shared Sub AnswerConnect()
        ' These are the same answers that ConnectTests.Connect queues, but no handler is called.
        ' That lets each test connect the Mimic either through the menu or through the indicator.
        Click(Of PortSelect)(Function(d) d.Command1)
        Click(Of frmCheck)(Function(d) d.Command1)
    End Sub

    ''' <summary>Types lines on the Mimic once the receive has started (its progress window is up).</summary>
    Private Shared Sub TypeWhenReceiving(ByVal mb As StandIn, ByVal ParamArray lines() As String)
        ' The 50 ms timer polls the progress window's visibility, so the lines are typed only
        ' after the receive has started listening.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               If Not frmCancelSend.DefInstance.Visible Then Return
                               ' The timer is stopped before typing, so the lines are typed once
                               ' and later ticks do nothing.
                               t.Stop()
                               For Each line As String In lines
                                   mb.Type(line)
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' AssertDisconnected checks the whole state that a Mimic disconnect must restore: the flag,
    ''' the port, the captions, the status texts and the menus.
    ''' </summary>
    Private Shared Sub AssertDisconnected(ByVal f As frmTerminal)
        Assert.False(mimicOn)
        Assert.False(f.AxMSCom.PortOpen)
        Assert.Equal(LoadResString(100), f.Text)
        Assert.Equal(LoadResString(135), f.Text1.Text)
        Assert.True(f.Text0.Visible)
        Assert.True(f.mnuMimicConnect.Enabled)
        Assert.False(f.mnuMimicDisconnect.Enabled)
        Assert.True(f.mnuMBConnect.Visible)
        Assert.True(f.mnuMBConnect.Enabled)
        Assert.Equal(LoadResString(1), f.mnuReceiveFile.Text)
        Assert.False(f.mnuReceiveFile.Enabled)
        Assert.False(f.mnuSendText.Enabled)
    End Sub

    <Fact>
    Public Sub ConnectWithNothingListeningStaysDisconnected()
        Using mb As New StandIn("--mimic")
            mb.Dispose()
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       AnswerConnect()
                       f.mnuMimicConnect_Click(f.mnuMimicConnect, EventArgs.Empty)
                       Assert.False(mimicOn)
                       Assert.False(f.AxMSCom.PortOpen)
                       Assert.Equal(LoadResString(100), f.Text)
                       Assert.True(f.mnuMimicConnect.Enabled)
                       Assert.False(f.mnuMimicDisconnect.Enabled)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub At9600ReceiveDisplaySendThenDisconnectAsksToSave()
        Using mb As New StandIn("--mimic")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ' While no MB is open the right indicator connects the Mimic.
                       AnswerConnect()
                       ' imgNotConnected(1) connects the Mimic here only because no MB is open.
                       Raise(f.imgNotConnected(1), "OnClick", EventArgs.Empty)
                       Assert.True(mimicOn)
                       ' Chr(3) is the first thing the Mimic receives after connecting. The 115200
                       ' test sees it again ahead of the typed keys.
                       mb.WaitFor(Chr(3))
                       Assert.Equal(LoadResString(140), f.Text)
                       ' With the settings untouched, the Mimic connects at 9600 on Com1.
                       Assert.Equal("9600,n,8,1 - Com1", f.Settings.Text)
                       Assert.Equal(LoadResString(134), f.Text1.Text)
                       Assert.False(f.Text0.Visible)
                       Assert.False(f.mnuMimicConnect.Enabled)
                       Assert.True(f.mnuMimicDisconnect.Enabled)
                       Assert.False(f.mnuMBConnect.Visible)
                       Assert.Equal(LoadResString(60), f.mnuReceiveFile.Text)
                       Assert.True(f.mnuReceiveFile.Enabled)
                       Assert.True(f.mnuDisplayFile.Enabled)
                       Assert.True(f.mnuSendText.Enabled)

                       ' Receive: everything the Mimic sends is saved; the line going quiet ends it.
                       ChooseFile(Path.Combine(mb.Folder, "recv.txt"))
                       ' The OK answer is for the message that ends the receive, whose caption is
                       ' checked below. The typing is scheduled before the handler runs because
                       ' the handler returns only once the receive is over.
                       Reply(DialogResult.OK)
                       TypeWhenReceiving(mb, "first line", "second line")
                       f.mnuReceiveFile_Click(f.mnuReceiveFile, EventArgs.Empty)
                       Assert.Equal(LoadResString(172), Captions.Last())
                       ' Each line from the Mimic is saved with a CRLF ending.
                       Assert.Equal("first line" & vbCrLf & "second line" & vbCrLf, mb.FileText("recv.txt"))
                       Assert.True(f.mnuReceiveFile.Enabled)

                       ' Display: the text is shown, and the menus come back once the line is quiet.
                       Reply(DialogResult.OK)
                       f.mnuDisplayFile_Click(f.mnuDisplayFile, EventArgs.Empty)
                       Assert.False(f.mnuMimicDisconnect.Enabled)
                       mb.Type("shown on the screen")
                       PumpUntil(Function() f.txtTerm.Text.Contains("shown on the screen"))
                       ' The second function supplies the text reported if the wait fails.
                       PumpUntil(Function() f.mnuDisplayFile.Enabled, Function() "display to end")
                       Assert.True(f.mnuMimicDisconnect.Enabled)
                       Assert.True(f.mnuSaveScreen.Enabled)

                       ' Send Text: the file reaches the Mimic.
                       Dim sendPath As String = Path.Combine(mb.Folder, "send.txt")
                       File.WriteAllText(sendPath, "Hello Mimic" & vbCrLf & "bye" & vbCrLf)
                       ChooseFile(sendPath)
                       f.mnuSendText_Click(f.mnuSendText, EventArgs.Empty)
                       mb.WaitFor("Hello Mimic" & vbLf & "bye" & vbLf)
                       Assert.True(f.mnuSendText.Enabled)

                       ' The screen holds unsaved text, so Disconnect asks first; No disconnects.
                       Reply(DialogResult.No)
                       f.mnuMimicDisconnect_Click(f.mnuMimicDisconnect, EventArgs.Empty)
                       Assert.Equal(LoadResString(179), Captions.Last())
                       AssertDisconnected(f)
                       Assert.Equal("", f.txtTerm.Text)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub At115200TypedKeysReachTheMimic()
        Using mb As New StandIn("--mimic")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ' The speed is set on the control before connecting, and the status bar
                       ' then reports it. At this speed Receive stays disabled.
                       f.AxMSCom.Settings = "115200,n,8,1"
                       AnswerConnect()
                       f.mnuMimicConnect_Click(f.mnuMimicConnect, EventArgs.Empty)
                       Assert.True(mimicOn)
                       Assert.Equal("115200,n,8,1 - Com1", f.Settings.Text)
                       Assert.False(f.mnuReceiveFile.Enabled)
                       Type(f.txtTerm, "typed keys")
                       ' The typed keys arrive after the Chr(3) sent on connect.
                       mb.WaitFor(Chr(3) & "typed keys")
                       ' Nothing unsaved on the screen: the right indicator disconnects without asking.
                       Raise(f.imgConnected(1), "OnClick", EventArgs.Empty)
                       AssertDisconnected(f)
                   End Sub)
        End Using
    End Sub
End Class
