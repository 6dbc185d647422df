Public Class Form1Tests

    <Fact>
    Public Sub FormOpensWithEveryControlLaidOutAndLabelled()
        Using form As New Form1()
            Assert.Equal("Close", form.Close_Button.Text)
            Assert.Equal("Write", form.Firm_write.Text)
            Assert.Equal("LV (ATmega)", form.Mode_LVSP.Text)
            Assert.False(form.FT232RL_Serial.Size.IsEmpty)
            Assert.True(form.FirmwareFolder.Bounds.IntersectsWith(form.FlashProgram.Bounds) = False)
            Assert.False(String.IsNullOrEmpty(Global.FanduineW1.My.Resources.MsgWriteOK))
        End Using
    End Sub

    <Fact>
    Public Sub AdapterBoxListsTheAdaptersBySerialNumber()
        IO.File.WriteAllLines("ftd2xx-devices.txt", {"A1B2C3D4 ATmega328P", "FT000002 ATtiny85"})
        Using form As New Form1()
            form.Show()
            GetType(Form1).GetMethod("FT232RL_Serial_Clicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form.FT232RL_Serial, EventArgs.Empty})
            Assert.Equal({"A1B2C3D4", "FT000002"}, form.FT232RL_Serial.Items.Cast(Of String)().Select(Function(s) s.Trim()).ToArray())
        End Using
        IO.File.Delete("ftd2xx-devices.txt")
    End Sub

    <Fact>
    Public Sub ChoosingAnAdapterReadsSignatureAndFusesInLvMode()
        IO.File.WriteAllLines("ftd2xx-devices.txt", {"A1B2C3D4 ATmega328P"})
        IO.File.Delete("A1B2C3D4.chip")
        Using form As New Form1()
            form.Show()
            form.FT232RL_Serial.Items.Add("A1B2C3D4")
            form.FT232RL_Serial.SelectedIndex = 0
            Assert.Equal("1E 95 F", form.SignatureRead.Text)
            Assert.True(form.ATmega328P.Checked)
            Assert.Equal("D9 62 FF", form.FuseRead.Text.Trim())
        End Using
        IO.File.Delete("ftd2xx-devices.txt")
    End Sub

    <Fact>
    Public Sub WritingFusesFlashAndEepromInLvModeLeavesThemOnTheChip()
        IO.File.WriteAllLines("ftd2xx-devices.txt", {"A1B2C3D4 ATmega328P"})
        IO.File.Delete("A1B2C3D4.chip")
        IO.Directory.CreateDirectory("firm")
        IO.File.WriteAllLines("firm/test.HEX", {":10000000000102030405060708090A0B0C0D0E0F78", ":00000001FF"})
        IO.File.WriteAllLines("firm/test.EEP", {":040000001122334452", ":00000001FF"})
        Using form As New Form1()
            form.Show()
            form.FT232RL_Serial.Items.Add("A1B2C3D4")
            form.FT232RL_Serial.SelectedIndex = 0
            form.FirmwareFolder.Text = IO.Path.GetFullPath("firm")
            form.FlashProgram.Text = "test.HEX"
            form.EEPROMData.Text = "test.EEP"
            form.CheckBox_Fuse.Checked = True
            Dim shown = Answer.Messages(Sub() GetType(Form1).GetMethod("Firm_write_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form.Firm_write, EventArgs.Empty}))
            Assert.Equal({Global.FanduineW1.My.Resources.MsgWriteOK, Global.FanduineW1.My.Resources.MsgwriteSuccess}, shown)
        End Using
        Dim chip = IO.File.ReadAllBytes("A1B2C3D4.chip")
        ' Signature, then low, high, extended fuse and lock; flash from byte 7; EEPROM after 32 KB of flash.
        Assert.Equal({&HF7, &HDD, &HFD}, chip.Skip(3).Take(3).Select(Function(b) CInt(b)).ToArray())
        Assert.Equal(Enumerable.Range(0, 16).Concat({255}).ToArray(), chip.Skip(7).Take(17).Select(Function(b) CInt(b)).ToArray())
        Assert.Equal({&H11, &H22, &H33, &H44, 255}, chip.Skip(7 + 32768).Take(5).Select(Function(b) CInt(b)).ToArray())
        IO.File.Delete("ftd2xx-devices.txt")
    End Sub

    <Fact>
    Public Sub WritingFusesFlashAndEepromInHvModeLeavesThemOnTheChip()
        IO.File.WriteAllLines("ftd2xx-devices.txt", {"FT000002 ATtiny85"})
        IO.File.Delete("FT000002.chip")
        IO.Directory.CreateDirectory("firm")
        IO.File.WriteAllLines("firm/test.HEX", {":10000000000102030405060708090A0B0C0D0E0F78", ":00000001FF"})
        IO.File.WriteAllLines("firm/test.EEP", {":040000001122334452", ":00000001FF"})
        Using form As New Form1()
            form.Show()
            form.Mode_HVSP.Checked = True
            form.FT232RL_Serial.Items.Add("FT000002")
            form.FT232RL_Serial.SelectedIndex = 0
            form.FirmwareFolder.Text = IO.Path.GetFullPath("firm")
            form.FlashProgram.Text = "test.HEX"
            form.EEPROMData.Text = "test.EEP"
            form.CheckBox_Fuse.Checked = True
            Dim shown = Answer.Messages(Sub() GetType(Form1).GetMethod("Firm_write_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form.Firm_write, EventArgs.Empty}))
            Assert.Equal({Global.FanduineW1.My.Resources.MsgWriteOK, Global.FanduineW1.My.Resources.MsgwriteSuccess}, shown)
        End Using
        Dim chip = IO.File.ReadAllBytes("FT000002.chip")
        ' Signature, then low, high, extended fuse and lock; flash from byte 7; EEPROM after 32 KB of flash.
        Assert.Equal({&HE1, &H5D, &HFF}, chip.Skip(3).Take(3).Select(Function(b) CInt(b)).ToArray())
        Assert.Equal(Enumerable.Range(0, 16).Concat({255}).ToArray(), chip.Skip(7).Take(17).Select(Function(b) CInt(b)).ToArray())
        Assert.Equal({&H11, &H22, &H33, &H44, 255}, chip.Skip(7 + 32768).Take(5).Select(Function(b) CInt(b)).ToArray())
        IO.File.Delete("ftd2xx-devices.txt")
    End Sub

    <Fact>
    Public Sub ChoosingAnAdapterReadsSignatureAndFusesInHvMode()
        IO.File.WriteAllLines("ftd2xx-devices.txt", {"FT000002 ATtiny85"})
        IO.File.Delete("FT000002.chip")
        Using form As New Form1()
            form.Show()
            form.Mode_HVSP.Checked = True
            form.FT232RL_Serial.Items.Add("FT000002")
            form.FT232RL_Serial.SelectedIndex = 0
            Assert.Equal("1E 93 B", form.SignatureRead.Text)
            Assert.True(form.ATtiny85.Checked)
            Assert.Equal("D9 62 FF", form.FuseRead.Text.Trim())
        End Using
        IO.File.Delete("ftd2xx-devices.txt")
    End Sub

    <Fact>
    Public Sub DeviceAndFuseRevisionButtonsFillTheFuseBoxes()
        Using form As New Form1()
            form.ATmega328P.Checked = True
            form.Fuse_Rev7.Checked = True
            Assert.Equal({"DD", "F2", "FD"}, {form.HFuse.Text, form.LFuse.Text, form.EFuse.Text})
            form.ATtiny85.Checked = True
            Assert.Equal({"5D", "E1", "FF"}, {form.HFuse.Text, form.LFuse.Text, form.EFuse.Text})
        End Using
    End Sub

    <Fact>
    Public Sub NoAdapterCorruptHexBadFuseAndSilentChipGiveTheirMessagesAndStop()
        IO.File.Delete("ftd2xx-devices.txt")
        IO.Directory.CreateDirectory("bad")
        IO.File.WriteAllLines("bad/bad.HEX", {":10000000ZZ"})
        Using form As New Form1()
            form.Show()
            Dim click = Sub(name As String, control As Object) GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {control, EventArgs.Empty})
            Assert.Equal({Global.FanduineW1.My.Resources.ErrConnectFT232RL}, Answer.Messages(Sub() click("FT232RL_Serial_Clicked", form.FT232RL_Serial)))

            IO.File.WriteAllLines("ftd2xx-devices.txt", {"A1B2C3D4 ATmega328P", "FT000003 none"})
            form.FT232RL_Serial.Items.AddRange({"A1B2C3D4", "FT000003"})
            form.FT232RL_Serial.SelectedIndex = 0
            form.FirmwareFolder.Text = IO.Path.GetFullPath("bad")
            form.FlashProgram.Text = "bad.HEX"
            form.CheckBox_Fuse.Checked = False
            Assert.Equal({Global.FanduineW1.My.Resources.MsgWriteOK, Global.FanduineW1.My.Resources.ErrReadFlashFile}, Answer.Messages(Sub() click("Firm_write_Click", form.Firm_write)))

            form.CheckBox_Fuse.Checked = True
            form.HFuse.Text = "XYZ"
            Assert.Equal({Global.FanduineW1.My.Resources.MsgWriteOK, Global.FanduineW1.My.Resources.ErrInputFuse}, Answer.Messages(Sub() click("Firm_write_Click", form.Firm_write)))

            Dim shown = Answer.Messages(Sub() form.FT232RL_Serial.SelectedIndex = 1)
            Assert.Equal({Global.FanduineW1.My.Resources.ErrPrepairAVR}, shown)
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
            Answer.Messages(Sub() GetType(Form1).GetMethod("FirmFolder_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form.FirmFolder_Button, EventArgs.Empty}))
            Assert.Equal({"prog.HEX", "data.EEP"}, {form.FlashProgram.Text, form.EEPROMData.Text})
        End Using
    End Sub

End Class
