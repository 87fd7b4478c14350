Imports System.Diagnostics
Imports System.IO

Public Class ConnectionTests
    <Fact>
    Public Sub Open_over_tcpip()
        Using ui As New Driver()
            ' Nothing is listening on port 1470 yet, so this open has to fail.
            ui.OpenTcp("127.0.0.1")
            Assert.Equal("Unable to open the port", ui.Text1)
            Using printer As New FakePrinter()
                ' An empty address fails even though a listener is now running.
                ui.OpenTcp("")
                Assert.Equal("Unable to open the port", ui.Text1)
                ui.OpenTcp("127.0.0.1")
                Assert.Equal("Success", ui.Text1)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Open_serial()
        ' socat creates a pseudo-terminal linked as COM1 in the working directory. COM2 is an
        ' ordinary file, so it can be opened but not configured as a serial port.
        File.Delete("COM1")
        File.WriteAllText("COM2", "")
        Dim pty = Process.Start("socat", "-u PTY,link=COM1,raw,echo=0 OPEN:/dev/null")
        Try
            ' socat creates the link asynchronously, so this waits until it exists.
            Driver.Pump(Function() File.Exists("COM1"))
            Using ui As New Driver()
                ui.Click("OPEN")
                ' This fails because nothing has been chosen in the combo boxes yet.
                Assert.Equal("Unable to open the port", ui.Text1)
                ui.Ctl(Of ComboBox)("m_cboCtrlBaud").SelectedIndex = 0
                ui.Ctl(Of ComboBox)("m_cboCtrlProtocol").SelectedIndex = 0
                ' The port list holds COM1 to COM10, so index 1 selects the plain file COM2.
                ui.Ctl(Of ComboBox)("m_cboCtrlSetPort").SelectedIndex = 1
                ui.Click("OPEN")
                Assert.Equal("Unable to configure the serial port", ui.Text1)
                ui.Ctl(Of ComboBox)("m_cboCtrlSetPort").SelectedIndex = 0
                ui.Click("OPEN")
                Assert.Equal("Success", ui.Text1)
                ' USE turns RTS/CTS flow control on; the speed is the chosen one
                Dim stty = Process.Start(New ProcessStartInfo("stty", "-F COM1 -a") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Dim settings = stty.StandardOutput.ReadToEnd()
                ' Baud index 0 is "9600 BPS", so stty must report 9600.
                Assert.Contains("speed 9600 baud", settings)
                Assert.Contains(" crtscts", settings)
            End Using
        Finally
            ' This runs even if an assert fails, so the pseudo-terminal process and the COM2 file
            ' never outlive the test.
            pty.Kill()
            File.Delete("COM2")
        End Try
    End Sub

    <Fact>
    Public Sub Close_once_open()
        Using printer As New FakePrinter(), ui As New Driver()
            ui.OpenTcp("127.0.0.1")
            ui.Click("Button10")
            Assert.Equal("Close success", ui.Text1)
            ' A second close on an already closed port reports failure.
            ui.Click("Button10")
            Assert.Equal("Close failure", ui.Text1)
        End Using
    End Sub
End Class
