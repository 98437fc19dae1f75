' The MB file jobs through the directory dialog: receive and save, display, send, emboss, memory.
Public Class FileJobTests

    Private Shared Function Connected(ByVal mb As StandIn) As frmTerminal
        ' NOTE.TXT is written with CR-only line ends. The receive test below expects CRLF in the
        ' saved copy, so the line ends are converted on the way in.
        File.WriteAllText(Path.Combine(mb.Folder, "NOTE.TXT"), "Line one" & vbCr & "Line two" & vbCr)
        Dim f As frmTerminal = NewTerminal()
        ConnectTests.Connect(f)
        Assert.True(MBOpen)
        Return f
    End Function

    Private Shared Function TempFile(ByVal text As String) As String
        ' A random name under the temp folder does not exist yet. When text is Nothing, the first
        ' save therefore meets no overwrite question. When text is given, the file is created so
        ' it can be sent.
        Dim name As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
        If text IsNot Nothing Then File.WriteAllText(name, text)
        Return name
    End Function

    <Fact>
    Public Sub ReceiveSavesTheChosenFileAndAsksBeforeOverwriting()
        Using mb As New StandIn()
            Ui.Run(Sub()
                       Dim f As frmTerminal = Connected(mb)
                       Dim target As String = TempFile(Nothing)
                       ' Command1 accepts the directory dialog's selection, and the pr command
                       ' checked below shows that NOTE.TXT was the file taken.
                       Click(Of MBDirView)(Function(d) d.Command1)
                       ChooseFile(target)
                       f.mnuReceiveFile_Click(f.mnuReceiveFile, EventArgs.Empty)
                       mb.WaitFor("cmd: pr NOTE.TXT")
                       ' Each CR from the MB arrives in the saved file as CRLF.
                       Assert.Equal("Line one" & vbCrLf & "Line two" & vbCrLf, File.ReadAllText(target))

                       ' An existing file: No asks for another name, and Cancel there ends the job.
                       Click(Of MBDirView)(Function(d) d.Command1)
                       ChooseFile(target)
                       ' The target now exists, so the handler asks before overwriting. No sends
                       ' it back to the file dialog, and the Nothing queued next cancels that
                       ' dialog, which ends the job.
                       Reply(DialogResult.No)
                       ChooseFile(Nothing)
                       f.mnuReceiveFile_Click(f.mnuReceiveFile, EventArgs.Empty)
                       Assert.Equal(LoadResString(141), Captions.Last())
                       Assert.True(f.mnuReceiveFile.Enabled)
                       Assert.True(f.tbrToolbar.Buttons("OpenLogFile").Enabled)
                       ' DirRet is back to 0, so the directory dialog's result does not carry over
                       ' into the next job.
                       Assert.Equal(0, DirRet)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ReceiveCancelledInTheDirectoryOrTheProgressWindow()
        Using mb As New StandIn()
            Ui.Run(Sub()
                       Dim f As frmTerminal = Connected(mb)
                       ' Command2 cancels the directory dialog, so no pr command is sent to the
                       ' MB.
                       Click(Of MBDirView)(Function(d) d.Command2)
                       f.mnuReceiveFile_Click(f.mnuReceiveFile, EventArgs.Empty)
                       Assert.True(f.mnuReceiveFile.Enabled)
                       Assert.DoesNotContain("cmd: pr", mb.Console)

                       ' A 60000-character file keeps the transfer running long enough for the
                       ' progress window's Command1 to stop it partway through. That window is
                       ' answered with modal:=False because it stays open while the data arrives.
                       File.WriteAllText(Path.Combine(mb.Folder, "BIG.TXT"), New String("x"c, 60000))
                       Dim target As String = TempFile(Nothing)
                       Click(Of MBDirView)(Function(d) d.Command1)
                       ChooseFile(target)
                       Click(Of frmCancelSend)(Function(d) d.Command1, modal:=False)
                       f.mnuReceiveFile_Click(f.mnuReceiveFile, EventArgs.Empty)
                       ' A saved file shorter than the source shows the transfer stopped early.
                       ' The menus are enabled again all the same.
                       Assert.True(New FileInfo(target).Length < 60000)
                       Assert.True(f.mnuReceiveFile.Enabled)
                       Assert.True(f.mnuSendText.Enabled)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DisplayShowsTheFileAndTheMenusComeBack()
        Using mb As New StandIn()
            Ui.Run(Sub()
                       Dim f As frmTerminal = Connected(mb)
                       Click(Of MBDirView)(Function(d) d.Command1)
                       f.mnuDisplayFile_Click(f.mnuDisplayFile, EventArgs.Empty)
                       PumpUntil(Function() f.txtTerm.Text.Contains("Line two"))
                       ' Display turns its own menu off while the MB is still sending, and turns
                       ' it back on once the file has been shown.
                       Assert.False(f.mnuDisplayFile.Enabled)
                       PumpUntil(Function() f.mnuDisplayFile.Enabled)
                       Assert.True(f.mnuReceiveFile.Enabled)
                       Assert.True(f.txtTerm.ReadOnly)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SendTextStoresTheFileAndMemoryManagementListsAndDeletesIt()
        Using mb As New StandIn()
            Ui.Run(Sub()
                       Dim f As frmTerminal = Connected(mb)
                       ' The PC file is chosen first. The directory dialog then supplies the name
                       ' to store it under, typed into Text1 before Command1 is pressed.
                       ChooseFile(TempFile("Sent text" & vbCrLf))
                       Click(Of MBDirView)(Function(d)
                                               d.Text1.Text = "NEW.TXT"
                                               Return d.Command1
                                           End Function)
                       f.mnuSendText_Click(f.mnuSendText, EventArgs.Empty)
                       mb.WaitFor("stored NEW.TXT")
                       ' The stored copy keeps the CRLF line ends exactly as they were sent.
                       Assert.Equal("Sent text" & vbCrLf, mb.FileText("NEW.TXT"))

                       ' The next listing shows it; Delete removes it on the MB and lists again.
                       Dim listed As New List(Of String)
                       ' The callback selects NEW.TXT, presses Command3 to delete it, and copies
                       ' the list as it stands after the new listing. It then closes the dialog
                       ' with Command2.
                       Click(Of MBDirView)(Function(d)
                                               d.List1.SelectedIndex = d.List1.FindString("NEW.TXT")
                                               d.Command3.PerformClick()
                                               listed.AddRange(d.List1.Items.Cast(Of String)())
                                               Return d.Command2
                                           End Function)
                       f.mnuMBMemory_Click(f.mnuMBMemory, EventArgs.Empty)
                       mb.WaitFor("cmd: del NEW.TXT")
                       Assert.False(File.Exists(Path.Combine(mb.Folder, "NEW.TXT")))
                       ' One entry left in the list shows that NEW.TXT has gone from the new
                       ' listing.
                       Assert.Equal(1, listed.Count)
                       Assert.Equal(0, DirRet)

                       ' Cancel in the file dialog sends nothing.
                       ChooseFile(Nothing)
                       f.mnuSendText_Click(f.mnuSendText, EventArgs.Empty)
                       ' When the file dialog is cancelled, the handler returns with Send Text
                       ' still enabled.
                       Assert.True(f.mnuSendText.Enabled)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub EmbossPutsTheTextIntoTheEmbosserAndLongFilesGetEpdFirst()
        Using mb As New StandIn()
            Ui.Run(Sub()
                       Dim f As frmTerminal = Connected(mb)
                       ChooseFile(TempFile("Emboss me" & vbCrLf))
                       f.mnuEmbossFile_Click(f.mnuEmbossFile, EventArgs.Empty)
                       ' A short file turns the embosser on, and its text appears in EMBOSSED.OUT
                       ' without an epd command being sent first.
                       mb.WaitFor("cmd: em on")
                       PumpUntil(Function() File.Exists(Path.Combine(mb.Folder, "EMBOSSED.OUT")) AndAlso mb.FileText("EMBOSSED.OUT").Contains("Emboss me"))
                       Assert.DoesNotContain("cmd: epd", mb.Console)

                       ' 16400 characters is long enough that the emboss job sends epd before the
                       ' text.
                       ChooseFile(TempFile(New String("b"c, 16400)))
                       f.mnuEmbossFile_Click(f.mnuEmbossFile, EventArgs.Empty)
                       mb.WaitFor("cmd: epd")
                       ' This waits until the output file holds the whole long text. It compares
                       ' against a length above 16400 characters, not an exact count.
                       PumpUntil(Function() mb.FileText("EMBOSSED.OUT").Length >= 16400 + 11)
                       Assert.True(f.mnuEmbossFile.Enabled)
                   End Sub)
        End Using
    End Sub
End Class
