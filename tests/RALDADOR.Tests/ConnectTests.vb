Public Class ConnectTests

    <Fact>
    Public Sub ConnectReadsTheDeviceAndDisconnectClearsIt()
        ' The family-S device's identity replies carry serial, model and version. The serial also
        ' names the tab page and sets Form1.SerialNo, the name under which FMreport reads its
        ' report file.
        Using device As New Device("S", "DCD12345678", "NCR6011"), form As Form1 = Open(device.Port)
            Press(form.Button4)
            Assert.Equal("Αποσύνδεση", form.Button4.Text)
            Assert.Equal("NCR6011", form.ProductRef.Text)
            Assert.Equal("15 DCD 513 / 17-12/2013", form.Aprovald.Text)
            Assert.Equal("DCD12345678", form.Serial.Text)
            Assert.Equal("DCD12345678", form.TabPage1.Text)
            Assert.Equal("DCD12345678", Form1.SerialNo)
            Assert.Equal("1.00", form.Version.Text)
            ' The device sends the date as ddMMyy and the time as HHmmss. The time is matched only
            ' by pattern because seconds pass between reading and checking.
            Assert.Equal(Now.ToString("dd/MM/yyyy"), form.Ddate.Text)
            Assert.Matches("^\d\d:\d\d:\d\d$", form.Ttime.Text)
            Assert.Equal({"6.00", "13.00", "23.00", "36.00", "0.00"}, {form.TextBox13.Text, form.TextBox14.Text, form.TextBox15.Text, form.TextBox16.Text, form.TextBox17.Text})

            ' Disconnecting returns each field to its placeholder, and the tab page to eleven
            ' zeros.
            Press(form.Button4)
            Assert.Equal("Σύνδεση", form.Button4.Text)
            Assert.Equal({"", "", "", "00000000000", "---", "__/__/____", "__:__:__"}, {form.ProductRef.Text, form.Aprovald.Text, form.Serial.Text, form.TabPage1.Text, form.Version.Text, form.Ddate.Text, form.Ttime.Text})
        End Using
    End Sub

    <Fact>
    Public Sub APortThatCannotBeOpenedIsReported()
        ' No device is started on this path, so opening it fails.
        Using form As Form1 = Open("/dev/ttyUSB199")
            Press(form.Button4)
            Assert.Equal("Αδυναμία σύνδεσης συσκευής", form.StatusLbl.Text)
            Assert.Equal("Σύνδεση", form.Button4.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ADeviceWithAHeaderIsShownAsItIsAfterOneWithout()
        ' For family E, the device's "a/" reply leads with the serial from its fourth character on
        ' (00004321), then the model and the serial. The form hides the header group and disables
        ' Button3, which programs the header.
        Using ecr As New Device("E", "GBB00004321", "TX40"), printer As New Device("S", "DCD12345678"), form As Form1 = Open(ecr.Port)
            Press(form.Button4)
            Assert.Equal("GBB00004321", form.Serial.Text)
            Assert.Equal("TAXITRONIC (TX40-iSR40)", form.ProductRef.Text)
            Assert.False(form.GroupBox2.Visible)
            Assert.False(form.Button3.Enabled)
            Press(form.Button4)

            form.PortCMB.Text = printer.Port
            Press(form.Button4)
            Assert.Equal("DCD12345678", form.Serial.Text)
            Assert.True(form.GroupBox2.Visible)
            Assert.True(form.Button2.Enabled And form.Button3.Enabled And form.Button5.Enabled And form.Button7.Enabled)
            ' A family-S device with 48 characters a line: its header is centred for 48, not
            ' for the 32 of an ECR.
            form.TextBox7.Text = "AB"
            ' Forty-eight minus the two characters of "AB", halved, gives the 23 spaces on each
            ' side.
            Press(form.Button3)
            Assert.NotNull(printer.Shows("< H/1/" & Space(23) & "AB" & Space(23) & "/"))
        End Using
    End Sub

    <Fact>
    Public Sub HeaderIsProgrammedCentredAndReadBack()
        Using device As New Device("S", "DCD12345678", "NCR6011"), form As Form1 = Open(device.Port)
            Press(form.Button4)
            form.TextBox7.Text = "ΚΑΦΕ"
            form.CheckBox1.Checked = False
            form.CheckBox2.Checked = True
            form.TextBox9.Text = "AB"
            form.CheckBox12.Checked = False
            form.CheckBox10.Checked = True
            Press(form.Button3)
            Assert.Equal("OK", form.StatusLbl.Text)
            ' NCR6011 prints 44 characters a line, half of them in double width and height.
            Assert.NotNull(device.Shows("< H/2/" & Space(20) & "ΚΑΦΕ" & Space(20) & "/1//3/" & Space(10) & "AB" & Space(10) & "/1//"))

            form.TextBox7.Text = ""
            form.CheckBox2.Checked = False
            ' Disconnecting and connecting again reads the header back, so the cleared text box
            ' and check box refill from the lines and style codes the device stored.
            Press(form.Button4)
            Press(form.Button4)
            Assert.Equal("ΚΑΦΕ", form.TextBox7.Text)
            Assert.True(form.CheckBox2.Checked)
            Assert.Equal("AB", form.TextBox9.Text)
            Assert.True(form.CheckBox10.Checked)

            ' A line wider than the printer's is sent with no padding, cut as any line is.
            form.TextBox8.Text = New String("X"c, 50)
            ' The match needs a slash right after the forty-third X, so exactly 43 of the 50
            ' arrive.
            Press(form.Button3)
            Assert.NotNull(device.Shows("/1/" & New String("X"c, 43) & "/"))
        End Using
        ' So is one wider than an ECR's 32.
        Using ecr As New Device("E", "FGB00004321"), form As Form1 = Open(ecr.Port)
            Press(form.Button4)
            form.TextBox7.Text = New String("X"c, 40)
            Press(form.Button3)
            Assert.NotNull(ecr.Shows("< H/1/" & New String("X"c, 40) & "/"))
        End Using
    End Sub

    <Fact>
    Public Sub VatRatesAreProgrammedAndReadBack()
        Using device As New Device(), form As Form1 = Open(device.Port)
            Press(form.Button4)
            form.TextBox13.Text = "6.50"
            form.TextBox15.Text = "24.00"
            ' The request carries all five rates, changed or not, and the device keeps them only
            ' when each one is numeric.
            Press(form.Button2)
            Assert.Equal("Vats Set Succesfully", form.StatusLbl.Text)
            Assert.NotNull(device.Shows("< b/6.50/13.00/24.00/36.00/0.00/"))

            form.TextBox13.Text = ""
            Press(form.Button4)
            Press(form.Button4)
            Assert.Equal("6.50", form.TextBox13.Text)
            Assert.Equal("24.00", form.TextBox15.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindowAndThePort()
        Using device As New Device(), form As Form1 = Open(device.Port)
            Press(form.Button4)
            ' Link reads the form's private protocol control by reflection to tell whether the
            ' port is open.
            Assert.True(Link(form).IsPortOpened)
            Press(form.Button1)
            Assert.False(form.Visible)
            Assert.False(Link(form).IsPortOpened)
        End Using
    End Sub

End Class
