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

End Class
