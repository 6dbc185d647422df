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

End Class
