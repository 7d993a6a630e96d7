Public Class ConnectTests

    <Fact>
    Public Sub ConnectReadsTheDeviceAndDisconnectClearsIt()
        Using device As New Device("S", "DCD12345678", "NCR6011"), form As Form1 = Open(device.Port)
            Press(form.Button4)
            Assert.Equal("Αποσύνδεση", form.Button4.Text)
            Assert.Equal("DCD12345678", form.Serial.Text)
            Assert.Equal("NCR6011", form.ProductRef.Text)
            Assert.Equal("1.00", form.Version.Text)
            Assert.Equal("6.00", form.TextBox13.Text)
        End Using
    End Sub

End Class
