Imports System.IO

Public Class ConsoleTests

    <Fact>
    Public Sub TypedCommandIsCompletedSentAndLogged()
        Using device As New Device("S", "DCD12345678"), form As Form1 = Open(device.Port)
            Press(form.Button4)
            form.TextBox1.Text = "a"
            ' The form completes "a" to "a/" before sending it. The reply's third field, 00, means
            ' no receipt is open, and the reply shows both as the last answer and as a log line.
            Press(form.Button6)
            Assert.NotNull(device.Shows("< a/"))
            Assert.Equal("00/00/00/DCD12345678", form.TextBox5.Text)
            Assert.Equal("00/00/00/DCD12345678" & vbCrLf, form.TextBox3.Text)
            Assert.Equal("OK", form.StatusLbl.Text)

            form.TextBox1.Text = "Z/"
            Press(form.Button6)
            ' The device knows no command "Z", so it refuses with code 06, and the status shows
            ' the name the form gives that code.
            Assert.Equal("Error :BADREQ", form.StatusLbl.Text)
            Assert.Equal("06/00/00", form.TextBox5.Text)

            Press(form.Button11)
            Assert.Equal("", form.TextBox3.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ScriptFileIsSentLineByLine()
        Dim script As String = Path.GetTempFileName()
        File.WriteAllLines(script, {"v/", "", "e"})
        Using device As New Device("S", "DCD12345678"), form As Form1 = Open(device.Port)
            Press(form.Button4)
            form.TextBox2.Text = script
            Press(form.Button8)
            ' The empty script line leaves an empty log line, and "e" without its slash still gets
            ' the rates reply.
            Assert.Equal("00/00/00/DCD12345678/FISCAL BOX DM 2000/1.00" & vbCrLf & vbCrLf & "00/00/00/6.00/13.00/23.00/36.00/0.00" & vbCrLf, form.TextBox3.Text)
        End Using
        File.Delete(script)
    End Sub

    <Fact>
    Public Sub KeypadSaleIsRungUpPaidAndClosed()
        Using device As New Device(), form As Form1 = Open(device.Port)
            Press(form.Button4)
            Press(form.Button29)
            Assert.Equal("0.00", form.TextBox6.Text)
            form.TextBox6.Text = ""
            For Each key As Button In {form.Button25, form.Button20, form.Button26, form.Button22, form.Button27}
                Press(key)
            Next
            Assert.Equal("16.40", form.TextBox6.Text)
            ' The sale opens a receipt, so the reply's third field turns to 01. The device matches
            ' 23 in its rate list, giving rate C, and rings up 1.000 × 16.40.
            Press(form.Button32)
            Assert.Equal("00/00/01", form.TextBox5.Text)
            Assert.NotNull(device.Shows("///1.000/16.40/3/23/1/"))
            ' Button16 pays and then closes, so the log holds the sale's reply, the payment's
            ' reply with the receipt still open, and the close's reply with it ended.
            Press(form.Button16)
            Assert.Equal("00/00/01" & vbCrLf & "00/00/01" & vbCrLf & "00/00/00" & vbCrLf, form.TextBox3.Text)
            Assert.Equal("00/00/00", form.TextBox5.Text)
            Assert.NotNull(device.Shows("< O/1/"))
            Press(form.Button15)
            ' The device only acknowledges "L/".
            Assert.NotNull(device.Shows("< L/2/"))
        End Using
    End Sub

    <Fact>
    Public Sub BuiltInScriptsAreReplayed()
        Using device As New Device(), form As Form1 = Open(device.Port)
            Press(form.Button4)
            Press(form.Button13)
            Assert.Equal("00/00/01" & vbCrLf & "00/00/01" & vbCrLf & "00/00/01" & vbCrLf & "00/00/00" & vbCrLf, form.TextBox3.Text)
            ' The script's second department line is 2.000 × 1.20 at 13, rate B, so 2.40 goes onto
            ' the receipt.
            Assert.NotNull(device.Shows("< 3/S//ΤΜΗΜΑ #2///2.000/1.20/2/13/1"))
            Press(form.Button36)
            Assert.NotNull(device.Shows("< O/2/"))
            Assert.EndsWith("00/00/01" & vbCrLf & "00/00/00" & vbCrLf, form.TextBox3.Text)
            Assert.Equal("OK", form.StatusLbl.Text)
        End Using
    End Sub

End Class
