' Reads a device's records over the serial link into a text report, and programs the eight header
' lines the device prints. For the report, a summary command returns per-section counts. Each
' record of eight sections is then fetched by section and index, formatted into one string and
' written to a file named after SerialNo, and a report form is shown. For the header, each line's
' text is centred by CenterString at the width implied by the mode chosen with its checkboxes, and
' all eight lines go out in one "H/" command. ECRType selects the ECR paths, and every command
' shares SerPort, Reply, the status label and the progress bar.
Imports System.IO
Imports System.IO.Ports

Partial Public Class Form1
  Inherits System.Windows.Forms.Form


#Region "ADD HEADER"
  ''' <summary>
  ''' Builds the whole report in memory before writing it. Section n (0 to 7) has its record count
  ''' at header(4 + 5n), followed by its maximum, damaged and good counts. Its records are requested
  ''' as "r/n/iiii/" with a four-digit zero-padded index, so record 12 of section 3 is "r/3/0012/".
  ''' </summary>
  Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
    Dim RetVal As Integer = 0
    Dim str1 As String = ""
    Dim header() As String = Nothing
    Dim result() As String = Nothing
    ' The report goes in an FMreports folder under the program's start folder, one file per serial
    ' number. The writer opened below replaces any earlier file of that name, even when the
    ' summary command then fails.
    Dim FRMfilename As String = Application.StartupPath & "\FMreports\" & SerialNo & ".txt"
    Dim ii As Integer
    Dim AllRecCount As Integer = 0
    Dim AllRecStep As Integer = 0
    Dim PercentStep As Integer = 0


    StatusLbl.Text = "Ανάγνωση φορολογικής μνήμης. Παρακαλώ περιμένετε.."

    ' ECR devices are handled entirely by ECR_RFM, and no report file is opened for them.
    If ECRType = True Then
      ECR_RFM()
      Exit Sub
    End If

    '#REPORT                    
    Dim file2 As New System.IO.StreamWriter(FRMfilename, False, System.Text.Encoding.Default)
    ' Using closes the file on every way out, a refused summary or a record that fails to parse
    ' included.
    Using file2
    ' Command_Request fills the shared Reply and returns 0 on success; ParseSlash splits the reply
    ' into the fields indexed below.
    RetVal = SerPort.Command_Request("g/", Reply)
    If RetVal = 0 Then
      header = ParseSlash(Reply)

      '##number of transactions  CHECK IF EMPTY TRANSACTIONS
      AllRecCount = Val(header(4)) + Val(header(9)) + Val(header(14)) + Val(header(19)) + Val(header(24)) + Val(header(29)) + Val(header(34)) + Val(header(39))
      If Not header.Length = 0 Then

        'header
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "                                          ΑΛΛΑΓΕΣ ΤΙΤΛΟΥ                                             " & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        ' Each section block prints its four summary fields in order: stored, maximum, damaged and
        ' good.
        str1 = str1 & "ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :" & header(4) & vbCrLf
        str1 = str1 & "ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :" & header(5) & vbCrLf
        str1 = str1 & "ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :" & header(6) & vbCrLf
        str1 = str1 & "ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :" & header(7) & vbCrLf
        str1 = str1 & "--                                                                                                 --" & vbCrLf
        ' Val reads the count text as a number and gives 0 for text without leading digits. A
        ' count of 0 makes the upper bound -1, so the loop body never runs. AllRecCount, the sum
        ' of all eight counts, is the denominator of every progress update.
        For ii = 0 To (Val(header(4)) - 1)
          RetVal = SerPort.Command_Request("r/0/" & ii.ToString("0000") & "/", Reply)
          If RetVal = 0 Then
            result = ParseSlash(Reply)
            ' Title-change records need 18 fields (0 to 17). Shorter or failed replies add nothing
            ' to the report but still advance the progress count.
            If Not result.Length < 18 Then

              ' The record number is padded to five digits ("12" becomes "00012"). Fields 4 and 5
              ' are split into pairs, so "123456" prints as "12/34/56" and "12:34:56". Both must
              ' hold at least six characters, or Substring throws ArgumentOutOfRangeException.
              str1 = str1 & "ZNO : " & Val(result(6)).ToString("00000") & "  --   " & result(4).Substring(0, 2) & "/" & result(4).Substring(2, 2) & "/" & result(4).Substring(4, 2) & "   " & result(5).Substring(0, 2) & ":" & result(5).Substring(2, 2) & ":" & result(5).Substring(4, 2) & vbCrLf
              ' Only the odd fields 9 to 17 are printed, each on its own line.
              str1 = str1 & (result(9)) & vbCrLf
              str1 = str1 & (result(11)) & vbCrLf
              str1 = str1 & (result(13)) & vbCrLf
              str1 = str1 & (result(15)) & vbCrLf
              str1 = str1 & (result(17)) & vbCrLf

            End If

          End If

          ' Progress is the share of all records handled so far: with 40 in all, the 10th gives
          ' 25. The / operator yields a Double that is rounded when stored, so 1 of 3 gives 33.
          AllRecStep = AllRecStep + 1
          prgbar.Value = (AllRecStep * 100) / AllRecCount
        Next ii

        str1 = str1 & "--                                                                                                 --" & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "                                            ΒΛΑΒΕΣ CMOS                                              " & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf

        str1 = str1 & "ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :" & header(9) & vbCrLf
        str1 = str1 & "ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :" & header(10) & vbCrLf
        str1 = str1 & "ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :" & header(11) & vbCrLf
        str1 = str1 & "ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :" & header(12) & vbCrLf
        str1 = str1 & "--                                                                                                 --" & vbCrLf
        ' Section 1 records use only fields 0 to 6, hence the minimum of 7 fields.
        For ii = 0 To (Val(header(9)) - 1)
          RetVal = SerPort.Command_Request("r/1/" & ii.ToString("0000") & "/", Reply)
          If RetVal = 0 Then
            result = ParseSlash(Reply)
            If Not result.Length < 7 Then

              str1 = str1 & "ZNO : " & Val(result(6)).ToString("00000") & "  --   " & result(4).Substring(0, 2) & "/" & result(4).Substring(2, 2) & "/" & result(4).Substring(4, 2) & "   " & result(5).Substring(0, 2) & ":" & result(5).Substring(2, 2) & ":" & result(5).Substring(4, 2) & vbCrLf

            End If

          End If

          AllRecStep = AllRecStep + 1
          ' ProgressBar rejects values above its Maximum (100 by default), so the percentage is
          ' capped before it is assigned.
          PercentStep = (AllRecStep * 100) / AllRecCount
          If PercentStep > 100 Then PercentStep = 100
          prgbar.Value = PercentStep
        Next ii


        str1 = str1 & "--                                                                                                 --" & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "                                        ΕΠΕΜΒΑΣΕΙΣ ΤΕΧΝΙΚΟΥ                                          " & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf

        str1 = str1 & "ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :" & header(14) & vbCrLf
        str1 = str1 & "ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :" & header(15) & vbCrLf
        str1 = str1 & "ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :" & header(16) & vbCrLf
        str1 = str1 & "ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :" & header(17) & vbCrLf
        str1 = str1 & "--                                                                                                 --" & vbCrLf
        ' Section 2 uses the same seven-field record layout as section 1.
        For ii = 0 To (Val(header(14)) - 1)
          RetVal = SerPort.Command_Request("r/2/" & ii.ToString("0000") & "/", Reply)
          If RetVal = 0 Then
            result = ParseSlash(Reply)
            If Not result.Length < 7 Then

              str1 = str1 & "ZNO : " & Val(result(6)).ToString("00000") & "  --   " & result(4).Substring(0, 2) & "/" & result(4).Substring(2, 2) & "/" & result(4).Substring(4, 2) & "   " & result(5).Substring(0, 2) & ":" & result(5).Substring(2, 2) & ":" & result(5).Substring(4, 2) & vbCrLf

            End If

          End If

          AllRecStep = AllRecStep + 1
          PercentStep = (AllRecStep * 100) / AllRecCount
          If PercentStep > 100 Then PercentStep = 100
          prgbar.Value = PercentStep
        Next ii

        str1 = str1 & "--                                                                                                 --" & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "                                          ΑΛΛΑΓΕΣ Φ.Π.Α.                                             " & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf

        str1 = str1 & "ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :" & header(19) & vbCrLf
        str1 = str1 & "ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :" & header(20) & vbCrLf
        str1 = str1 & "ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :" & header(21) & vbCrLf
        str1 = str1 & "ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :" & header(22) & vbCrLf
        str1 = str1 & "--                                                                                                 --" & vbCrLf
        For ii = 0 To (Val(header(19)) - 1)
          RetVal = SerPort.Command_Request("r/3/" & ii.ToString("0000") & "/", Reply)
          If RetVal = 0 Then
            result = ParseSlash(Reply)
            ' VAT-change records need fields 7 to 11, so replies with fewer than 12 fields are
            ' skipped.
            If Not result.Length < 12 Then

              ' Insert places a decimal point before the last two digits, so "2300" prints as
              ' "23.00". A field shorter than two characters gives a negative position, and Insert
              ' throws. Field 11 is printed unchanged.
              str1 = str1 & "ZNO : " & Val(result(6)).ToString("00000") & "  --   " & result(4).Substring(0, 2) & "/" & result(4).Substring(2, 2) & "/" & result(4).Substring(4, 2) & "   " & result(5).Substring(0, 2) & ":" & result(5).Substring(2, 2) & ":" & result(5).Substring(4, 2) & " - A=" & result(7).Insert(result(7).Length - 2, ".") & " - B=" & result(8).Insert(result(8).Length - 2, ".") & " - Γ=" & result(9).Insert(result(9).Length - 2, ".") & " - Δ=" & result(10).Insert(result(10).Length - 2, ".") & " - Ε=" & result(11) & vbCrLf

            End If

          End If

          AllRecStep = AllRecStep + 1
          PercentStep = (AllRecStep * 100) / AllRecCount
          If PercentStep > 100 Then PercentStep = 100
          prgbar.Value = PercentStep
        Next ii

        str1 = str1 & "--                                                                                                 --" & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "                                            ΑΝΑΦΟΡΕΣ Ζ                                              " & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf

        str1 = str1 & "ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :" & header(24) & vbCrLf
        str1 = str1 & "ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :" & header(25) & vbCrLf
        str1 = str1 & "ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :" & header(26) & vbCrLf
        str1 = str1 & "ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :" & header(27) & vbCrLf
        str1 = str1 & "--                                                                                                 --" & vbCrLf
        For ii = 0 To (Val(header(24)) - 1)
          RetVal = SerPort.Command_Request("r/4/" & ii.ToString("0000") & "/", Reply)
          If RetVal = 0 Then
            result = ParseSlash(Reply)
            ' Section 4 records carry ten figures after the time (fields 7 to 16), so 17 fields
            ' are required.
            If Not result.Length < 17 Then

              ' PadLeft right-aligns each figure in a fixed width (6, 10 or 4 columns) so the
              ' columns line up. Values longer than the width are printed in full, not cut.
              str1 = str1 & "ZNO : " & Val(result(6)).ToString("00000") & "  --   " & result(4).Substring(0, 2) & "/" & result(4).Substring(2, 2) & "/" & result(4).Substring(4, 2) & "   " & result(5).Substring(0, 2) & ":" & result(5).Substring(2, 2) & ":" & result(5).Substring(4, 2) & " - ΑΠΟΔΕΙΞΕΙΣ=" & result(7).PadLeft(6) & " - ΑΒΓΔ=" & result(8).PadLeft(10) & " - ΦΠΑ Α=" & result(9).PadLeft(10) & " - ΦΠΑ Β=" & result(10).PadLeft(10) & " - ΦΠΑ Γ=" & result(11).PadLeft(10) & " - ΦΠΑ Δ=" & result(12).PadLeft(10) & " - ΦΠΑ Ε=" & result(13).PadLeft(10) & " - ΑΠΟΣ. ΦΜ=" & result(14).PadLeft(4) & " - ΑΠΟΣ. ΕΚΤΥΠ.=" & result(15).PadLeft(4) & " - ΑΠΟΣ. ΕΘΕΔ=" & result(16).PadLeft(4) & vbCrLf

            End If

          End If

          AllRecStep = AllRecStep + 1
          PercentStep = (AllRecStep * 100) / AllRecCount
          If PercentStep > 100 Then PercentStep = 100
          prgbar.Value = PercentStep
        Next ii

        str1 = str1 & "--                                                                                                 --" & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf

        str1 = str1 & "                                            ΥΠΟΓΡΑΦΕΣ ΗΜΕΡΑΣ                                         " & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :" & header(29) & vbCrLf
        str1 = str1 & "ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :" & header(30) & vbCrLf
        str1 = str1 & "ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :" & header(31) & vbCrLf
        str1 = str1 & "ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :" & header(32) & vbCrLf
        str1 = str1 & "--                                                                                                 --" & vbCrLf
        For ii = 0 To (Val(header(29)) - 1)
          RetVal = SerPort.Command_Request("r/5/" & ii.ToString("0000") & "/", Reply)
          If RetVal = 0 Then
            result = ParseSlash(Reply)
            ' Section 5 adds two raw fields, 7 and 8, after the time, so 9 fields are required.
            If Not result.Length < 9 Then

              str1 = str1 & "ZNO : " & Val(result(6)).ToString("00000") & "  --   " & result(4).Substring(0, 2) & "/" & result(4).Substring(2, 2) & "/" & result(4).Substring(4, 2) & "   " & result(5).Substring(0, 2) & ":" & result(5).Substring(2, 2) & ":" & result(5).Substring(4, 2) & " - ΠΑΗΨ _c=" & result(7) & "  ΠΑΗΨ _d=" & result(8) & vbCrLf

            End If

          End If

          AllRecStep = AllRecStep + 1
          PercentStep = (AllRecStep * 100) / AllRecCount
          If PercentStep > 100 Then PercentStep = 100
          prgbar.Value = PercentStep
        Next ii

        str1 = str1 & "--                                                                                                 --" & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf

        str1 = str1 & "                                            ΜΕΤΑΦΟΡΕΣ ΑΡΧΕΙΩΝ ΟΚ                                        " & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :" & header(34) & vbCrLf
        str1 = str1 & "ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :" & header(35) & vbCrLf
        str1 = str1 & "ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :" & header(36) & vbCrLf
        str1 = str1 & "ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :" & header(37) & vbCrLf
        str1 = str1 & "--                                                                                                 --" & vbCrLf
        For ii = 0 To (Val(header(34)) - 1)
          RetVal = SerPort.Command_Request("r/6/" & ii.ToString("0000") & "/", Reply)
          If RetVal = 0 Then
            result = ParseSlash(Reply)
            If Not result.Length < 7 Then

              ' Sections 6 and 7 share the seven-field layout and differ only in the fixed word
              ' appended to each line.
              str1 = str1 & "ZNO : " & Val(result(6)).ToString("00000") & "  --   " & result(4).Substring(0, 2) & "/" & result(4).Substring(2, 2) & "/" & result(4).Substring(4, 2) & "   " & result(5).Substring(0, 2) & ":" & result(5).Substring(2, 2) & ":" & result(5).Substring(4, 2) & " - ΕΠΙΤΥΧΗΣ" & vbCrLf

            End If

          End If

          AllRecStep = AllRecStep + 1
          PercentStep = (AllRecStep * 100) / AllRecCount
          If PercentStep > 100 Then PercentStep = 100
          prgbar.Value = PercentStep
        Next ii


        str1 = str1 & "--                                                                                                 --" & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "                                            ΜΕΤΑΦΟΡΕΣ ΑΡΧΕΙΩΝ ΝΟΤ ΟΚ                                                " & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "ΚΑΤΑΧΩΡΗΘΗΚΑΝ          :" & header(39) & vbCrLf
        str1 = str1 & "ΜΕΓΙΣΤΟ ΑΠΟΘΗΚΕΥΣΗΣ    :" & header(40) & vbCrLf
        str1 = str1 & "ΚΑΤΕΣΤΡΑΜΕΝΕΣ ΕΓΓΡΑΦΕΣ :" & header(41) & vbCrLf
        str1 = str1 & "ΣΩΣΤΕΣ ΕΓΓΡΑΦΕΣ        :" & header(42) & vbCrLf
        str1 = str1 & "--                                                                                                 --" & vbCrLf
        For ii = 0 To (Val(header(39)) - 1)
          RetVal = SerPort.Command_Request("r/7/" & ii.ToString("0000") & "/", Reply)
          If RetVal = 0 Then
            result = ParseSlash(Reply)
            If Not result.Length < 7 Then

              str1 = str1 & "ZNO : " & Val(result(6)).ToString("00000") & "  --   " & result(4).Substring(0, 2) & "/" & result(4).Substring(2, 2) & "/" & result(4).Substring(4, 2) & "   " & result(5).Substring(0, 2) & ":" & result(5).Substring(2, 2) & ":" & result(5).Substring(4, 2) & " - ΑΝΕΠΙΤΥΧΗΣ" & vbCrLf

            End If

          End If

          AllRecStep = AllRecStep + 1
          PercentStep = (AllRecStep * 100) / AllRecCount
          If PercentStep > 100 Then PercentStep = 100
          prgbar.Value = PercentStep
        Next ii


        str1 = str1 & "--                                                                                                 --" & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        str1 = str1 & "=====================================================================================================" & vbCrLf
        ' The whole report is written in one call after every section has been read.
        file2.Write(str1)
      End If
      ' Closing here puts the contents on disk before the dialog opens. Disposal at End Using then
      ' does nothing further.
      file2.Close()

      StatusLbl.Text = ".."
      prgbar.Value = 100

      ' ShowDialog blocks until the report form closes, and only then is the progress bar reset to
      ' 0.
      FMreport.ShowDialog()
      prgbar.Value = 0
    Else
      ' A failed summary shows the raw return code, not the ErrorHnd text, and leaves the report
      ' file empty.
      StatusLbl.Text = "Error " & RetVal
    End If
    End Using

  End Sub
  ''' <summary>
  ''' Maps header line pos (1 to 8) to a print mode from 1 to 4 by checking its four checkboxes in a
  ''' fixed order. The first checked box wins, so with two boxes ticked the earlier one in the order
  ''' decides.
  ''' </summary>
  Private Function CheckBoxesGetStat(ByVal pos As Integer) As Integer

    Select Case pos
      Case 1
        If CheckBox1.Checked = True Then
          Return 1
        ElseIf CheckBox2.Checked = True Then
          Return 2
        ElseIf CheckBox3.Checked = True Then
          Return 3
        ElseIf CheckBox4.Checked = True Then
          Return 4
        End If

      Case 2
        If CheckBox8.Checked = True Then
          Return 1
        ElseIf CheckBox7.Checked = True Then
          Return 2
        ElseIf CheckBox6.Checked = True Then
          Return 3
        ElseIf CheckBox5.Checked = True Then
          Return 4
        End If
      Case 3
        If CheckBox12.Checked = True Then
          Return 1
        ElseIf CheckBox11.Checked = True Then
          Return 2
        ElseIf CheckBox10.Checked = True Then
          Return 3
        ElseIf CheckBox9.Checked = True Then
          Return 4
        End If
      Case 4
        If CheckBox16.Checked = True Then
          Return 1
        ElseIf CheckBox15.Checked = True Then
          Return 2
        ElseIf CheckBox14.Checked = True Then
          Return 3
        ElseIf CheckBox13.Checked = True Then
          Return 4
        End If
      Case 5
        If CheckBox20.Checked = True Then
          Return 1
        ElseIf CheckBox19.Checked = True Then
          Return 2
        ElseIf CheckBox18.Checked = True Then
          Return 3
        ElseIf CheckBox17.Checked = True Then
          Return 4
        End If
      Case 6
        If CheckBox24.Checked = True Then
          Return 1
        ElseIf CheckBox23.Checked = True Then
          Return 2
        ElseIf CheckBox22.Checked = True Then
          Return 3
        ElseIf CheckBox21.Checked = True Then
          Return 4
        End If
      Case 7
        If CheckBox28.Checked = True Then
          Return 1
        ElseIf CheckBox27.Checked = True Then
          Return 2
        ElseIf CheckBox26.Checked = True Then
          Return 3
        ElseIf CheckBox25.Checked = True Then
          Return 4
        End If
      Case 8
        If CheckBox32.Checked = True Then
          Return 1
        ElseIf CheckBox31.Checked = True Then
          Return 2
        ElseIf CheckBox30.Checked = True Then
          Return 3
        ElseIf CheckBox29.Checked = True Then
          Return 4
        End If
    End Select
    ' Reached when no box of the line is checked or pos is outside 1 to 8, so mode 1 is the
    ' default.
    Return 1
  End Function
  ''' <summary>
  ''' Pads text equally on both sides to centre it in the line width. Modes 3 and 4 get half the
  ''' width: 16 columns on an ECR, CPL / 2 otherwise. Other modes get 32 or CPL. Blank input returns
  ''' an empty string, and text as wide as the line or wider gets no padding.
  ''' </summary>
  Private Function CenterString(ByVal str As String, ByVal mode As Integer) As String
    Dim str2 As String = ""
    Dim str3 As String = ""
    Dim slen As Integer = 0
    Dim spaces As Integer = 0


    ' Whitespace-only input counts as blank, so the line is sent empty.
    If Trim(str) = "" Then Return ""

    If ECRType = True Then
      If mode = 3 Or mode = 4 Then
        str2 = Trim(str)
        slen = str2.Length
        If slen > 16 Then str2 = str2.Substring(0, 16)
        slen = str2.Length
        ' Assigning the Double quotient to an Integer rounds half to even. Five characters give
        ' 5.5, so 6 spaces each side and 17 columns in all; three characters give 6.5, so 6 each
        ' side and 15 columns.
        spaces = (16 - slen) / 2
      Else
        str2 = Trim(str)
        slen = str2.Length
        spaces = (32 - slen) / 2
        ' Text wider than the line gets no padding here and is not cut; the length check at the
        ' end limits it.
        If spaces < 0 Then spaces = 0
      End If
    Else
      If mode = 3 Or mode = 4 Then
        str2 = Trim(str)
        slen = str2.Length
        ' In modes 3 and 4 the text is first cut to half the line width, so the padding can never
        ' be negative.
        If slen > (CPL / 2) Then str2 = str2.Substring(0, (CPL / 2))
        slen = str2.Length
        spaces = ((CPL / 2) - slen) / 2
      Else
        str2 = Trim(str)
        slen = str2.Length
        spaces = (CPL - slen) / 2
        If spaces < 0 Then spaces = 0
      End If
    End If

    ' With CPL = 32 and "SHOP", spaces = 14 and the result is 14 + 4 + 14 = 32 characters.
    str3 = Space(spaces) & str2 & Space(spaces)
    ' The limit is CPL on both device types. With CPL = 32 and 29 characters, spaces rounds from
    ' 1.5 to 2, giving 33 columns, which is then cut to 31.
    If str3.Length > CPL Then str3 = str3.Substring(0, CPL - 1)

    Return str3
  End Function
  ''' <summary>
  ''' Rewrites the byte array in place: each byte equal to an entry of gr becomes the byte at the
  ''' same position in gr737. Bytes with no match pass through unchanged, and the same array is
  ''' returned.
  ''' </summary>
  Public Function EcrTranslateGR_TO_737(ByRef str() As Byte) As Byte()
    Dim ix As Integer = 0
    Dim jx As Integer = 0


    ' Asc gives each letter's code in the system's ANSI code page, so the matches depend on the
    ' text having been encoded with that code page.
    Dim gr() As Byte = {Asc("Α"), Asc("Β"), Asc("Γ"), Asc("Δ"), Asc("Ε"), Asc("Ζ"), Asc("Η"), Asc("Θ"), Asc("Ι"), Asc("Κ"), _
    Asc("Λ"), Asc("Μ"), Asc("Ν"), Asc("Ξ"), Asc("Ο"), Asc("Π"), Asc("Ρ"), Asc("Σ"), Asc("Τ"), Asc("Υ"), _
    Asc("Φ"), Asc("Χ"), Asc("Ψ"), Asc("Ω"), Asc("α"), Asc("β"), Asc("γ"), Asc("δ"), Asc("ε"), Asc("ζ"), _
    Asc("η"), Asc("θ"), Asc("ι"), Asc("κ"), Asc("λ"), Asc("μ"), Asc("ν"), Asc("ξ"), Asc("ο"), Asc("π"), _
    Asc("ρ"), Asc("σ"), Asc("τ"), Asc("υ"), Asc("φ"), Asc("χ"), Asc("ψ"), Asc("ω"), _
    Asc("ά"), Asc("έ"), Asc("ό"), Asc("ώ"), Asc("ή"), Asc("ί"), Asc("ύ"), _
    Asc("Ά"), Asc("Έ"), Asc("Ό"), Asc("Ώ"), Asc("Ή"), Asc("Ί"), Asc("Ύ")}

    ' Both tables hold 62 entries and pair by position. Its second 24 entries repeat the first 24,
    ' and the two groups of seven at the end are equal, so each lowercase or accented letter maps
    ' to the same byte as its capital.
    Dim gr737() As Byte = {65, 66, 130, 131, 69, 90, 72, 135, 73, 75, 138, 77, 78, 141, 79, 143, _
    80, 145, 84, 89, 148, 88, 150, 151, 65, 66, 130, 131, 69, 90, 72, 135, _
    73, 75, 138, 77, 78, 141, 79, 143, 80, 145, 84, 89, 148, 88, 150, 151, _
    65, 69, 79, 151, 72, 73, 89, _
    65, 69, 79, 151, 72, 73, 89}

    For ix = 0 To str.Length - 1
      For jx = 0 To gr.Length - 1
        If str(ix) = gr(jx) Then
          str(ix) = gr737(jx)
          ' Pushing jx to gr.Length ends the inner loop after the first match, so a replaced byte
          ' is not compared with the rest of the table.
          jx = gr.Length 'exit
        End If
      Next
    Next

    Return str
  End Function
  ''' <summary>
  ''' Sends the header as "H/" followed by eight "mode/text/" pairs, in the order of the eight text
  ''' boxes. With mode 1 and "SHOP" the first pair is "1/", then the centred "SHOP", then "/".
  ''' </summary>
  Private Sub SetHeader()
    Dim RetVal As Integer
    Dim str As String = ""


    ' The mode is looked up twice per line, once for the pair and once to pick the centring width.
    ' Both calls read the same checkboxes, so they agree.
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(1), CenterString(TextBox7.Text, CheckBoxesGetStat(1)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(2), CenterString(TextBox8.Text, CheckBoxesGetStat(2)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(3), CenterString(TextBox9.Text, CheckBoxesGetStat(3)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(4), CenterString(TextBox10.Text, CheckBoxesGetStat(4)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(5), CenterString(TextBox11.Text, CheckBoxesGetStat(5)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(6), CenterString(TextBox12.Text, CheckBoxesGetStat(6)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(7), CenterString(TextBox19.Text, CheckBoxesGetStat(7)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(8), CenterString(TextBox18.Text, CheckBoxesGetStat(8)))


    ' A non-zero return is turned into readable text by ErrorHnd for the status label.
    RetVal = SerPort.Command_Request("H/" & str, Reply)
    If RetVal = 0 Then
      StatusLbl.Text = "OK"
    Else
      StatusLbl.Text = "Error :" & ErrorHnd(RetVal)
    End If
  End Sub

  ''' <summary>
  ''' Builds and sends the same "H/" command as SetHeader; on an ECR, CenterString already switches
  ''' to the 16 and 32 column widths.
  ''' </summary>
  Private Sub SetHeaderECR()
    Dim RetVal As Integer
    Dim str As String = ""


    str += String.Format("{0}/{1}/", CheckBoxesGetStat(1), CenterString(TextBox7.Text, CheckBoxesGetStat(1)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(2), CenterString(TextBox8.Text, CheckBoxesGetStat(2)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(3), CenterString(TextBox9.Text, CheckBoxesGetStat(3)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(4), CenterString(TextBox10.Text, CheckBoxesGetStat(4)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(5), CenterString(TextBox11.Text, CheckBoxesGetStat(5)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(6), CenterString(TextBox12.Text, CheckBoxesGetStat(6)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(7), CenterString(TextBox19.Text, CheckBoxesGetStat(7)))
    str += String.Format("{0}/{1}/", CheckBoxesGetStat(8), CenterString(TextBox18.Text, CheckBoxesGetStat(8)))


    RetVal = SerPort.Command_Request("H/" & str, Reply)
    If RetVal = 0 Then
      StatusLbl.Text = "OK"
    Else
      StatusLbl.Text = "Error :" & ErrorHnd(RetVal)
    End If
  End Sub
  ''' <summary>
  ''' The status text is set before the serial exchange, which blocks until the reply arrives.
  ''' </summary>
  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    StatusLbl.Text = "Προγραμματισμός τίτλου. Παρακαλώ περιμένετε.."

    If ECRType = True Then
      SetHeaderECR()
    Else
      SetHeader()
    End If
  End Sub
#End Region


  ''' <summary>
  ''' Closes the form first, then the serial port once Close has returned.
  ''' </summary>
  Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    Me.Close()
    SerPort.ClosePort()
  End Sub
End Class
