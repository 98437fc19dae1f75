' File > Upgrade MB Software on the four kinds of MB firmware, through frmTerminal's own handlers. The
' stand-in takes the image as the MB would and keeps it as UPGRADE.BIN or UPGRADE.SFX.
Public Class UpgradeTests
    ' The image: data bytes of 0x80 and above, and a gap that the conversion fills with 0xFF.
    Private Shared ReadOnly Low() As Byte = Enumerable.Range(&H78, 16).Select(Function(i) CByte(i)).ToArray()
    Private Shared ReadOnly High() As Byte = {&HFF, &H80, &H1, &HAA}
    ''' <summary>
    ''' Image is 16 + 16 + 4 = 36 bytes: Low sits at addresses 0x00 to 0x0F, the sixteen 0xFF bytes
    ''' fill 0x10 to 0x1F, and High starts at 0x20, which is where HexFile places its second data
    ''' record.
    ''' </summary>
    Private Shared ReadOnly Image() As Byte = Low.Concat(Enumerable.Repeat(CByte(255), 16)).Concat(High).ToArray()

    ''' <summary>An Intel HEX record with the checksum that brings its bytes to 0 modulo 256.</summary>
    Private Shared Function Record(ByVal address As Integer, ByVal type As Byte, ParamArray data() As Byte) As String
        ' A record's bytes are the data count, the address's high and low bytes, and the type,
        ' followed by the data; Record(0, 1) gives 00 00 00 01, whose checksum is FF.
        Dim b As New List(Of Byte) From {CByte(data.Length), CByte(address \ 256), CByte(address Mod 256), type}
        b.AddRange(data)
        ' Mod binds tighter than minus, so this is 256 minus (sum Mod 256), taken Mod 256 once
        ' more; without the outer Mod, a sum that is already a multiple of 256 would give 256,
        ' which overflows CByte.
        b.Add(CByte((256 - b.Sum(Function(x) CInt(x)) Mod 256) Mod 256))
        ' X2 writes each byte as two upper-case hex digits, and each record ends with CR LF.
        Return ":" & String.Concat(b.Select(Function(x) x.ToString("X2"))) & vbCrLf
    End Function

    ''' <summary>The image as a HEX file; spoiled, its first data record has a wrong checksum.</summary>
    Private Shared Function HexFile(ByVal mb As StandIn, ByVal name As String, Optional ByVal spoiled As Boolean = False) As String
        ' The Low record's bytes sum to 16 + 2040 = 2056, which is 8 modulo 256, so its checksum
        ' is F8.
        Dim first As String = Record(0, 0, Low)
        ' Cutting four characters drops the checksum's two digits and the CR LF, so writing 00 in
        ' their place makes the checksum wrong, since F8 is the right one.
        If spoiled Then first = first.Substring(0, first.Length - 4) & "00" & vbCrLf
        Dim file As String = Path.Combine(mb.Folder, name)
        ' A type 04 record with data 00 00 puts the upper address at 0, then come the two data
        ' records, and a type 01 record ends the file.
        IO.File.WriteAllText(file, Record(0, 4, 0, 0) & first & Record(&H20, 0, High) & Record(0, 1))
        Return file
    End Function

    ''' <summary>Runs File > Upgrade MB Software and returns what the stand-in printed meanwhile.</summary>
    Private Shared Function Upgrade(ByVal f As frmTerminal, ByVal mb As StandIn) As String
        ' Only the output printed after this point is returned, so earlier steps of the same test
        ' cannot satisfy the asserts.
        Dim before As Integer = mb.Console.Length
        ' The menu handler is called directly on the UI thread, and any dialog it opens is
        ' answered by the answers queued before this call, in the order they were queued.
        f.mnuUpgradeMB_Click(f.mnuUpgradeMB, EventArgs.Empty)
        Pump(300)
        Return mb.Console.Substring(before)
    End Function

    ''' <summary>The image reached the MB whole, both sides agree on its checksum, and success was shown.</summary>
    Private Shared Sub AssertFlashed(ByVal mb As StandIn, ByVal printed As String)
        ' 2040 + 16 * 255 + 554 = 6674, which is 18 modulo 256, so this expects the line "cmd:
        ' flash 36 18 0".
        Dim sum As Integer = Image.Sum(Function(b) CInt(b)) Mod 256
        Assert.Contains("cmd: flash " & Image.Length & " " & sum & " 0", printed)
        Assert.Contains("checksum expected " & sum & ", received " & sum, printed)
        Assert.Equal(Image, File.ReadAllBytes(Path.Combine(mb.Folder, "UPGRADE.BIN")))
        ' Messages and Captions are filled by the Reply answer when it takes the success box.
        Assert.Equal(LoadResString(301), Messages.Last())
        Assert.Equal(LoadResString(285), Captions.Last())
    End Sub

    <Fact>
    Public Sub BootLoaderFlashesHexFile()
        For Each code As String In {".", "/"}
            Using mb As New StandIn("--code", code)
                Ui.Run(Sub()
                           Dim f As frmTerminal = NewTerminal()
                           ConnectTests.Connect(f)
                           Assert.True(BootLoad)
                           ' A cancelled file dialog must end the upgrade before any command
                           ' reaches the MB.
                           ChooseFile(Nothing)
                           Assert.DoesNotContain("cmd:", Upgrade(f, mb))

                           ChooseFile(HexFile(mb, "M0801A1.HEX"))
                           ' The file dialog's answer comes first and the message box's second,
                           ' because answers are tried in queue order.
                           Reply(DialogResult.OK)
                           Dim printed As String = Upgrade(f, mb)
                           ' On the boot loader path no version change is sent ahead of the flash.
                           Assert.DoesNotContain("vch", printed)
                           AssertFlashed(mb, printed)
                           f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                       End Sub)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub BankAboveFifteenGoesIntoTheFlashCommandByItsHighDigit()
        Using mb As New StandIn("--code", "!")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       ' Each assert in this test relies on the PagingSet dialog's Command1 answer
                       ' being used.
                       Click(Of PagingSet)(Function(d) d.Command1)
                       ' Bank 0x18: group 1 in the command, the data at 8 * 64 KiB in the image.
                       Dim file As String = Path.Combine(mb.Folder, "M0801A1.HEX")
                       ' Upper address 0x0018 puts the data at 0x180000; the 1 goes into the
                       ' command's last field, and the 8 places the data at 8 * 64 KiB in the
                       ' image.
                       IO.File.WriteAllText(file, Record(0, 4, 0, &H18) & Record(0, 0, High) & Record(0, 1))
                       ChooseFile(file)
                       Reply(DialogResult.OK)
                       ' 524288 filler bytes plus 4 data bytes gives 524292.
                       Dim length As Integer = 8 * 65536 + High.Length
                       ' 8 * 65536 * 255 is a multiple of 256, so only High's 554 counts, and 554
                       ' is 42 modulo 256.
                       Dim sum As Integer = (8 * 65536 * 255 + High.Sum(Function(b) CInt(b))) Mod 256
                       Assert.Contains("cmd: flash " & length & " " & sum & " 1", Upgrade(f, mb))
                       Assert.Equal(LoadResString(301), Messages.Last())
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub BootFirmwareSendsEditionSerialAndLanguageThenFlashes()
        Using mb As New StandIn("--code", "+")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       ' The "+" code must give MB25C firmware for the edition, serial and
                       ' language path to be taken.
                       Assert.True(MB25C)
                       Click(Of PagingSet)(Function(d) d.Command2)
                       ' PagingSet's Command2 ends the upgrade without a command.
                       Assert.DoesNotContain("cmd:", Upgrade(f, mb))

                       ' ok fills in the serial 1234567 before clicking Command1, and it is queued
                       ' again for the second attempt.
                       Dim ok As Func(Of PagingSet, Button) = Function(d)
                                                                   d.Text3.Text = "1234567"
                                                                   Return d.Command1
                                                               End Function
                       Dim file As String = HexFile(mb, "M0801A1.HEX")
                       Click(ok)
                       ChooseFile(file)
                       Click(Of SelLanguage)(Function(d) d.Command2)
                       ' SelLanguage's Command2 ends the upgrade even after a file was chosen.
                       Assert.DoesNotContain("cmd:", Upgrade(f, mb))

                       Click(ok)
                       ChooseFile(file)
                       Click(Of SelLanguage)(Function(d) d.Command1)
                       ' Only the success box is expected, so a single Reply is queued.
                       Reply(DialogResult.OK)
                       Dim printed As String = Upgrade(f, mb)
                       ' The first edition, Professional, is "F"; English is language 0.
                       Assert.Contains("cmd: vch M0801A11234567F0", printed)
                       AssertFlashed(mb, printed)
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub RefusedVersionChangeIsReportedAndNothingFlashed()
        Using mb As New StandIn("--code", "!", "--refuse")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       Click(Of PagingSet)(Function(d) d.Command1)
                       ChooseFile(HexFile(mb, "M0801A1.HEX"))
                       Reply(DialogResult.OK)
                       Dim printed As String = Upgrade(f, mb)
                       Assert.Contains("cmd: vch M0801A1F", printed)
                       Assert.Contains("answer byte 5", printed)
                       Assert.DoesNotContain("cmd: flash", printed)
                       ' The refusal is shown as two resource strings joined by CR LF.
                       Assert.Equal(LoadResString(292) & vbCrLf & LoadResString(293), Messages.Last())
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub BadRecordChecksumStopsTheConversion()
        Using mb As New StandIn("--code", ".")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       ChooseFile(HexFile(mb, "M0801A1.HEX", True))
                       Reply(DialogResult.OK)
                       Dim printed As String = Upgrade(f, mb)
                       ' The pattern requires a digit after "flash", so this rules out any flash
                       ' command that carries a length.
                       Assert.DoesNotMatch("cmd: flash \d", printed)
                       Assert.Contains("cmd: foff", printed)
                       Assert.False(File.Exists(Path.Combine(mb.Folder, "UPGRADE.BIN")))
                       ' StartsWith is used because more text may follow resource 302 in the
                       ' message.
                       Assert.StartsWith(LoadResString(302), Messages.Last())
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub UserFirmwareKeepsOrChangesTheEdition()
        ' The stand-in's "ver" gives firmware M0800A1, edition "P" (Writer Plus), serial 0123456789.
        Using mb As New StandIn("--code", ",")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       Assert.True(user_only)
                       Assert.Equal("M0800A1", VersionOld)
                       Click(Of frmUpdate)(Function(d) d.Command2)
                       ' frmUpdate's Command2 sends nothing.
                       Assert.DoesNotContain("cmd:", Upgrade(f, mb))
                       Click(Of frmUpdate)(Function(d) d.Command1)
                       Click(Of lineSpace)(Function(d) d.Command2)
                       ' frmUpdate's Command1 followed by lineSpace's Command2 sends nothing
                       ' either.
                       Assert.DoesNotContain("cmd:", Upgrade(f, mb))

                       ' The same version asks first; No ends it.
                       Click(Of frmUpdate)(Function(d) d.Command1)
                       Click(Of lineSpace)(Function(d) d.Command1)
                       ChooseFile(HexFile(mb, "M0800A1.HEX"))
                       ' A file named with the version already fitted brings up a question, and
                       ' answering No ends the upgrade.
                       Reply(DialogResult.No)
                       Assert.DoesNotContain("cmd:", Upgrade(f, mb))
                       ' Message 290 is that question, taken by the No reply.
                       Assert.Equal(LoadResString(290), Messages.Last())

                       Click(Of frmUpdate)(Function(d) d.Command1)
                       Click(Of lineSpace)(Function(d) d.Command1)
                       ' M0901A1 differs from M0800A1, so no question is asked and only the
                       ' success box needs a reply.
                       ChooseFile(HexFile(mb, "M0901A1.HEX"))
                       Click(Of SelLanguage)(Function(d) d.Command1)
                       Reply(DialogResult.OK)
                       Dim printed As String = Upgrade(f, mb)
                       Assert.Contains("cmd: vch M0901A10123456789P0", printed)
                       AssertFlashed(mb, printed)

                       ' Another edition: frmModel offers a model-only change, which sends no software.
                       Dim other As Func(Of frmUpdate, Button) = Function(d)
                                                                      ' Checking optFlow0 picks an edition other than P
                                                                      ' before Command1 is clicked.
                                                                      d.optFlow0.Checked = True
                                                                      Return d.Command1
                                                                  End Function
                       Click(other)
                       ' frmModel's Command2 ends the model change without a command.
                       Click(Of frmModel)(Function(d) d.Command2)
                       Assert.DoesNotContain("cmd:", Upgrade(f, mb))
                       Click(other)
                       Click(Of frmModel)(Function(d) d.Command1)
                       Click(Of SelLanguage)(Function(d) d.Command1)
                       Reply(DialogResult.OK)
                       printed = Upgrade(f, mb)
                       ' The vch1 command keeps the old version M0800A1 with edition F, and no
                       ' flash follows.
                       Assert.Contains("cmd: vch1 M0800A10123456789F0", printed)
                       Assert.DoesNotContain("cmd: flash", printed)
                       Assert.Equal(LoadResString(294), Messages.Last())
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub TestFirmwareSendsSfxFileAsItIs()
        Using mb As New StandIn("--code", "*")
            Ui.Run(Sub()
                       Dim f As frmTerminal = NewTerminal()
                       ConnectTests.Connect(f)
                       ' The "*" code must give test firmware, which sends a file as it is.
                       Assert.Equal(1, TestVer)
                       ChooseFile(Nothing)
                       Assert.DoesNotContain("cmd:", Upgrade(f, mb))

                       ' A 9-byte and a 5-byte block, then data in more than one chunk.
                       Dim sfx() As Byte = Enumerable.Range(0, 300).Select(Function(i) CByte(i * 7 Mod 256)).ToArray()
                       Dim file As String = Path.Combine(mb.Folder, "TEST.SFX")
                       IO.File.WriteAllBytes(file, sfx)
                       ChooseFile(file)
                       Reply(DialogResult.OK)
                       Dim printed As String = Upgrade(f, mb)
                       Assert.Contains("cmd: flash", printed)
                       Assert.Contains("sfx: received 300 bytes", printed)
                       Assert.Equal(sfx, IO.File.ReadAllBytes(Path.Combine(mb.Folder, "UPGRADE.SFX")))
                       Assert.Equal(LoadResString(301), Messages.Last())
                       f.mnuMBDisconnect_Click(f.mnuMBDisconnect, EventArgs.Empty)
                   End Sub)
        End Using
    End Sub
End Class
