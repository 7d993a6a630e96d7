' Reads the device's fiscal-memory record groups through SerPort and saves them as one fixed-width
' text report named after SerialNo. ECR_RFM first sends a "g/" summary request, whose
' slash-separated reply holds one block of five fields per record group. For each group it then
' requests every record with "r/<group>/<index>/" and formats it into one shared string. Each
' attempted record advances prgbar against the sum of all counts. Only after every group has been
' read is the text written, the file closed and FMreport shown modally.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region
#Region "Modules"

    ''' <summary>
    ''' Runs on the calling thread and updates StatusLbl and prgbar directly, so call it from the
    ''' form's own thread. A record whose request returns a non-zero code, or whose reply has too
    ''' few fields, is left out of the text but still counts toward progress.
    ''' </summary>
    Private Sub ECR_RFM()
        Dim RetVal As Integer
        ' The whole report builds up here and reaches the disk in a single Write, so nothing is
        ' saved if a later step throws.
        Dim tempStr As String = ""
        Dim LineArray() As String = Nothing
        Dim ECRLine() As String = Nothing
        ' The file goes in an FMreports folder beside the executable and is named by SerialNo, so
        ' reading the same device again replaces the earlier report.
        Dim ReportFile As String = String.Format("{0}\FMreports\{1}.txt", Application.StartupPath, SerialNo)
        Dim i As Integer
        ' Sum of every group's record count from the summary, the denominator for all progress
        ' updates; AllRecStep counts attempted records across all groups.
        Dim AllRecCount As Integer = 0
        Dim AllRecStep As Integer = 0
        Dim PercentStep As Integer = 0
        StatusLbl.Text = "Ανάγνωση φορολογικής μνήμης. Παρακαλώ περιμένετε.."
        ' Append is False and the file is opened before the summary is requested, so it is created
        ' or emptied even when the device refuses "g/" and nothing gets written.
        Dim fs As New System.IO.StreamWriter(ReportFile, False, System.Text.Encoding.Default)
        ' Using closes the file on every way out, a refused summary or a record that fails to parse
        ' included.
        Using fs
        ' RetVal 0 is the only value treated as success; any other code skips the whole report and
        ' is shown in the status label. Reply is a shared member, not a local, and is parsed right
        ' after each request.
        RetVal = SerPort.Command_Request("g/", Reply)
        If RetVal = 0 Then
            ' The summary keeps one five-field block per group k: count at 4+5k, capacity at 5+5k,
            ' damaged at 6+5k and intact at 7+5k, where k is the same number used in that group's
            ' r/ requests.
            LineArray = ParseSlash(Reply)
            ' Val reads a leading number and gives 0 for non-numeric text; e.g. counts 12, 3, 0,
            ' 0, 5, 20, 7, 3 sum to 50. Group 3 at index 19 is added here but has no read loop
            ' below, so when it holds records the loops end short of 100 and the explicit 100 set
            ' after them covers the gap.
            AllRecCount = CInt(Val(LineArray(4)) + Val(LineArray(9)) + Val(LineArray(14)) + Val(LineArray(19)) + Val(LineArray(24)) + Val(LineArray(29)) + Val(LineArray(34)) + Val(LineArray(39)))
            If LineArray.Length <> 0 Then
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & "                                          ΑΛΛΑΓΕΣ ΤΙΤΛΟΥ                                             " & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                ' Each section header prints the four fields of its summary block exactly as the
                ' device sent them.
                tempStr = tempStr & String.Format("ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :{0}{1}", LineArray(4), vbCrLf)
                tempStr = tempStr & String.Format("ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :{0}{1}", LineArray(5), vbCrLf)
                tempStr = tempStr & String.Format("ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :{0}{1}", LineArray(6), vbCrLf)
                tempStr = tempStr & String.Format("ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :{0}{1}", LineArray(7), vbCrLf)
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                ' Requests run from index 0 to count-1, so a count of 0 gives an empty loop and
                ' only the header appears. The index is zero-padded to four digits, e.g. i = 7
                ' sends "r/0/0007/".
                For i = 0 To CInt(Val(LineArray(4)) - 1)
                    RetVal = SerPort.Command_Request(String.Format("r/0/{0:0000}/", i), Reply)
                    If RetVal = 0 Then
                        ECRLine = ParseSlash(Reply)
                        ' Title records need 18 fields because index 17 is the last one read; the
                        ' title text lines sit in the odd indexes 9 to 17.
                        If ECRLine.Length >= 18 Then
                            ' Field 4 holds six digits shown as three slash-separated pairs, and
                            ' field 5 six digits shown as colon-separated pairs, e.g. "123456"
                            ' prints 12/34/56. Field 6 goes through Val and {0:00000}, so "42"
                            ' prints 00042. A field 4 or 5 shorter than six characters makes
                            ' Substring throw.
                            tempStr = tempStr & String.Format("ZNO : {0:00000}  --   {1}/{2}/{3}   {4}:{5}:{6}{7}", Val(ECRLine(6)), ECRLine(4).Substring(0, 2), ECRLine(4).Substring(2, 2), ECRLine(4).Substring(4, 2), ECRLine(5).Substring(0, 2), ECRLine(5).Substring(2, 2), ECRLine(5).Substring(4, 2), vbCrLf)
                            tempStr = tempStr & ECRLine(9) & vbCrLf
                            tempStr = tempStr & ECRLine(11) & vbCrLf
                            tempStr = tempStr & ECRLine(13) & vbCrLf
                            tempStr = tempStr & ECRLine(15) & vbCrLf
                            tempStr = tempStr & ECRLine(17) & vbCrLf
                        End If
                    End If
                    ' Progress is the percentage of all records attempted. "/" divides in floating
                    ' point and CInt rounds halves to even, e.g. step 3 of 40 gives 300/40 = 7.5,
                    ' shown as 8.
                    AllRecStep = AllRecStep + 1
                    prgbar.Value = CInt((AllRecStep * 100) / AllRecCount)
                Next
                ' Each section closes with a dashed rule, and the next opens with a double rule
                ' around its heading.
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & "                                            ΒΛΑΒΕΣ CMOS                                              " & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & String.Format("ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :{0}{1}", LineArray(9), vbCrLf)
                tempStr = tempStr & String.Format("ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :{0}{1}", LineArray(10), vbCrLf)
                tempStr = tempStr & String.Format("ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :{0}{1}", LineArray(11), vbCrLf)
                tempStr = tempStr & String.Format("ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :{0}{1}", LineArray(12), vbCrLf)
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                ' Groups 1 and 2 print only the common Z-number, date and time line, so 7 fields
                ' (up to index 6) are enough.
                For i = 0 To CInt(Val(LineArray(9)) - 1)
                    RetVal = SerPort.Command_Request(String.Format("r/1/{0:0000}/", i), Reply)
                    If RetVal = 0 Then
                        ECRLine = ParseSlash(Reply)
                        If ECRLine.Length >= 7 Then
                            tempStr = tempStr & String.Format("ZNO : {0:00000}  --   {1}/{2}/{3}   {4}:{5}:{6}{7}", Val(ECRLine(6)), ECRLine(4).Substring(0, 2), ECRLine(4).Substring(2, 2), ECRLine(4).Substring(4, 2), ECRLine(5).Substring(0, 2), ECRLine(5).Substring(2, 2), ECRLine(5).Substring(4, 2), vbCrLf)
                        End If
                    End If
                    AllRecStep = AllRecStep + 1
                    ' Clamped so the value never passes 100, the top of the percentage scale; a
                    ' ProgressBar throws when Value exceeds its Maximum.
                    PercentStep = CInt((AllRecStep * 100) / AllRecCount)
                    If PercentStep > 100 Then
                        PercentStep = 100
                    End If
                    prgbar.Value = PercentStep
                Next
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & "                                        ΕΠΕΜΒΑΣΕΙΣ ΤΕΧΝΙΚΟΥ                                          " & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & String.Format("ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :{0}{1}", LineArray(14), vbCrLf)
                tempStr = tempStr & String.Format("ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :{0}{1}", LineArray(15), vbCrLf)
                tempStr = tempStr & String.Format("ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :{0}{1}", LineArray(16), vbCrLf)
                tempStr = tempStr & String.Format("ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :{0}{1}", LineArray(17), vbCrLf)
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                For i = 0 To CInt(Val(LineArray(14)) - 1)
                    RetVal = SerPort.Command_Request(String.Format("r/2/{0:0000}/", i), Reply)
                    If RetVal = 0 Then
                        ECRLine = ParseSlash(Reply)
                        If ECRLine.Length >= 7 Then
                            tempStr = tempStr & String.Format("ZNO : {0:00000}  --   {1}/{2}/{3}   {4}:{5}:{6}{7}", Val(ECRLine(6)), ECRLine(4).Substring(0, 2), ECRLine(4).Substring(2, 2), ECRLine(4).Substring(4, 2), ECRLine(5).Substring(0, 2), ECRLine(5).Substring(2, 2), ECRLine(5).Substring(4, 2), vbCrLf)
                        End If
                    End If
                    AllRecStep = AllRecStep + 1
                    PercentStep = CInt((AllRecStep * 100) / AllRecCount)
                    If PercentStep > 100 Then
                        PercentStep = 100
                    End If
                    prgbar.Value = PercentStep
                Next
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & "                                          ΑΛΛΑΓΕΣ Φ.Π.Α.                                             " & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & String.Format("ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :{0}{1}", LineArray(24), vbCrLf)
                tempStr = tempStr & String.Format("ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :{0}{1}", LineArray(25), vbCrLf)
                tempStr = tempStr & String.Format("ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :{0}{1}", LineArray(26), vbCrLf)
                tempStr = tempStr & String.Format("ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :{0}{1}", LineArray(27), vbCrLf)
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                For i = 0 To CInt(Val(LineArray(24)) - 1)
                    RetVal = SerPort.Command_Request(String.Format("r/4/{0:0000}/", i), Reply)
                    If RetVal = 0 Then
                        ECRLine = ParseSlash(Reply)
                        ' VAT-change records need 12 fields, since index 11 is the last one read.
                        If ECRLine.Length >= 12 Then
                            ' Fields 7 to 10 are integers in hundredths: Insert puts a point
                            ' before the last two digits, e.g. "1300" becomes "13.00". Field 11 is
                            ' printed as sent.
                            tempStr = tempStr & "ZNO : " & Val(ECRLine(6)).ToString("00000") & "  --   " & ECRLine(4).Substring(0, 2) & "/" & ECRLine(4).Substring(2, 2) & "/" & ECRLine(4).Substring(4, 2) & "   " & ECRLine(5).Substring(0, 2) & ":" & ECRLine(5).Substring(2, 2) & ":" & ECRLine(5).Substring(4, 2) & " - A=" & ECRLine(7).Insert(ECRLine(7).Length - 2, ".") & " - B=" & ECRLine(8).Insert(ECRLine(8).Length - 2, ".") & " - Γ=" & ECRLine(9).Insert(ECRLine(9).Length - 2, ".") & " - Δ=" & ECRLine(10).Insert(ECRLine(10).Length - 2, ".") & " - Ε=" & ECRLine(11) & vbCrLf
                        End If
                    End If
                    AllRecStep = AllRecStep + 1
                    PercentStep = CInt((AllRecStep * 100) / AllRecCount)
                    If PercentStep > 100 Then
                        PercentStep = 100
                    End If
                    prgbar.Value = PercentStep
                Next
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & "                                            ΑΝΑΦΟΡΕΣ Ζ                                              " & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & String.Format("ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :{0}{1}", LineArray(29), vbCrLf)
                tempStr = tempStr & String.Format("ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :{0}{1}", LineArray(30), vbCrLf)
                tempStr = tempStr & String.Format("ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :{0}{1}", LineArray(31), vbCrLf)
                tempStr = tempStr & String.Format("ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :{0}{1}", LineArray(32), vbCrLf)
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                For i = 0 To CInt(Val(LineArray(29)) - 1)
                    RetVal = SerPort.Command_Request(String.Format("r/5/{0:0000}/", i), Reply)
                    If RetVal = 0 Then
                        ECRLine = ParseSlash(Reply)
                        ' Z-report records need 17 fields, reading up to index 16.
                        If ECRLine.Length >= 17 Then
                            ' Fields are padded on the left to fixed widths so columns line up
                            ' across records: 6 for the receipt count, 10 for each amount and 4
                            ' for each of the last three counters. PadLeft never truncates, so a
                            ' longer value pushes the rest of the line right.
                            tempStr = tempStr & "ZNO : " & Val(ECRLine(6)).ToString("00000") & "  --   " & ECRLine(4).Substring(0, 2) & "/" & ECRLine(4).Substring(2, 2) & "/" & ECRLine(4).Substring(4, 2) & "   " & ECRLine(5).Substring(0, 2) & ":" & ECRLine(5).Substring(2, 2) & ":" & ECRLine(5).Substring(4, 2) & " - ΑΠΟΔΕΙΞΕΙΣ=" & ECRLine(7).PadLeft(6) & " - ΑΒΓΔ=" & ECRLine(8).PadLeft(10) & " - ΦΠΑ Α=" & ECRLine(9).PadLeft(10) & " - ΦΠΑ Β=" & ECRLine(10).PadLeft(10) & " - ΦΠΑ Γ=" & ECRLine(11).PadLeft(10) & " - ΦΠΑ Δ=" & ECRLine(12).PadLeft(10) & " - ΦΠΑ Ε=" & ECRLine(13).PadLeft(10) & " - ΑΠΟΣ. ΦΜ=" & ECRLine(14).PadLeft(4) & " - ΑΠΟΣ. ΕΚΤΥΠ.=" & ECRLine(15).PadLeft(4) & " - ΑΠΟΣ. ΕΘΕΔ=" & ECRLine(16).PadLeft(4) & vbCrLf
                        End If
                    End If
                    AllRecStep = AllRecStep + 1
                    PercentStep = CInt((AllRecStep * 100) / AllRecCount)
                    If PercentStep > 100 Then
                        PercentStep = 100
                    End If
                    prgbar.Value = PercentStep
                Next
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & "                                            ΥΠΟΓΡΑΦΕΣ ΗΜΕΡΑΣ                                         " & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & String.Format("ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :{0}{1}", LineArray(34), vbCrLf)
                tempStr = tempStr & String.Format("ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :{0}{1}", LineArray(35), vbCrLf)
                tempStr = tempStr & String.Format("ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :{0}{1}", LineArray(36), vbCrLf)
                tempStr = tempStr & String.Format("ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :{0}{1}", LineArray(37), vbCrLf)
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                For i = 0 To CInt(Val(LineArray(34)) - 1)
                    RetVal = SerPort.Command_Request(String.Format("r/6/{0:0000}/", i), Reply)
                    If RetVal = 0 Then
                        ECRLine = ParseSlash(Reply)
                        ' Signature records need 9 fields and print fields 7 and 8 as sent after
                        ' the common prefix.
                        If ECRLine.Length >= 9 Then
                            tempStr = tempStr & "ZNO : " & Val(ECRLine(6)).ToString("00000") & "  --   " & ECRLine(4).Substring(0, 2) & "/" & ECRLine(4).Substring(2, 2) & "/" & ECRLine(4).Substring(4, 2) & "   " & ECRLine(5).Substring(0, 2) & ":" & ECRLine(5).Substring(2, 2) & ":" & ECRLine(5).Substring(4, 2) & " - ΠΑΗΨ _c=" & ECRLine(7) & "  ΠΑΗΨ _d=" & ECRLine(8) & vbCrLf
                        End If
                    End If
                    AllRecStep = AllRecStep + 1
                    PercentStep = CInt((AllRecStep * 100) / AllRecCount)
                    If PercentStep > 100 Then
                        PercentStep = 100
                    End If
                    prgbar.Value = PercentStep
                Next
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & "                                            ΜΕΤΑΦΟΡΕΣ ΑΡΧΕΙΩΝ ΟΚ                                        " & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & String.Format("ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :{0}{1}", LineArray(39), vbCrLf)
                tempStr = tempStr & String.Format("ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :{0}{1}", LineArray(40), vbCrLf)
                tempStr = tempStr & String.Format("ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :{0}{1}", LineArray(41), vbCrLf)
                tempStr = tempStr & String.Format("ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :{0}{1}", LineArray(42), vbCrLf)
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                For i = 0 To CInt(Val(LineArray(39)) - 1)
                    RetVal = SerPort.Command_Request(String.Format("r/7/{0:0000}/", i), Reply)
                    If RetVal = 0 Then
                        ECRLine = ParseSlash(Reply)
                        ' Transfer records need 8 fields, up to the outcome flag at index 7.
                        If ECRLine.Length >= 8 Then
                            ' This prefix ends with " - " and no line break, because the outcome
                            ' word that follows ends the line.
                            tempStr = tempStr & String.Format("ZNO : {0:00000}  --   {1}/{2}/{3}   {4}:{5}:{6} - ", Val(ECRLine(6)), ECRLine(4).Substring(0, 2), ECRLine(4).Substring(2, 2), ECRLine(4).Substring(4, 2), ECRLine(5).Substring(0, 2), ECRLine(5).Substring(2, 2), ECRLine(5).Substring(4, 2))
                            ' A field 7 equal to 1 prints the success word; any other value prints
                            ' the failure word, including non-numeric text, which Val reads as 0.
                            If Val(ECRLine(7)) = 1 Then
                                tempStr = tempStr & "ΕΠΙΤΥΧΗΣ" & vbCrLf
                            Else
                                tempStr = tempStr & "ANΕΠΙΤΥΧΗΣ" & vbCrLf
                            End If
                        End If
                    End If
                    AllRecStep = AllRecStep + 1
                    PercentStep = CInt((AllRecStep * 100) / AllRecCount)
                    If PercentStep > 100 Then
                        PercentStep = 100
                    End If
                    prgbar.Value = PercentStep
                Next
                tempStr = tempStr & "--                                                                                                 --" & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                tempStr = tempStr & "=====================================================================================================" & vbCrLf
                ' The only write of the report, reached only when every request, Substring and
                ' Insert above finished without throwing.
                fs.Write(tempStr)
            End If
            ' Closing here flushes the text to disk before the modal dialog opens, so the file is
            ' complete while FMreport is shown; the Dispose at End Using then has nothing left to
            ' do.
            fs.Close()
            StatusLbl.Text = ".."
            prgbar.Value = 100
            ' ShowDialog blocks until FMreport closes, so the bar stays full while it is shown and
            ' resets to 0 only afterwards.
            FMreport.ShowDialog()
            prgbar.Value = 0
        Else
            ' Only a failed summary request reaches this branch; a failed single record is skipped
            ' silently inside its loop.
            StatusLbl.Text = "Error " & RetVal
        End If
        End Using
    End Sub

#End Region
End Class
