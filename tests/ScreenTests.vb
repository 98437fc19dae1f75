' Port settings, Save Display, Clear Screen, Exit and Help Topics.
Public Class ScreenTests

    <Fact>
    Public Sub PortSettingsAreUsedAndKeptAfterARestart()
        Ui.Run(Sub()
                   Dim f As frmTerminal = NewTerminal()
                   ' The port properties dialog is answered with modal:=False because the menu
                   ' opens it without blocking. PumpUntil waits until the new settings reach the
                   ' comm control. Handshaking index 2 comes out as comRTS.
                   Click(Of frmPortProperty)(Function(d)
                                                 d.cboSpeed.Text = "19200"
                                                 d.cboHandshaking.SelectedIndex = 2
                                                 d.chkEcho.Checked = False
                                                 Return d.Command1
                                             End Function, modal:=False)
                   f.mnuPortSettings.PerformClick()
                   PumpUntil(Function() f.AxMSCom.Settings = "19200,n,8,1")
                   Assert.Equal(MSCommLib.HandshakeConstants.comRTS, f.AxMSCom.Handshaking)
                   ' keepSettings:=True builds a fresh terminal that keeps the stored settings, as
                   ' after a restart. Speed, handshaking and the cleared echo box all come back.
                   f = NewTerminal(keepSettings:=True)
                   Assert.Equal("19200,n,8,1", f.AxMSCom.Settings)
                   Assert.Equal(MSCommLib.HandshakeConstants.comRTS, f.AxMSCom.Handshaking)
                   Assert.False(Echo)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveDisplayWritesTheScreenAndAsksBeforeOverwriting()
        Ui.Run(Sub()
                   Dim f As frmTerminal = NewTerminal()
                   ' The random name does not exist yet, so the first save asks nothing.
                   Dim target As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
                   f.txtTerm.Text = "first"
                   ChooseFile(target)
                   f.mnuSaveScreen_Click(f.mnuSaveScreen, EventArgs.Empty)
                   Assert.Equal("first", File.ReadAllText(target).TrimEnd())

                   f.txtTerm.Text = "second"
                   ChooseFile(target)
                   ' The target exists now, so Yes answers the overwrite question and the new text
                   ' replaces the old.
                   Reply(DialogResult.Yes)
                   f.mnuSaveScreen_Click(f.mnuSaveScreen, EventArgs.Empty)
                   Assert.Equal(LoadResString(175), Captions.Last())
                   Assert.Equal("second", File.ReadAllText(target).TrimEnd())

                   ' Saved before Clear Screen to a folder nothing can be written to: the error is
                   ' shown and the text stays.
                   f.txtTerm.Text = ""
                   f.txtTerm.Text = "third"
                   ' Yes answers Clear Screen's save question. /proc cannot be written to, and the
                   ' OK is for the error box, whose text names the file.
                   Reply(DialogResult.Yes)
                   ChooseFile("/proc/screen.txt")
                   Reply(DialogResult.OK)
                   f.mnuClearScreen_Click(f.mnuClearScreen, EventArgs.Empty)
                   ' Because the save failed, the screen is not cleared.
                   Assert.Equal("third", f.txtTerm.Text)
                   Assert.Contains("screen.txt", Messages.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearScreenAsksToSaveUnsavedText()
        Ui.Run(Sub()
                   Dim f As frmTerminal = NewTerminal()
                   f.txtTerm.Text = "keep"
                   ' Cancel on the save question leaves the text on the screen.
                   Reply(DialogResult.Cancel)
                   f.mnuClearScreen_Click(f.mnuClearScreen, EventArgs.Empty)
                   Assert.Equal("keep", f.txtTerm.Text)

                   Dim target As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
                   ' Yes saves the text to the chosen file before the screen is cleared. Clear
                   ' Screen is then disabled, since there is nothing left to clear.
                   Reply(DialogResult.Yes)
                   ChooseFile(target)
                   f.mnuClearScreen_Click(f.mnuClearScreen, EventArgs.Empty)
                   Assert.Equal("", f.txtTerm.Text)
                   Assert.Equal("keep", File.ReadAllText(target).TrimEnd())
                   Assert.False(f.mnuClearScreen.Enabled)

                   f.txtTerm.Text = "drop"
                   ' No clears the screen without saving.
                   Reply(DialogResult.No)
                   f.mnuClearScreen_Click(f.mnuClearScreen, EventArgs.Empty)
                   Assert.Equal("", f.txtTerm.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveAndDisconnectsTheMBFirst()
        Using mb As New StandIn()
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       f.txtTerm.Text = "unsaved"
                       ' Cancel on the save question stops the exit, and the window stays up.
                       Reply(DialogResult.Cancel)
                       f.mnuFileExit_Click(f.mnuFileExit, EventArgs.Empty)
                       Assert.True(f.Visible)

                       Reply(DialogResult.No)
                       f.mnuFileExit_Click(f.mnuFileExit, EventArgs.Empty)
                       ' After No the form may be closed either by hiding or by disposing, so both
                       ' are accepted.
                       Assert.True(f.IsDisposed Or Not f.Visible)
                       ' Exit sends "nw off" and then turns the port off before the program ends.
                       mb.WaitFor("cmd: nw off")
                       mb.WaitFor("cmd: pc s1 off")
                       Assert.False(MBOpen)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub HelpTopicsShowsTheEnglishHelp()
        ' The closer thread fills this in with the viewer's command line. That is also what ends
        ' its search.
        Dim shown As String = Nothing
        ' The help viewer is a program of its own: it is found, looked at and closed as a user would.
        Dim closer As New Threading.Thread(Sub()
                                                 ' The search gives up after 20 seconds, so the test
                                                 ' cannot hang if the viewer never starts.
                                                 Dim until As Date = Date.Now.AddSeconds(20)
                                                 Do While shown Is Nothing And Date.Now < until
                                                     For Each p As Process In Process.GetProcesses()
                                                         Dim cmd As String = ""
                                                         Try
                                                             ' A process that has exited or cannot be read throws
                                                             ' here. It is skipped, leaving cmd empty.
                                                             cmd = File.ReadAllText("/proc/" & p.Id & "/cmdline")
                                                         Catch
                                                         End Try
                                                         If cmd.Contains("winhlp32.exe") Then
                                                             ' The two-second wait lets the viewer's window come
                                                             ' up before the process is killed.
                                                             Threading.Thread.Sleep(2000)
                                                             shown = cmd
                                                             p.Kill()
                                                         End If
                                                     Next
                                                     Threading.Thread.Sleep(200)
                                                 Loop
                                             End Sub)
        closer.Start()
        Ui.Run(Sub()
                   Dim f As frmTerminal = NewTerminal()
                   f.mnuHelpTopics_Click(f.mnuHelpTopics, EventArgs.Empty)
               End Sub)
        ' Join waits for the closer thread, so shown is set before it is checked.
        closer.Join()
        ' The viewer was started with the English help file's name.
        Assert.Contains("MB_CommEng.hlp", shown)
    End Sub
End Class
