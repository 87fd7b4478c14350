''' <summary>
''' Checks the exact bytes each print button sends to a FakePrinter. Most tests go through Printed,
''' which opens over TCP, clicks the button, closes with Button10 and then reads everything
''' received. Because All waits until the program closes the connection, the expected arrays must
''' match the whole stream, with nothing extra before or after it.
''' </summary>
Public Class PrintTests
    ''' <summary>
    ''' The connection is closed before the bytes are read, so the result is the complete output of
    ''' one button.
    ''' </summary>
    Private Shared Function Printed(button As String) As Byte()
        Using printer As New FakePrinter(), ui As New Driver()
            ui.OpenTcp("127.0.0.1")
            ui.Click(button)
            ui.Click("Button10")
            Return printer.All()
        End Using
    End Function

    <Fact>
    Public Sub Sample_prints_the_slip()
        Using ui As New Driver()
            ' With no connection open, the button reports "Failure" in a message box instead of
            ' printing.
            Assert.Equal("Failure", ui.ClickForMessage("SAMPLE"))
        End Using
        Using printer As New FakePrinter(), ui As New Driver()
            ui.OpenTcp("127.0.0.1")
            ' ClickForMessage closes the message box from a timer so that the click can return.
            Assert.Equal("Send36Byte", ui.ClickForMessage("SAMPLE"))
            ui.Click("Button10")
            Dim slip = Text.Encoding.GetEncoding(28591).GetString(printer.All())
            Assert.StartsWith(Text.Encoding.GetEncoding(28591).GetString(Seq(&H1B, &H20, 0, Plain(vbLf & vbLf & vbLf), &H1B, &H21, &H38, "   SALES SLIP" & vbLf)), slip)
            ' InRange requires the AMOUNT line to start at or after APPROVAL NO. and at or before
            ' SIGNATURE:, which pins their order in the slip.
            Assert.InRange(slip.IndexOf("AMOUNT                   500.00$" & vbLf), slip.IndexOf("APPROVAL NO.           987654321"), slip.IndexOf("SIGNATURE:"))
        End Using
    End Sub

    <Fact>
    Public Sub Bar_2d_sends_every_block_in_order()
        Dim data = "WWW.WOOSIM.COM"
        ' Each block prints its label as plain text, then the type number, its command and two
        ' closing bytes. The six types go out in the order 0, 3, 4, 1, 2, 5.
        Dim block = Function(type As Integer, label As String, command As Byte()) Seq(Plain(label & vbLf), &H1D, &H5A, type, command, &HC, &HA)
        Dim errorLevel = Seq(&H1D, &H77, 2)
        ' All three PDF417 variants share this command, and each one carries the error-level
        ' prefix.
        Dim pdf = Seq(errorLevel, &H1B, 90, 1, 0, 3, 14, 0, data)
        Assert.Equal(Seq(&H1B, 64,
                         block(0, "PDF417", pdf), block(3, "Micro PDF417", pdf), block(4, "Truncated PDF417", pdf),
                         block(1, "DATAMAREIX", Seq(&H1B, &H5A, 0, 0, 3, 14, 0, data)),
                         block(2, "QR-CODE", Seq(&H1B, &H5A, 0, 77, 3, 14, 0, data)),
                         block(5, "MAXICODE", Seq(&H1B, &H5A, 4, 77, 3, 14, 0, data))),
                     Printed("Button8"))
    End Sub

    <Fact>
    Public Sub Gs1_databar_sends_types_0_to_6()
        Dim expected As New List(Of Byte)(Seq(&H1B, 64, &H1D, &H68, &H50, Plain(" " & vbLf)))
        Dim inputs = {"0001234567890", "0001234567890", "0001234567890", "0001234567890", "0001234567890",
                      "[01]90012345678908[3103]012233", "[01]90012345678908[3103]012233[15]991231"}
        For type = 0 To 6
            ' Types after the first are separated by two blank lines, and the loop adds one more
            ' pair after type 6.
            If type > 0 Then expected.AddRange(Plain(" " & vbLf & vbLf))
            expected.AddRange(Seq(Plain("GS1 Databar Type : " & type & vbLf), Plain("Input data : " & inputs(type) & vbLf),
                                  &H1D, &H31, type, 2, inputs(type), 0, &HC))
        Next
        expected.AddRange(Plain(" " & vbLf & vbLf))
        Assert.Equal(expected.ToArray(), Printed("Button5"))
    End Sub

    <Fact>
    Public Sub Bitmap_sends_the_page_with_the_raster()
        ' 10 by 2 dots, palette white then black, rows bottom-up and padded to 4 bytes; the pad
        ' bits of the top row are set and must not print.
        IO.File.WriteAllBytes("woosim.bmp", Seq("BM", 70, 0, 0, 0, 0, 0, 0, 0, 62, 0, 0, 0, 40, 0, 0, 0, 10, 0, 0, 0, 2, 0, 0, 0, 1, 0, 1, 0,
                                               New Byte(23) {}, 255, 255, 255, 0, 0, 0, 0, 0, &HC, 0, 0, 0, &HC0, &HFF, 0, 0))
        ' The page setup is identical with or without the bitmap file.
        Dim page = Seq(&H1B, 64, &H1B, &H4C, &H1B, &H57, 0, 0, 0, 0, &H80, 1, &HA7, 0, &H18)
        ' The top row goes first: &HC0 &HFF is masked to &HC0 &HC0 because only 10 of its 16 bits
        ' are dots. The bottom row follows as &HC 0.
        Assert.Equal(Seq(page, &H1B, &H24, 0, 0, &H1D, &H24, 0, 0, &H1D, &H76, &H30, 0, 2, 0, 2, 0, &HC0, &HC0, &HC, 0, &HC), Printed("BITMAP"))
        IO.File.Delete("woosim.bmp")
        ' With the file deleted, only the page setup and the closing byte are sent.
        Assert.Equal(Seq(page, &HC), Printed("BITMAP"))
    End Sub

    <Fact>
    Public Sub Bar_1d_sends_nine_codes()
        Dim codes = {"12345678901", "0123456789012", "12345678901", "12345678", "123456789", "1234567892", "1234567892", "1234567892", "1234567892"}
        Dim expected As New List(Of Byte)
        For i = 0 To 8
            ' Every code repeats the full page setup. The selector is &H41 + i, so code 0 uses
            ' &H41 and code 8 uses &H49, and the length comes before the data, for example 11 for
            ' "12345678901".
            expected.AddRange(Seq(&H1B, &H4C, &H1B, &H57, 0, 0, 0, 0, &H80, 1, 200, 0, &H1B, &H24, 0, 0,
                                  &H1D, &H77, 2, &H1D, &H68, 100, &H1D, &H48, 2, &H1D, &H6B, &H41 + i, codes(i).Length, codes(i), &HC))
        Next
        Assert.Equal(expected.ToArray(), Printed("Button7"))
    End Sub

    <Fact>
    Public Sub Track_2_3_sends_its_command()
        Assert.Equal(Seq(&H1B, &H4D, &H45), Printed("Button3"))
    End Sub
End Class
