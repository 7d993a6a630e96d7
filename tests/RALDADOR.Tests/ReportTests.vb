Imports System.IO

Public Class ReportTests

    ''' <summary>
    ''' Builds the path of a saved Z report file; for example, ZFile(1, "X_0001_a.txt") gives
    ''' StartupPath\Zreports\Z-1\X_0001_a.txt.
    ''' </summary>
    Private Shared Function ZFile(ByVal z As Integer, ByVal name As String) As String
        Return Path.Combine(Application.StartupPath, "Zreports", "Z-" & z, name)
    End Function

    <Fact>
    Public Sub ZReportPullsItsFilesAndAnswersTheSignature()
        ' The serial begins every report file name checked below.
        Dim serial As String = NewSerial("DCD")
        Using device As New Device("S", serial), form As Form1 = Open(device.Port), dialogs As New Dialogs(DialogResult.Yes)
            Press(form.Button4)
            Sell(form, "2.50")
            Press(form.Button7)
            Assert.Equal("Zreport Succesfully created", form.StatusLbl.Text)
            ' Files are read with Encoding.Default so the Greek text compares as written; the _a
            ' file holds the sale line and the _b file holds the total.
            Assert.Contains("ΤΜΗΜΑ #1 DEPT 1 1.000 X 2.50 = 2.50 A", File.ReadAllText(ZFile(1, serial & "_0001_a.txt"), Text.Encoding.Default))
            Assert.Contains("TOTAL 2.50", File.ReadAllText(ZFile(1, serial & "_0001_b.txt"), Text.Encoding.Default))
            ' The signature asked about is the SHA-1 of the files, Greek text included, as the device
            ' has it.
            Dim signature As String = device.Shows("Z 1 SIGNATURE").Split(" "c)(3)
            ' Exactly one dialog was shown, answered Yes, and it quotes that signature.
            Assert.Contains(signature, Assert.Single(dialogs.Said))
            Assert.NotNull(device.Shows("< x/2/0/"))

            ' A cable pulled during a transfer ends it, shown as such, with the file closed.
            ' It is pulled as the first file begins and goes back in 2 s later.
            Sell(form, "1.00")
            ' Runs on every status change but acts only once the status ends with the second Z's
            ' first file name; it then pulls the cable and queues the re-plug on a delayed task,
            ' so the handler returns at once.
            Dim pull As EventHandler = Sub()
                                           If form.StatusLbl.Text.EndsWith("_0002_a.txt") Then
                                               device.Key("U")
                                               device.Shows("cable pulled")
                                               Threading.Tasks.Task.Delay(2000).ContinueWith(Sub(t) device.Key("U"))
                                           End If
                                       End Sub
            AddHandler form.StatusLbl.TextChanged, pull
            Press(form.Button7)
            Assert.Equal("Connection Problem.", form.StatusLbl.Text)
            Assert.NotNull(device.Shows("cable plugged in"))
            ' Opening the file for writing would throw an IOException if the form still held it
            ' open.
            Using New StreamWriter(ZFile(2, serial & "_0002_a.txt"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ZeroZIsAnnouncedAndAnEarlierZIsReadAgain()
        Dim serial As String = NewSerial("DCD")
        ' Dialog answers are used in order: OK, then No, then Yes.
        Using device As New Device("S", serial), form As Form1 = Open(device.Port), dialogs As New Dialogs(DialogResult.OK, DialogResult.No, DialogResult.Yes)
            Press(form.Button4)
            Press(form.Button7)
            Assert.Equal("Εκδοση μηδενικού Ζ.", dialogs.Said(0))
            Assert.NotNull(device.Shows("< x/5/0/"))
            ' Deleting Z 1's first file makes the re-read below the only source of its content.
            File.Delete(ZFile(1, serial & "_0001_a.txt"))

            ' With EJ checked and Ejno set to 1, Button7 reads the earlier Z 1 again instead of
            ' issuing a new one.
            form.EJ.Checked = True
            form.Ejno.Text = "1"
            Press(form.Button7)
            Assert.Equal("NO SALES" & vbCrLf, File.ReadAllText(ZFile(1, serial & "_0001_a.txt"), Text.Encoding.Default))
            ' The re-read used the remaining two answers, and no Z-2 file appears.
            Assert.Equal(3, dialogs.Said.Count)
            Assert.False(File.Exists(ZFile(2, serial & "_0002_a.txt")))

            form.Ejno.Text = "2"
            Press(form.Button7)
            ' Asking for Z 2, which was never issued, ends with ZNOTFOUND on the status label.
            Assert.Equal("ZNOTFOUND", form.StatusLbl.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EcrZReportIsConfirmedAfterItsTransfer()
        Using device As New Device("E", "FGB00004321"), form As Form1 = Open(device.Port), dialogs As New Dialogs(DialogResult.OK, DialogResult.No, DialogResult.Yes)
            Press(form.Button4)
            Press(form.Button12)
            ' The transfer question comes back after No and stops after Yes, so it appears twice.
            Assert.Equal({"ZERO Z DETECTED", "Σωστή Μεταφορά Αρχείων?", "Σωστή Μεταφορά Αρχείων?"}, dialogs.Said)
            Assert.NotNull(device.Shows("< x/10///"))
            Assert.NotNull(device.Shows("Z 1 SIGNATURE"))
        End Using
    End Sub

    <Fact>
    Public Sub FiscalMemoryReportListsWhatTheDeviceRecorded()
        Dim serial As String = NewSerial("DCD")
        Using device As New Device("S", serial), form As Form1 = Open(device.Port), dialogs As New Dialogs(DialogResult.Yes)
            Press(form.Button4)
            ' A refused summary is shown, and the report can be asked for again.
            device.Key("E30")
            device.Shows("next request refused: 30")
            Press(form.Button5)
            Assert.Equal("Error 30", form.StatusLbl.Text)
            ' Header text and a rate are set before the sale so both appear in the report.
            form.TextBox7.Text = "SHOP"
            Press(form.Button3)
            form.TextBox14.Text = "13.50"
            Press(form.Button2)
            Sell(form, "3.00")
            Press(form.Button7)
            Press(form.Button5)
            Dim report As String = File.ReadAllText(Path.Combine(Application.StartupPath, "FMreports", serial & ".txt"), Text.Encoding.Default)
            Assert.Equal(report, dialogs.Report)
            ' The header line is 48 characters: 22 spaces, the four letters, then 22 spaces.
            Assert.Contains(Space(22) & "SHOP" & Space(22) & vbCrLf, report)
            Assert.Contains(" - A=06.00 - B=13.50 - Γ=23.00 - Δ=36.00 - Ε=0.00" & vbCrLf, report)
            Assert.Contains(" - ΑΠΟΔΕΙΞΕΙΣ=     1 - ΑΒΓΔ=      3.00 - ΦΠΑ Α=      3.00", report)
            Assert.Contains(" - ΠΑΗΨ _c=" & device.Shows("Z 1 SIGNATURE").Split(" "c)(3), report)
            Assert.Contains("ZNO : 00001  --   ", report)
            Assert.Contains(" - ΕΠΙΤΥΧΗΣ" & vbCrLf, report)
            ' The progress bar is back to zero once the report is done.
            Assert.Equal(0, form.prgbar.Value)
        End Using
    End Sub

    <Fact>
    Public Sub EcrFiscalMemoryReportCountsEachTypeUnderItsHeading()
        Dim serial As String = NewSerial("FGB")
        Using device As New Device("E", serial), form As Form1 = Open(device.Port), dialogs As New Dialogs(DialogResult.OK, DialogResult.Yes)
            Press(form.Button4)
            Press(form.Button7)
            device.Key("E30")
            device.Shows("next request refused: 30")
            Press(form.Button5)
            Assert.Equal("Error 30", form.StatusLbl.Text)
            ' Asked for again after the refusal, the report completes.
            Press(form.Button5)
            Dim report As String = dialogs.Report
            Assert.Equal(File.ReadAllText(Path.Combine(Application.StartupPath, "FMreports", serial & ".txt"), Text.Encoding.Default), report)
            ' Each limit is checked in its own section: the day signatures end where the transfers
            ' heading begins, so 3650 must fall before that heading and 7300 after it.
            Dim signatures As String = report.Substring(report.IndexOf("ΥΠΟΓΡΑΦΕΣ ΗΜΕΡΑΣ"))
            Assert.Contains("ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :3650", signatures.Substring(0, signatures.IndexOf("ΜΕΤΑΦΟΡΕΣ")))
            Assert.Contains(" - ΠΑΗΨ _c=" & device.Shows("Z 1 SIGNATURE").Split(" "c)(3), signatures)
            Dim transfers As String = report.Substring(report.IndexOf("ΜΕΤΑΦΟΡΕΣ ΑΡΧΕΙΩΝ ΟΚ"))
            Assert.Contains("ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :7300", transfers)
            Assert.Contains(" - ΕΠΙΤΥΧΗΣ" & vbCrLf, transfers)
        End Using
    End Sub

    <Fact>
    Public Sub CaptureOfTheFiscalMemoryIsSaved()
        Dim serial As String = NewSerial("DCD")
        Using device As New Device("S", serial), form As Form1 = Open(device.Port), dialogs As New Dialogs(DialogResult.Yes)
            Press(form.Button4)
            form.TextBox13.Text = "6.50"
            Press(form.Button2)
            ' Button10 toggles capture, its caption reading End while capture runs and Start once
            ' it stops.
            Press(form.Button10)
            Assert.Equal("End", form.Button10.Text)
            device.Key("F")
            ' Polls up to 100 times at 50 ms, about 5 s, pumping messages so TextBox4 can update,
            ' until the captured record line shows.
            For i = 1 To 100
                If form.TextBox4.Text.Contains("3 0000 ") Then Exit For
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Next
            Press(form.Button10)
            Assert.Equal("Start", form.Button10.Text)
            ' Exactly one capture file exists for this serial, and its name ends in 14 digits.
            Dim saved As String = Assert.Single(Directory.GetFiles(Path.Combine(Application.StartupPath, "FMreports"), serial & "_*.txt"))
            Assert.Matches("_\d{14}\.txt$", saved)
            Assert.Contains("FISCAL MEMORY " & serial, File.ReadAllText(saved, Text.Encoding.Default))
            ' The 6.50 entered in TextBox13 is stored as 0650.
            Assert.Contains(" 0650 1300 2300 3600 0.00", File.ReadAllText(saved, Text.Encoding.Default))
        End Using
    End Sub

End Class
