''' <summary>
''' Form1 is driven the way a user would drive it, with no real adapter or chip. Most tests first
''' write ftd2xx-devices.txt, whose lines each pair a serial with a part. They then show the form,
''' set its controls, and call its private handlers through Click. Answer.Messages answers every
''' message box and returns the texts, which are compared in order with the resource strings. The
''' write tests build HEX and EEP files on disk, then read back the "&lt;serial&gt;.chip" file and
''' compare its bytes. The files in the working directory are shared between tests, so tests that
''' use the adapter list delete it when they finish.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub FormOpensWithEveryControlLaidOutAndLabelled()
        Using form As New Form1()
            Assert.Equal("Close", form.Close_Button.Text)
            Assert.Equal("Write", form.Firm_write.Text)
            Assert.Equal("LV (ATmega)", form.Mode_LVSP.Text)
            Assert.False(form.FT232RL_Serial.Size.IsEmpty)
            ' Passes only when the folder box and the flash-file box do not overlap on the form.
            Assert.True(form.FirmwareFolder.Bounds.IntersectsWith(form.FlashProgram.Bounds) = False)
            Assert.False(String.IsNullOrEmpty(Global.FanduineW1.My.Resources.MsgWriteOK))
        End Using
    End Sub

    <Fact>
    Public Sub AdapterBoxListsTheAdaptersBySerialNumber()
        IO.File.WriteAllLines("ftd2xx-devices.txt", {"A1B2C3D4 ATmega328P", "FT000002 ATtiny85"})
        Using form As New Form1()
            form.Show()
            Click(form, "FT232RL_Serial_Clicked", form.FT232RL_Serial)
            ' Each line of the file is "serial part", but the list is expected to hold only the
            ' serial; Trim allows for padding in the item text.
            Assert.Equal({"A1B2C3D4", "FT000002"}, form.FT232RL_Serial.Items.Cast(Of String)().Select(Function(s) s.Trim()).ToArray())
        End Using
        IO.File.Delete("ftd2xx-devices.txt")
    End Sub

    ' Chooses the stand-in adapter's only entry, as a user does, in LV or HV mode.
    Private Function OpenOnAdapter(serial As String, part As String, hv As Boolean) As Form1
        IO.File.WriteAllLines("ftd2xx-devices.txt", {serial & " " & part})
        ' Removing the old chip file means the bytes read back later come only from this session.
        IO.File.Delete(serial & ".chip")
        Dim form As New Form1()
        form.Show()
        ' The mode is set before the entry is selected. ReadsSignatureAndFuses expects the
        ' signature to be read already when this returns, so the selection change is what starts
        ' the read.
        form.Mode_HVSP.Checked = hv
        form.FT232RL_Serial.Items.Add(serial)
        form.FT232RL_Serial.SelectedIndex = 0
        Return form
    End Function

    Private Sub ReadsSignatureAndFuses(serial As String, part As String, hv As Boolean, signature As String, device As Func(Of Form1, RadioButton))
        Using form = OpenOnAdapter(serial, part, hv)
            Assert.Equal(signature, form.SignatureRead.Text)
            Assert.True(device(form).Checked)
            Assert.Equal("D9 62 FF", form.FuseRead.Text.Trim())
        End Using
        IO.File.Delete("ftd2xx-devices.txt")
    End Sub

    <Fact>
    Public Sub ChoosingAnAdapterReadsSignatureAndFusesInLvMode()
        ReadsSignatureAndFuses("A1B2C3D4", "ATmega328P", False, "1E 95 F", Function(f) f.ATmega328P)
    End Sub

    <Fact>
    Public Sub ChoosingAnAdapterReadsSignatureAndFusesInHvMode()
        ReadsSignatureAndFuses("FT000002", "ATtiny85", True, "1E 93 B", Function(f) f.ATtiny85)
    End Sub

    ' Writes fuses, a HEX of several flash pages with records across page ends and a gap, and a
    ' 4-byte EEP, each from its start address; the chip then holds exactly them.
    Private Sub WritesFusesFlashAndEeprom(serial As String, part As String, hv As Boolean, fuses As Integer(), Optional flashStart As Integer = 0, Optional eepStart As Integer = 0)
        ' Builds one Intel HEX data record whose checksum is the two's complement of the byte sum.
        ' For address 0 with 11 22 33 44: 4+0+0+0xAA = 0xAE, and 256−0xAE gives 52, so the record
        ' is ":040000001122334452".
        Dim record = Function(address As Integer, data As Integer()) ":" & data.Length.ToString("X2") & address.ToString("X4") & "00" & String.Concat(data.Select(Function(b) b.ToString("X2"))) &
            ((256 - ((data.Length + (address >> 8) + (address And &HFF) + data.Sum()) And &HFF)) And &HFF).ToString("X2")
        ' Bytes that no record covers stay 255, and the chip is expected to hold 255 there too.
        Dim flash = Enumerable.Repeat(255, flashStart + &H180).ToArray()
        Dim lines As New List(Of String)
        ' With flashStart 0, records start at 0x000–0x0C0 and 0x100–0x150. That leaves the
        ' 0x0D0–0x0FF gap and the 0x160–0x17F tail unwritten.
        For Each address In Enumerable.Range(0, 13).Concat(Enumerable.Range(16, 6)).Select(Function(n) flashStart + n * 16)
            ' Each byte depends on its absolute address, so data written at a shifted address
            ' would not match. For example, address 0 gives 3 and address 0x25 gives 262 And 0xFF
            ' = 0x06.
            Dim data = Enumerable.Range(address, 16).Select(Function(a) (a * 7 + 3) And &HFF).ToArray()
            data.CopyTo(flash, address)
            lines.Add(record(address, data))
        Next
        ' The end-of-file record that closes the HEX file.
        lines.Add(":00000001FF")
        IO.Directory.CreateDirectory("firm")
        IO.File.WriteAllLines("firm/test.HEX", lines)
        IO.File.WriteAllLines("firm/test.EEP", {record(eepStart, {&H11, &H22, &H33, &H44}), ":00000001FF"})
        Using form = OpenOnAdapter(serial, part, hv)
            form.FirmwareFolder.Text = IO.Path.GetFullPath("firm")
            form.FlashProgram.Text = "test.HEX"
            form.EEPROMData.Text = "test.EEP"
            form.CheckBox_Fuse.Checked = True
            ' The write first asks for confirmation (MsgWriteOK, answered Yes) and then shows the
            ' success notice; exactly these two texts are expected.
            Dim shown = Answer.Messages(Sub() Click(form, "Firm_write_Click", form.Firm_write))
            Assert.Equal({Global.FanduineW1.My.Resources.MsgWriteOK, Global.FanduineW1.My.Resources.MsgwriteSuccess}, shown)
        End Using
        ' The chip file is read only after the Using block has disposed the form.
        Dim chip = IO.File.ReadAllBytes(serial & ".chip")
        ' Signature, then low, high, extended fuse and lock; flash from byte 7; EEPROM after 32 KB of flash.
        Assert.Equal(fuses, chip.Skip(3).Take(3).Select(Function(b) CInt(b)).ToArray())
        Assert.Equal(flash, chip.Skip(7).Take(flash.Length).Select(Function(b) CInt(b)).ToArray())
        ' eepStart bytes of 255 come before the data and one 255 after it, which shows nothing was
        ' written past the four bytes. With eepStart 0x22, that is 34 bytes of 255, then 11 22 33
        ' 44, then FF.
        Assert.Equal(Enumerable.Repeat(255, eepStart).Concat({&H11, &H22, &H33, &H44, 255}), chip.Skip(7 + 32768).Take(eepStart + 5).Select(Function(b) CInt(b)))
        IO.File.Delete("ftd2xx-devices.txt")
    End Sub

    <Fact>
    Public Sub WritingFusesFlashAndEepromInLvModeLeavesThemOnTheChip()
        WritesFusesFlashAndEeprom("A1B2C3D4", "ATmega328P", False, {&HF7, &HDD, &HFD})
    End Sub

    <Fact>
    Public Sub FilesThatStartAboveZeroOffAPageBoundaryAreWrittenAtTheirAddresses()
        WritesFusesFlashAndEeprom("A1B2C3D4", "ATmega328P", False, {&HF7, &HDD, &HFD}, &H1C0, &H22)
    End Sub

    <Fact>
    Public Sub WritingFusesFlashAndEepromInHvModeLeavesThemOnTheChip()
        WritesFusesFlashAndEeprom("FT000002", "ATtiny85", True, {&HE1, &H5D, &HFF})
    End Sub

    ' Runs one of Form1's private event handlers as its control's event would.
    Private Sub Click(form As Form1, handler As String, control As Object)
        ' GetMethod returns Nothing for a misspelled handler name, and Invoke then throws, so the
        ' names must match Form1's handlers exactly.
        GetType(Form1).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {control, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub DeviceAndFuseRevisionButtonsFillTheFuseBoxes()
        Using form As New Form1()
            form.ATmega328P.Checked = True
            form.Fuse_Rev7.Checked = True
            ' The array order is high, low, extended. Picking the device and then a revision fills
            ' all three boxes.
            Assert.Equal({"DD", "F2", "FD"}, {form.HFuse.Text, form.LFuse.Text, form.EFuse.Text})
            form.ATtiny85.Checked = True
            ' Switching the device refills the boxes while the revision button is still checked.
            Assert.Equal({"5D", "E1", "FF"}, {form.HFuse.Text, form.LFuse.Text, form.EFuse.Text})
        End Using
    End Sub

    <Fact>
    Public Sub NoAdapterCorruptHexBadFuseAndSilentChipGiveTheirMessagesAndStop()
        ' With no adapter list present, opening the adapter box gives ErrConnectFT232RL and
        ' nothing else.
        IO.File.Delete("ftd2xx-devices.txt")
        IO.Directory.CreateDirectory("bad")
        ' "ZZ" is not hex, so reading this flash file fails.
        IO.File.WriteAllLines("bad/bad.HEX", {":10000000ZZ"})
        Using form As New Form1()
            form.Show()
            Assert.Equal({Global.FanduineW1.My.Resources.ErrConnectFT232RL}, Answer.Messages(Sub() Click(form, "FT232RL_Serial_Clicked", form.FT232RL_Serial)))

            ' The part "none" stands for a chip that does not respond; selecting FT000003 later is
            ' expected to give ErrPrepairAVR.
            IO.File.WriteAllLines("ftd2xx-devices.txt", {"FT000004 ATmega328P", "FT000003 none"})
            form.FT232RL_Serial.Items.AddRange({"FT000004", "FT000003"})
            form.FT232RL_Serial.SelectedIndex = 0
            form.FirmwareFolder.Text = IO.Path.GetFullPath("bad")
            form.FlashProgram.Text = "bad.HEX"
            form.CheckBox_Fuse.Checked = False
            ' With fuses off, the confirmation still comes first, and then the flash file error
            ' stops the write.
            Assert.Equal({Global.FanduineW1.My.Resources.MsgWriteOK, Global.FanduineW1.My.Resources.ErrReadFlashFile}, Answer.Messages(Sub() Click(form, "Firm_write_Click", form.Firm_write)))

            form.CheckBox_Fuse.Checked = True
            form.HFuse.Text = "XYZ"
            ' A fuse box holding non-hex text gives ErrInputFuse after the confirmation.
            Assert.Equal({Global.FanduineW1.My.Resources.MsgWriteOK, Global.FanduineW1.My.Resources.ErrInputFuse}, Answer.Messages(Sub() Click(form, "Firm_write_Click", form.Firm_write)))

            ' Selecting the silent chip's entry starts a read with no confirmation, so only the
            ' error is shown.
            Dim shown = Answer.Messages(Sub() form.FT232RL_Serial.SelectedIndex = 1)
            Assert.Equal({Global.FanduineW1.My.Resources.ErrPrepairAVR}, shown)
            ' Each failure closed the adapter, so the next try opens it again.
            Assert.Equal({Global.FanduineW1.My.Resources.MsgWriteOK, Global.FanduineW1.My.Resources.ErrPrepairAVR}, Answer.Messages(Sub() Click(form, "Firm_write_Click", form.Firm_write)))
        End Using
        IO.File.Delete("ftd2xx-devices.txt")
    End Sub

    <Fact>
    Public Sub FirmwareFolderFindsTheHexAndEepFiles()
        IO.Directory.CreateDirectory("found")
        IO.File.WriteAllText("found/prog.HEX", ":00000001FF")
        IO.File.WriteAllText("found/data.EEP", ":00000001FF")
        Using form As New Form1()
            form.Show()
            form.FirmwareFolder.Text = IO.Path.GetFullPath("found")
            ' Messages cancels any folder dialog the handler opens, so the folder already typed in
            ' the box is searched for its HEX and EEP files.
            Answer.Messages(Sub() Click(form, "FirmFolder_Click", form.FirmFolder_Button))
            Assert.Equal({"prog.HEX", "data.EEP"}, {form.FlashProgram.Text, form.EEPROMData.Text})
        End Using
    End Sub

End Class
