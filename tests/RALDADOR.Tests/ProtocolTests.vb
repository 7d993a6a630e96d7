''' <summary>
''' Drives a serial device through Rs232ZenlavexProtocol directly and through Form1. The tests cover
''' raw packets, text on the customer display, a frame refused on checksum and device error codes
''' shown on the status label. Each test opens the port before sending and closes it at the end, and
''' Using disposes the Device together with the link or form.
''' </summary>
Public Class ProtocolTests

    <Fact>
    Public Sub PacketAnswersWithTheReplyOrItsCode()
        Using device As New Device("S", "DCD12345678"), link As New Rs232ZenlavexProtocol
            ' Before OpenPort, the packet call yields a bare code instead of a device reply.
            Assert.Equal("222", link.Rs232Packet("a/"))
            Assert.True(link.OpenPort(device.Port, 115200))
            Assert.Equal("00/00/00/DCD12345678", link.Rs232Packet("a/"))
            Assert.Equal("00/00/00", link.Rs232Packet("L/2/"))
            Assert.Equal("06/00/00", link.Rs232Packet("Z/"))
            link.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub TextReachesTheCustomerDisplay()
        Using device As New Device(), link As New Rs232ZenlavexProtocol
            link.OpenPort(device.Port, 115200)
            link.Zenlavex_LCD_Print(Rs232ZenlavexProtocol.LCDLines.Second, "ΣΥΝΟΛΟ 12.50")
            ' LCDLines.Second is reported as display 1, and the 12-character text arrives padded
            ' with four spaces to 16.
            Assert.NotNull(device.Shows("display 1: ΣΥΝΟΛΟ 12.50    "))
            link.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub AFrameWithAWrongChecksumIsRefusedAndSentAgain()
        Using device As New Device("S", "DCD12345678"), link As New Rs232ZenlavexProtocol
            link.OpenPort(device.Port, 115200)
            ' After this key, both the first request and the first reply are refused on checksum,
            ' yet Command_Request still returns 0 with the whole reply.
            device.Key("N")
            Threading.Thread.Sleep(300)
            Dim reply As String = ""
            Assert.Equal(0, link.Command_Request("a/", reply))
            Assert.Equal("00/00/00/DCD12345678", reply)
            Assert.NotNull(device.Shows("request refused: checksum"))
            Assert.NotNull(device.Shows("reply refused: checksum"))
            link.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub ADeviceErrorIsShownByItsName()
        Using device As New Device(), form As Form1 = Open(device.Port)
            Press(form.Button4)
            form.TextBox14.Text = "ΔΕΚΑ"
            Press(form.Button2)
            Assert.Equal("FIELDCHECK", form.StatusLbl.Text)
            ' A code past the table's names is shown as its number.
            device.Key("E147")
            device.Shows("next request refused: 147")
            Press(form.Button2)
            Assert.Equal("147", form.StatusLbl.Text)
        End Using
    End Sub

End Class
