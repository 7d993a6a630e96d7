Public Class FMreport

    Private Sub FMreport_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' My.Forms keeps one instance between openings, so the report that Form1 has just written,
        ' named after Form1.SerialNo, is read again each time the dialog is shown.
        If Visible Then TextBox1.Text = IO.File.ReadAllText(String.Format("{0}\FMreports\{1}.txt", Application.StartupPath, Form1.SerialNo), System.Text.Encoding.Default)
    End Sub

End Class
