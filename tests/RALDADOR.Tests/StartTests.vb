Imports System.IO

Public Class StartTests

    <Fact>
    Public Sub StartListsPortsAndMakesReportFolders()
        ' Opening the form lists this device's port among the choices, preselects 115200 baud and
        ' creates the Zreports and FMreports folders under the startup path.
        Using device As New Device(), form As Form1 = Open(device.Port)
            Assert.Contains(device.Port, form.PortCMB.Items.Cast(Of String))
            Assert.Equal("115200", form.BaudCMB.Text)
            Assert.True(Directory.Exists(Path.Combine(Application.StartupPath, "Zreports")))
            Assert.True(Directory.Exists(Path.Combine(Application.StartupPath, "FMreports")))
        End Using
    End Sub

End Class
