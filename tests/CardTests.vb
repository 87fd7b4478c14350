''' <summary>
''' Checks how Form1 reads cards and handles replies, using a FakePrinter on the loopback port. Each
''' test opens the connection over TCP, clicks buttons, then pumps messages until the fake printer
''' has the bytes or the form's text has changed.
''' </summary>
Public Class CardTests
    <Fact>
    Public Sub Card_read_shows_the_track_data()
        Using printer As New FakePrinter(), ui As New Driver()
            ui.OpenTcp("127.0.0.1")
            ui.Click("Button1")
            ui.Click("Button2")
            ' The bytes arrive on the fake printer's reader thread, so this waits until both
            ' three-byte commands, six bytes in all, are in.
            Driver.Pump(Function() printer.Bytes().Length >= 6)
            Assert.Equal(Seq(&H1B, &H4D, AscW("B"c), &H1B, &H4D, AscW("C"c)), printer.Bytes())
            printer.Answer(Seq(";1234567890123456=99011200000000?"))
            Driver.Pump(Function() ui.Text1 = "DATA")
            Assert.Equal("DATA", ui.Text1)
            Assert.Equal(";1234567890123456=99011200000000?", ui.Ctl(Of TextBox)("TextBox2").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Printer_answer_shows_its_name()
        Using printer As New FakePrinter(), ui As New Driver()
            ui.OpenTcp("127.0.0.1")
            printer.Answer(21)
            Driver.Pump(Function() ui.Text1 = "NACK")
            Assert.Equal("NACK", ui.Text1)
        End Using
    End Sub

    <Fact>
    Public Sub Cancel_sends_can()
        Using printer As New FakePrinter(), ui As New Driver()
            ui.OpenTcp("127.0.0.1")
            ui.Click("Button4")
            ui.Click("Button10")
            ' All returns only after Button10 closes the connection, so this proves &H18 is the
            ' only byte sent before the close.
            Assert.Equal(Seq(&H18), printer.All())
        End Using
    End Sub
End Class
