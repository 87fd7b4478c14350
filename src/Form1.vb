' Drives a receipt printer through the native WoosimPrinter.dll from one Windows Forms window,
' where each button handler builds text, raw command bytes or barcode requests and passes them to
' the library. A connection is opened first, over TCP/IP or a COM port chosen from combo boxes
' that are filled at load, and ClosePrinter runs before every open. Most print handlers follow one
' order: reset or configure with ControlCommand, queue content with SaveSpool, BarcodeSaveSpool or
' BmpSaveSpool, then call PrintSpool(True) once at the end. A window message registered under a
' fixed name is caught in WndProc, whose WParam selects status text for TextBox1 or, for DATA,
' text for TextBox2.
Imports System.Runtime.InteropServices
Imports System.Text
Public Class Form1

    ''' <summary>
    ''' The id is fetched once per form instance when fields initialise, before Load runs.
    ''' RegisterWindowMessage returns the same id to every caller that passes the same string, and
    ''' WndProc compares each incoming message number against it.
    ''' </summary>
    Dim WM_RECEIVE_MSG As Integer = RegisterWindowMessage("WOOSIM_PRT_OK")
    ''' <summary>
    ''' ACK, NACK, DATA, EOT, ETX and MSR_FAIL are the WParam codes that WndProc maps to status
    ''' text.
    ''' </summary>
    Private Const ACK = 6
    Private Const NACK = 21
    Private Const ENQ = 5
    Private Const DATA = 68
    Private Const STATUS_REQUEST = 81
    Private Const STATUS_ANSWER = 83
    Private Const EOT = 4
    Private Const ETX = 3
    Private Const CAN = 24
    Private Const MSR_FAIL = 77

    ''' <summary>
    ''' SUCCESS is the value OPEN_Click matches for both InitPrinter and InitWlanPrinter. OPEN_Click
    ''' matches the negative results as the literals -1 to -5 with its own messages, so these names
    ''' do not feed that text.
    ''' </summary>
    Private Const SUCCESS = 1
    Private Const SOCKET_ERROR = -1
    Private Const CONNECT_FAIL = -2
    Private Const ALREADY_CONNECTED = -3

    Private Const NOT_OPEN_THE_PORT = -11
    Private Const BUFFER_OVERFLOW = -12
    Private Const OPERATOR_ERROR = -13

    ''' <summary>
    ''' Barcode type codes passed as the first argument of BarcodeSaveSpool; Button7_Click sends
    ''' each of the nine once.
    ''' </summary>
    Public Const UPCA As Integer = &H41
    Public Const UPCE As Integer = &H42
    Public Const EAN13 As Integer = &H43
    Public Const EAN8 As Integer = &H44
    Public Const CODE39 As Integer = &H45
    Public Const ITF As Integer = &H46
    Public Const CODABAR As Integer = &H47
    Public Const CODE93 As Integer = &H48
    Public Const CODE128 As Integer = &H49

    ''' <summary>
    ''' Print widths handed to BarcodeSaveSpool as iPrtWidth; only _2INCH is passed anywhere in this
    ''' class.
    ''' </summary>
    Private Const _2INCH = 384
    Private Const _3INCH = 576
    Private Const _4INCH = 832

    ''' <summary>
    ''' Declared with the default ANSI marshaling, so the runtime resolves the A-suffixed export of
    ''' user32.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="RegisterWindowMessage")>
    Private Shared Function RegisterWindowMessage(ByVal lpString As String) As UInt32
    End Function

    ''' <summary>
    ''' Entry points of the native printer library. Strings go out under default ANSI marshaling and
    ''' Boolean parameters as 4-byte values, so these declarations must keep matching the native
    ''' signatures exactly.
    ''' </summary>
    <DllImport("WoosimPrinter.dll", EntryPoint:="InitPrinter")>
    Public Shared Function InitPrinter(ByVal sPortName As String, ByVal BaudRate As Integer, ByVal Protocol As Boolean) As Integer
    End Function
    <DllImport("WoosimPrinter.dll", EntryPoint:="ControlCommand")>
    Public Shared Function ControlCommand(ByVal Cmd() As Byte, ByVal Length As Integer) As Integer
    End Function
    <DllImport("WoosimPrinter.dll", EntryPoint:="SaveSpool")>
    Public Shared Function SaveSpool(ByVal strData As String, ByVal FontValue As Integer, ByVal Emphasis As Boolean) As Integer
    End Function
    <DllImport("WoosimPrinter.dll", EntryPoint:="PrintSpool")>
    Public Shared Function PrintSpool(ByVal Delete_Spool As Boolean) As Integer
    End Function
    <DllImport("WoosimPrinter.dll", EntryPoint:="CardRead")>
    Public Shared Sub CardRead(ByVal Track2 As Boolean)
    End Sub
    <DllImport("WoosimPrinter.dll", EntryPoint:="CardCancel")>
    Public Shared Sub CardCancel()
    End Sub
    <DllImport("WoosimPrinter.dll", EntryPoint:="ClosePrinter")>
    Public Shared Function ClosePrinter() As Boolean
    End Function
    <DllImport("WoosimPrinter.dll", EntryPoint:="BmpSaveSpool")>
    Public Shared Function BmpSaveSpool(ByVal sBmpFilePath As String, ByVal iXPosition As Integer, ByVal iYPosition As Integer) As Integer
    End Function
    ''' <summary>
    ''' Unlike InitPrinter, whose Protocol is Boolean, bProtocol here is declared Integer.
    ''' </summary>
    <DllImport("WoosimPrinter.DLL", EntryPoint:="InitWlanPrinter")>
    Public Shared Function InitWlanPrinter(ByVal sIP_ADDR As String, ByVal iPortNum As Integer, ByVal nTimeout As Integer, ByVal bProtocol As Integer) As Integer
    End Function
    <DllImport("WoosimPrinter.DLL", EntryPoint:="BarcodeSaveSpool")>
    Public Shared Function BarcodeSaveSpool(ByVal ucBarcodeType As Integer, ByVal ucBarWidth As Integer, ByVal ucBarHeight As Integer, ByVal HRI_On As Boolean, ByVal BarcodeData As String, ByVal iPrtWidth As Integer, ByVal iPrtHeight As Integer, ByVal iXPos As Integer) As Integer
    End Function

    ''' <summary>
    ''' Fills the three connection combo boxes; nothing here selects an item, so each SelectedIndex
    ''' stays -1 until the user picks one.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim i As Integer
        ' Item index i-1 holds COMi, and OPEN_Click's Select Case relies on that order: index 2 is
        ' COM3 and becomes "COM3:".
        For i = 1 To 10
            m_cboCtrlSetPort.Items.Add("COM" & i)
        Next
        ' The order must match the SPEED mapping in OPEN_Click, running from index 0 at 9600 to
        ' index 4 at 115200.
        m_cboCtrlBaud.Items.Add("9600 BPS")
        m_cboCtrlBaud.Items.Add("19200 BPS")
        m_cboCtrlBaud.Items.Add("38400 BPS")
        m_cboCtrlBaud.Items.Add("57600 BPS")
        m_cboCtrlBaud.Items.Add("115200 BPS")
        '校验方式
        m_cboCtrlProtocol.Items.Add("USE")
        ' Together with "USE" added just above, index 0 becomes RTS_CTS True and index 1 becomes
        ' False in OPEN_Click.
        m_cboCtrlProtocol.Items.Add("NOT USE")

    End Sub


    '开打端
    Private Sub OPEN_Click(sender As Object, e As EventArgs) Handles OPEN.Click
        ' Opens TCP/IP when chkTcpip is checked, and otherwise the serial port, baud rate and flow
        ' setting from the combo boxes; both branches write their result text to TextBox1.
        Dim SPEED As Integer, RTS_CTS As Boolean
        Dim RESULT As Integer, Resultstr As String = ""
        Dim PORT As String = ""
        Dim ConState As Boolean
        Dim wlanResult As Integer
        ' ClosePrinter runs first on every click and its result is ignored, so each open below
        ' always follows a close attempt.
        ClosePrinter()
        If chkTcpip.Checked = True Then
            Dim sIP_ADDR As String
            Dim iPortNum As Integer
            sIP_ADDR = textIPaddress.Text
            ' The network port is fixed at 1470 and the timeout at 3000; only the address comes
            ' from the form.
            iPortNum = 1470
            wlanResult = InitWlanPrinter(sIP_ADDR, iPortNum, 3000, ConState)
            ' There is no Case Else, so a code other than 1 or -1 to -5 leaves Resultstr empty,
            ' which clears TextBox1.
            Select Case wlanResult
                Case SUCCESS
                    Resultstr = "Success"
                Case -1
                    Resultstr = "Already opened"
                Case -2
                    Resultstr = "Unable to open the port"
                Case -3
                    Resultstr = "Unable to configure the serial port"
                Case -4
                    Resultstr = "Unable to set the timeout parameters"
                Case -5
                    Resultstr = "No response from printer"
            End Select
            TextBox1.Text = Resultstr
        Else
            ' With no port chosen, SelectedIndex is -1, nothing matches and PORT stays empty.
            ' SPEED likewise stays 0 and RTS_CTS stays False, and these values are still passed to
            ' InitPrinter.
            Select Case m_cboCtrlSetPort.SelectedIndex
                Case 0
                    PORT = "COM1:"
                Case 1
                    PORT = "COM2:"
                Case 2
                    PORT = "COM3:"
                Case 3
                    PORT = "COM4:"
                Case 4
                    PORT = "COM5:"
                Case 5
                    PORT = "COM6:"
                Case 6
                    PORT = "COM7:"
                Case 7
                    PORT = "COM8:"
                Case 8
                    PORT = "COM9:"
                Case 9
                    PORT = "COM10:"
            End Select

            Select Case m_cboCtrlBaud.SelectedIndex
                Case 0
                    SPEED = 9600
                Case 1
                    SPEED = 19200
                Case 2
                    SPEED = 38400
                Case 3
                    SPEED = 57600
                Case 4
                    SPEED = 115200
            End Select
            Select Case m_cboCtrlProtocol.SelectedIndex
                Case 0
                    RTS_CTS = True
                Case 1
                    RTS_CTS = False
            End Select
            ' For example, port index 0, baud index 4 and protocol index 0 give
            ' InitPrinter("COM1:", 115200, True).
            RESULT = InitPrinter(PORT, SPEED, RTS_CTS)
            ' Same result mapping as the network branch, again without a Case Else.
            Select Case RESULT
                Case SUCCESS
                    Resultstr = "Success"
                Case -1
                    Resultstr = "Already opened"
                Case -2
                    Resultstr = "Unable to open the port"
                Case -3
                    Resultstr = "Unable to configure the serial port"
                Case -4
                    Resultstr = "Unable to set the timeout parameters"
                Case -5
                    Resultstr = "No response from printer"
            End Select
            TextBox1.Text = Resultstr
        End If
    End Sub


    '关闭端
    Private Sub CLOSE_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim Resultstr As String = ""
        ' The Boolean result of ClosePrinter alone decides the message; OPEN_Click also calls it,
        ' at its start.
        If ClosePrinter() = True Then
            Resultstr = "Close success"
        Else
            Resultstr = "Close failure"
        End If
        TextBox1.Text = Resultstr
    End Sub


    '基本
    Private Sub SAMPLE_Click(sender As Object, e As EventArgs) Handles SAMPLE.Click
        ' Builds a demo sales slip: one 3-byte command, then SaveSpool calls that queue lines in
        ' the order they should print, then PrintSpool(True) to send them.
        Dim iSpool As Integer
        ' CallCommand(2) declares three elements, indices 0 to 2, and all of them are sent by the
        ' length of 3 below.
        Dim CallCommand(2) As Byte
        CallCommand(0) = &H1B
        CallCommand(1) = &H20
        CallCommand(2) = &H0
        ControlCommand(CallCommand, 3)
        '发出保存打印数据命令
        '发送给类型：保存打印数据的命令到端口。
        '返回值：保存数据的大小
        iSpool = SaveSpool(ControlChars.Lf & ControlChars.Lf & ControlChars.Lf, 0, False)
        ' FontValue &H1 Or &H2 evaluates to 3, with Emphasis True, for the title. Later lines pass
        ' 0, or &H1 for the card heading, and only the merchant line also sets Emphasis True.
        iSpool = SaveSpool("   SALES SLIP" & ControlChars.Lf, &H1 Or &H2, True)
        ' Most lines are padded to 32 characters before the line feed, so labels and values line
        ' up at both edges. For example, "MERCHANT NAME" (13 characters) plus 6 spaces plus
        ' "Harbor Coffee" (13 characters) makes 32.
        iSpool = SaveSpool("--------------------------------" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("MERCHANT NAME      Harbor Coffee" & ControlChars.Lf, &H0, True)
        iSpool = SaveSpool("MASTER                JOHN SMITH" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("ADDRESS" & ControlChars.Lf & " #100, Sample Tower 12," & ControlChars.Lf & "  Example-dong, Sample-gu, City" & ControlChars.Lf & "  Sampleland" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("HELP DESK       (+00-0)5555-0100" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("--------------------------------" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("         SAMPLE CARD" & ControlChars.Lf, &H1, False)
        iSpool = SaveSpool("--------------------------------" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("CARD NO.             123-456-789" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("EXPIRY                2012/12/10" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("--------------------------------" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("DATE                  2008/05/15" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("TRANS CLASS             [Credit]" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("TERMINAL ID.           123456789" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("APPROVAL NO.           987654321" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("AMOUNT                   500.00$" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("--------------------------------" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("SIGNATURE:" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("--------------------------------" & ControlChars.Lf, &H0, False)
        '发送数据出去
        If PrintSpool(True) > 0 Then
            ' The figure shown is iSpool as left by the last SaveSpool above. A PrintSpool result
            ' of 0 or less takes the Failure branch.
            MessageBox.Show("Send" & iSpool.ToString & "Byte")
        Else
            MessageBox.Show("Failure")
        End If
    End Sub


    '画笔BMP图片
    Private Sub BITMAP_Click(sender As Object, e As EventArgs) Handles BITMAP.Click
        ' Each New Byte(n) array has n+1 elements, and the length passed to ControlCommand decides
        ' how many are sent. Init has 3 elements but only 2 go out, and ITEM has 11 with 10 sent
        ' (indices 0 to 9).
        Dim Init() As Byte = New Byte(2) {}
        Dim CUT() As Byte = New Byte(1) {}
        Dim ENTER As Byte() = New Byte(1) {}
        Dim ITEM() As Byte = New Byte(10) {}
        Dim SetPage() As Byte = New Byte(2) {}
        '复位打印机
        Init(0) = &H1B
        Init(1) = 64
        ControlCommand(Init, 2)
        ' SetPage follows the reset directly, and both are sent before the page area is set and
        ' the bitmap is queued.
        SetPage(0) = &H1B
        SetPage(1) = &H4C
        ControlCommand(SetPage, 2)
        '设定页区域
        ITEM(0) = &H1B
        ITEM(1) = &H57
        ITEM(2) = 0
        ITEM(3) = 0
        ITEM(4) = 0
        ITEM(5) = 0
        ITEM(6) = &H80
        ITEM(7) = &H1
        ITEM(8) = &HA7
        ITEM(9) = &H0
        ControlCommand(ITEM, 10)
        '选择所要的位图前取消打印  1 Byte
        CUT(0) = &H18
        ' A single byte is sent here, before BmpSaveSpool queues the bitmap.
        ControlCommand(CUT, 1)
        '保存位图打印数据到指定位置
        BmpSaveSpool("\woosim.bmp", 0, 0)
        '打印命令,最后一定要有
        ENTER(0) = &HC
        ControlCommand(ENTER, 1)
        PrintSpool(True)
    End Sub


    '2磁道
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' CardRead returns nothing, so this handler shows no result. TextBox1 and TextBox2 change
        ' only in OPEN_Click, CLOSE_Click and WndProc.
        CardRead(False)
    End Sub


    '3磁道
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The same call with True as the Track2 argument; the comment above labels this button
        ' track 3.
        CardRead(True)
    End Sub


    '2/3磁道
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Four elements are allocated, but only indices 0 to 2 are set and sent. PrintSpool(True)
        ' then sends whatever is already spooled, which may be nothing.
        Dim CallCommand() As Byte = New Byte(3) {}
        CallCommand(0) = &H1B
        CallCommand(1) = &H4D
        CallCommand(2) = &H45
        ControlCommand(CallCommand, 3)
        PrintSpool(True)
    End Sub


    '取消
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Takes no arguments and returns nothing, so no status is shown from this handler.
        CardCancel()
    End Sub


    '退出
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Me.Close()
    End Sub


    '一位条码
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        '一位条码,HRI字符不存储:该功能没有
        BarcodeSaveSpool(UPCA, 2, 100, True, "12345678901", _2INCH, 200, 0)
        ' All nine calls share bar width 2, height 100, HRI on, width _2INCH (384), height 200 and
        ' x position 0; only the type and data differ. Return values are not checked, so every
        ' call runs regardless of the others.
        BarcodeSaveSpool(UPCE, 2, 100, True, "0123456789012", _2INCH, 200, 0)
        BarcodeSaveSpool(EAN13, 2, 100, True, "12345678901", _2INCH, 200, 0)
        BarcodeSaveSpool(EAN8, 2, 100, True, "12345678", _2INCH, 200, 0)
        BarcodeSaveSpool(CODE39, 2, 100, True, "123456789", _2INCH, 200, 0)
        BarcodeSaveSpool(ITF, 2, 100, True, "1234567892", _2INCH, 200, 0)
        BarcodeSaveSpool(CODABAR, 2, 100, True, "1234567892", _2INCH, 200, 0)
        BarcodeSaveSpool(CODE93, 2, 100, True, "1234567892", _2INCH, 200, 0)
        BarcodeSaveSpool(CODE128, 2, 100, True, "1234567892", _2INCH, 200, 0)

        ' Nothing from the nine calls above is sent until this single PrintSpool.
        PrintSpool(True)
    End Sub


    '二维条码
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' Prints six 2D symbols in turn. Each one gets a spooled caption, a 3-byte symbology
        ' select, a 3-byte error-correction setting (for the three PDF417 variants only), a
        ' 21-byte command, then CUT and ENTER. The printer reset at the start is the only one in
        ' this method.
        Dim iSpool As Integer
        ' The Byte(21) arrays hold 22 elements, of which 21 are sent; SETBARCODE3 and the type
        ' arrays hold 4 elements, of which 3 are sent.
        Dim CMD1() As Byte = New Byte(2) {}, SETBARCODE1() As Byte = New Byte(21) {}, SETBARCODE2() As Byte = New Byte(21) {}, SETBARCODE3() As Byte = New Byte(3) {}
        Dim commandSetBarcodetype1() As Byte = New Byte(3) {}, commandSetBarcodetype2() As Byte = New Byte(3) {}, commandSetBarcodetype() As Byte = New Byte(3) {}, CUT() As Byte = New Byte(1) {}, ENTER() As Byte = New Byte(1) {}
        '复位打印机
        CMD1(0) = &H1B
        CMD1(1) = 64
        ControlCommand(CMD1, 2)

        'cut
        CUT(0) = &HC
        ' CUT holds &HC despite its name, while ENTER below holds &HA; both are sent after each
        ' symbol.
        iSpool = SaveSpool("PDF417" & ControlChars.Lf, &H0, False)
        'pdf417
        commandSetBarcodetype1(0) = &H1D
        commandSetBarcodetype1(1) = &H5A
        ' The third byte pairs with the spooled captions: PDF417 0, Micro PDF417 3, Truncated
        ' PDF417 4, DATAMAREIX 1, QR-CODE 2, MAXICODE 5.
        commandSetBarcodetype1(2) = &H0
        ControlCommand(commandSetBarcodetype1, 3)
        'set error correction
        SETBARCODE3(0) = &H1D
        SETBARCODE3(1) = &H77
        ' This error-correction value of 2 is resent unchanged for the Micro and Truncated
        ' variants.
        SETBARCODE3(2) = 2
        ControlCommand(SETBARCODE3, 3)
        'A command;Set  2D Bar Code
        SETBARCODE1(0) = &H1B
        ' Bytes 4 to 20 are identical in every 21-byte command in this method; only bytes 2 and 3
        ' differ between symbologies.
        SETBARCODE1(1) = 90
        SETBARCODE1(2) = &H1
        SETBARCODE1(3) = &H0
        SETBARCODE1(4) = &H3
        SETBARCODE1(5) = &HE
        SETBARCODE1(6) = &H0
        SETBARCODE1(7) = 87
        SETBARCODE1(8) = 87
        SETBARCODE1(9) = 87
        SETBARCODE1(10) = 46
        SETBARCODE1(11) = 87
        SETBARCODE1(12) = 79
        SETBARCODE1(13) = 79
        SETBARCODE1(14) = 83
        SETBARCODE1(15) = 73
        SETBARCODE1(16) = 77
        SETBARCODE1(17) = 46
        SETBARCODE1(18) = 67
        SETBARCODE1(19) = 79
        SETBARCODE1(20) = 77
        ControlCommand(SETBARCODE1, 21)
        ControlCommand(CUT, 1)

        ENTER(0) = &HA
        ControlCommand(ENTER, 1)
        'PDF417
        iSpool = SaveSpool("Micro PDF417" & ControlChars.Lf, &H0, False)
        'pdf417
        commandSetBarcodetype2(0) = &H1D
        commandSetBarcodetype2(1) = &H5A
        commandSetBarcodetype2(2) = &H3
        ControlCommand(commandSetBarcodetype2, 3)
        'set error correction
        ControlCommand(SETBARCODE3, 3)
        'A command;Set  2D Bar Code
        ControlCommand(SETBARCODE1, 21)
        ' SETBARCODE3 and SETBARCODE1 were resent just above exactly as set for PDF417, so editing
        ' them there changes all three PDF417 variants.
        ControlCommand(CUT, 1)
        ControlCommand(ENTER, 1)
        'PDF417
        iSpool = SaveSpool("Truncated PDF417" & ControlChars.Lf, &H0, False)
        'pdf417
        commandSetBarcodetype(0) = &H1D
        commandSetBarcodetype(1) = &H5A
        commandSetBarcodetype(2) = &H4
        ControlCommand(commandSetBarcodetype, 3)
        'set error correction
        ControlCommand(SETBARCODE3, 3)
        'A command;Set  2D Bar Code
        ControlCommand(SETBARCODE1, 21)
        ControlCommand(CUT, 1)
        ControlCommand(ENTER, 1)
        'DATAMAREIX
        iSpool = SaveSpool("DATAMAREIX" & ControlChars.Lf, &H0, False)
        'DATAMAREIX
        commandSetBarcodetype2(0) = &H1D
        commandSetBarcodetype2(1) = &H5A
        commandSetBarcodetype2(2) = &H1
        ControlCommand(commandSetBarcodetype2, 3)

        'A command;Set  2D Bar Code
        SETBARCODE2(0) = &H1B
        SETBARCODE2(1) = &H5A
        SETBARCODE2(2) = &H0
        SETBARCODE2(3) = &H0
        SETBARCODE2(4) = &H3
        SETBARCODE2(5) = &HE
        SETBARCODE2(6) = &H0
        SETBARCODE2(7) = 87
        SETBARCODE2(8) = 87
        SETBARCODE2(9) = 87
        SETBARCODE2(10) = 46
        SETBARCODE2(11) = 87
        SETBARCODE2(12) = 79
        SETBARCODE2(13) = 79
        SETBARCODE2(14) = 83
        SETBARCODE2(15) = 73
        SETBARCODE2(16) = 77
        SETBARCODE2(17) = 46
        SETBARCODE2(18) = 67
        SETBARCODE2(19) = 79
        SETBARCODE2(20) = 77
        ControlCommand(SETBARCODE2, 21)
        ControlCommand(CUT, 1)
        ControlCommand(ENTER, 1)


        iSpool = SaveSpool("QR-CODE" & ControlChars.Lf, &H0, False)
        'qr-code
        commandSetBarcodetype(0) = &H1D
        commandSetBarcodetype(1) = &H5A
        commandSetBarcodetype(2) = &H2
        ControlCommand(commandSetBarcodetype, 3)

        ' SETBARCODE1 is rewritten in place for QR-CODE; compared with the PDF417 values, only
        ' indices 2 and 3 change.
        SETBARCODE1(0) = &H1B
        SETBARCODE1(1) = &H5A
        SETBARCODE1(2) = &H0
        SETBARCODE1(3) = &H4D
        SETBARCODE1(4) = &H3
        SETBARCODE1(5) = &HE
        SETBARCODE1(6) = &H0
        SETBARCODE1(7) = 87
        SETBARCODE1(8) = 87
        SETBARCODE1(9) = 87
        SETBARCODE1(10) = 46
        SETBARCODE1(11) = 87
        SETBARCODE1(12) = 79
        SETBARCODE1(13) = 79
        SETBARCODE1(14) = 83
        SETBARCODE1(15) = 73
        SETBARCODE1(16) = 77
        SETBARCODE1(17) = 46
        SETBARCODE1(18) = 67
        SETBARCODE1(19) = 79
        SETBARCODE1(20) = 77
        ControlCommand(SETBARCODE1, 21)
        ControlCommand(CUT, 1)
        ControlCommand(ENTER, 1)

        iSpool = SaveSpool("MAXICODE" & ControlChars.Lf, &H0, False)
        'MAXICODE
        commandSetBarcodetype(0) = &H1D
        commandSetBarcodetype(1) = &H5A
        commandSetBarcodetype(2) = &H5

        ControlCommand(commandSetBarcodetype, 3)

        ' SETBARCODE2 is rewritten for MAXICODE and differs from the DATAMAREIX command only at
        ' indices 2 and 3.
        SETBARCODE2(0) = &H1B
        SETBARCODE2(1) = &H5A
        SETBARCODE2(2) = &H4
        SETBARCODE2(3) = &H4D
        SETBARCODE2(4) = &H3
        SETBARCODE2(5) = &HE
        SETBARCODE2(6) = &H0
        SETBARCODE2(7) = 87
        SETBARCODE2(8) = 87
        SETBARCODE2(9) = 87
        SETBARCODE2(10) = 46
        SETBARCODE2(11) = 87
        SETBARCODE2(12) = 79
        SETBARCODE2(13) = 79
        SETBARCODE2(14) = 83
        SETBARCODE2(15) = 73
        SETBARCODE2(16) = 77
        SETBARCODE2(17) = 46
        SETBARCODE2(18) = 67
        SETBARCODE2(19) = 79
        SETBARCODE2(20) = 77
        ControlCommand(SETBARCODE2, 21)
        ControlCommand(CUT, 1)
        ControlCommand(ENTER, 1)
        ' One PrintSpool sends everything spooled since the start of this method.
        PrintSpool(True)
    End Sub


    'GS1 Databar
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Prints seven GS1 DataBar samples, types 0 to 6. It sends a reset and a 3-byte model
        ' command, then for each type spools three caption lines, sends one ControlCommand
        ' carrying the type and data, and sends the single byte in RESETCOMMAND. One PrintSpool
        ' ends the method.
        Dim iSpool As Integer
        Dim CMD1() As Byte = New Byte(2) {}
        Dim GS1_Databar_1() As Byte = New Byte(3) {}
        ' Each Byte(18) array has 19 elements and 18 are sent, so the zero at index 17 is the last
        ' byte out and index 18 is never sent.
        Dim GS1_Databar_2() As Byte = New Byte(18) {}
        Dim GS1_Databar_3() As Byte = New Byte(18) {}
        Dim GS1_Databar_4() As Byte = New Byte(18) {}
        Dim GS1_Databar_5() As Byte = New Byte(18) {}
        Dim GS1_Databar_6() As Byte = New Byte(18) {}
        Dim RESETCOMMAND() As Byte = New Byte(1) {}
        '复位打印机
        CMD1(0) = &H1B
        CMD1(1) = 64
        ControlCommand(CMD1, 2)
        'GS1_Databar
        '复位MODEL
        GS1_Databar_1(0) = &H1D
        GS1_Databar_1(1) = &H68
        GS1_Databar_1(2) = &H50
        ControlCommand(GS1_Databar_1, 3)
        '条码开始之后要打印文字，必须加上回车。否则不会走纸。

        iSpool = SaveSpool(" " & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("GS1 Databar Type : 0" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("Input data : " & "0001234567890" & ControlChars.Lf, &H0, False)

        GS1_Databar_2(0) = &H1D
        GS1_Databar_2(1) = &H31
        ' Index 2 is the type number from the caption (0 here, rising to 6), and index 3 is 2 for
        ' every type. Indices 4 to 16 carry 13 data bytes, and index 17 is zero.
        GS1_Databar_2(2) = &H0
        GS1_Databar_2(3) = &H2
        GS1_Databar_2(4) = &H30
        GS1_Databar_2(5) = &H30
        GS1_Databar_2(6) = &H30
        GS1_Databar_2(7) = &H31
        GS1_Databar_2(8) = &H32
        GS1_Databar_2(9) = &H33
        GS1_Databar_2(10) = &H34
        GS1_Databar_2(11) = &H35
        GS1_Databar_2(12) = &H36
        GS1_Databar_2(13) = &H37
        GS1_Databar_2(14) = &H38
        GS1_Databar_2(15) = &H39
        GS1_Databar_2(16) = &H30
        GS1_Databar_2(17) = &H0
        ControlCommand(GS1_Databar_2, 18)
        ' RESETCOMMAND is filled once here and resent after every barcode; its second element is
        ' never set or sent.
        RESETCOMMAND(0) = &HC
        ControlCommand(RESETCOMMAND, 1)

        iSpool = SaveSpool(" " & ControlChars.Lf & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("GS1 Databar Type : 1" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("Input data : " & "0001234567890" & ControlChars.Lf, &H0, False)

        GS1_Databar_3(0) = &H1D
        GS1_Databar_3(1) = &H31
        GS1_Databar_3(2) = &H1
        GS1_Databar_3(3) = &H2
        GS1_Databar_3(4) = &H30
        GS1_Databar_3(5) = &H30
        GS1_Databar_3(6) = &H30
        GS1_Databar_3(7) = &H31
        GS1_Databar_3(8) = &H32
        GS1_Databar_3(9) = &H33
        GS1_Databar_3(10) = &H34
        GS1_Databar_3(11) = &H35
        GS1_Databar_3(12) = &H36
        GS1_Databar_3(13) = &H37
        GS1_Databar_3(14) = &H38
        GS1_Databar_3(15) = &H39
        GS1_Databar_3(16) = &H30
        GS1_Databar_3(17) = &H0
        ControlCommand(GS1_Databar_3, 18)
        ControlCommand(RESETCOMMAND, 1)
        iSpool = SaveSpool(" " & ControlChars.Lf & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("GS1 Databar Type : 2" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("Input data : " & "0001234567890" & ControlChars.Lf, &H0, False)

        GS1_Databar_4(0) = &H1D
        GS1_Databar_4(1) = &H31
        GS1_Databar_4(2) = &H2
        GS1_Databar_4(3) = &H2
        GS1_Databar_4(4) = &H30
        GS1_Databar_4(5) = &H30
        GS1_Databar_4(6) = &H30
        GS1_Databar_4(7) = &H31
        GS1_Databar_4(8) = &H32
        GS1_Databar_4(9) = &H33
        GS1_Databar_4(10) = &H34
        GS1_Databar_4(11) = &H35
        GS1_Databar_4(12) = &H36
        GS1_Databar_4(13) = &H37
        GS1_Databar_4(14) = &H38
        GS1_Databar_4(15) = &H39
        GS1_Databar_4(16) = &H30
        GS1_Databar_4(17) = &H0
        ControlCommand(GS1_Databar_4, 18)

        ControlCommand(RESETCOMMAND, 1)
        iSpool = SaveSpool(" " & ControlChars.Lf & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("GS1 Databar Type : 3" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("Input data : " & "0001234567890" & ControlChars.Lf, &H0, False)

        GS1_Databar_5(0) = &H1D
        GS1_Databar_5(1) = &H31
        GS1_Databar_5(2) = &H3
        GS1_Databar_5(3) = &H2
        GS1_Databar_5(4) = &H30
        GS1_Databar_5(5) = &H30
        GS1_Databar_5(6) = &H30
        GS1_Databar_5(7) = &H31
        GS1_Databar_5(8) = &H32
        GS1_Databar_5(9) = &H33
        GS1_Databar_5(10) = &H34
        GS1_Databar_5(11) = &H35
        GS1_Databar_5(12) = &H36
        GS1_Databar_5(13) = &H37
        GS1_Databar_5(14) = &H38
        GS1_Databar_5(15) = &H39
        GS1_Databar_5(16) = &H30
        GS1_Databar_5(17) = &H0
        ControlCommand(GS1_Databar_5, 18)

        ControlCommand(RESETCOMMAND, 1)
        iSpool = SaveSpool(" " & ControlChars.Lf & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("GS1 Databar Type : 4" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("Input data : " & "0001234567890" & ControlChars.Lf, &H0, False)

        GS1_Databar_6(0) = &H1D
        GS1_Databar_6(1) = &H31
        GS1_Databar_6(2) = &H4
        GS1_Databar_6(3) = &H2
        GS1_Databar_6(4) = &H30
        GS1_Databar_6(5) = &H30
        GS1_Databar_6(6) = &H30
        GS1_Databar_6(7) = &H31
        GS1_Databar_6(8) = &H32
        GS1_Databar_6(9) = &H33
        GS1_Databar_6(10) = &H34
        GS1_Databar_6(11) = &H35
        GS1_Databar_6(12) = &H36
        GS1_Databar_6(13) = &H37
        GS1_Databar_6(14) = &H38
        GS1_Databar_6(15) = &H39
        GS1_Databar_6(16) = &H30
        GS1_Databar_6(17) = &H0
        ControlCommand(GS1_Databar_6, 18)
        ControlCommand(RESETCOMMAND, 1)

        iSpool = SaveSpool(" " & ControlChars.Lf & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("GS1 Databar Type : 5" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("Input data : " & "[01]90012345678908[3103]012233" & ControlChars.Lf, &H0, False)

        ' Byte(35) gives 36 elements: 4 header bytes, 30 data bytes at indices 4 to 33 for the
        ' 30-character string in the comment, and a zero at 34. The length of 35 stops before
        ' index 35.
        Dim GS1_Databar_7(35) As Byte

        GS1_Databar_7(0) = &H1D
        GS1_Databar_7(1) = &H31
        GS1_Databar_7(2) = &H5
        GS1_Databar_7(3) = &H2
        ' [01]90012345678908[3103]012233
        GS1_Databar_7(4) = &H5B
        GS1_Databar_7(5) = &H30
        GS1_Databar_7(6) = &H31
        GS1_Databar_7(7) = &H5D
        GS1_Databar_7(8) = &H39
        GS1_Databar_7(9) = &H30
        GS1_Databar_7(10) = &H30
        GS1_Databar_7(11) = &H31
        GS1_Databar_7(12) = &H32
        GS1_Databar_7(13) = &H33
        GS1_Databar_7(14) = &H34
        GS1_Databar_7(15) = &H35
        GS1_Databar_7(16) = &H36
        GS1_Databar_7(17) = &H37
        GS1_Databar_7(18) = &H38
        GS1_Databar_7(19) = &H39
        GS1_Databar_7(20) = &H30
        GS1_Databar_7(21) = &H38
        GS1_Databar_7(22) = &H5B
        GS1_Databar_7(23) = &H33
        GS1_Databar_7(24) = &H31
        GS1_Databar_7(25) = &H30
        GS1_Databar_7(26) = &H33
        GS1_Databar_7(27) = &H5D
        GS1_Databar_7(28) = &H30
        GS1_Databar_7(29) = &H31
        GS1_Databar_7(30) = &H32
        GS1_Databar_7(31) = &H32
        GS1_Databar_7(32) = &H33
        GS1_Databar_7(33) = &H33
        GS1_Databar_7(34) = &H0
        ControlCommand(GS1_Databar_7, 35)
        ControlCommand(RESETCOMMAND, 1)

        iSpool = SaveSpool(" " & ControlChars.Lf & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("GS1 Databar Type : 6" & ControlChars.Lf, &H0, False)
        iSpool = SaveSpool("Input data : " & "[01]90012345678908[3103]012233[15]991231" & ControlChars.Lf, &H0, False)

        ' Byte(45) gives 46 elements: 4 header bytes, 40 data bytes at indices 4 to 43 for the
        ' 40-character string, and a zero at 44. Here 45 bytes are sent.
        Dim GS1_Databar_8(45) As Byte

        GS1_Databar_8(0) = &H1D
        GS1_Databar_8(1) = &H31
        GS1_Databar_8(2) = &H6
        GS1_Databar_8(3) = &H2
        ' [01]90012345678908[3103]012233[15]991231
        GS1_Databar_8(4) = &H5B
        GS1_Databar_8(5) = &H30
        GS1_Databar_8(6) = &H31
        GS1_Databar_8(7) = &H5D
        GS1_Databar_8(8) = &H39
        GS1_Databar_8(9) = &H30
        GS1_Databar_8(10) = &H30
        GS1_Databar_8(11) = &H31
        GS1_Databar_8(12) = &H32
        GS1_Databar_8(13) = &H33
        GS1_Databar_8(14) = &H34
        GS1_Databar_8(15) = &H35
        GS1_Databar_8(16) = &H36
        GS1_Databar_8(17) = &H37
        GS1_Databar_8(18) = &H38
        GS1_Databar_8(19) = &H39
        GS1_Databar_8(20) = &H30
        GS1_Databar_8(21) = &H38
        GS1_Databar_8(22) = &H5B
        GS1_Databar_8(23) = &H33
        GS1_Databar_8(24) = &H31
        GS1_Databar_8(25) = &H30
        GS1_Databar_8(26) = &H33
        GS1_Databar_8(27) = &H5D
        GS1_Databar_8(28) = &H30
        GS1_Databar_8(29) = &H31
        GS1_Databar_8(30) = &H32
        GS1_Databar_8(31) = &H32
        GS1_Databar_8(32) = &H33
        GS1_Databar_8(33) = &H33
        GS1_Databar_8(34) = &H5B
        GS1_Databar_8(35) = &H31
        GS1_Databar_8(36) = &H35
        GS1_Databar_8(37) = &H5D
        GS1_Databar_8(38) = &H39
        GS1_Databar_8(39) = &H39
        GS1_Databar_8(40) = &H31
        GS1_Databar_8(41) = &H32
        GS1_Databar_8(42) = &H33
        GS1_Databar_8(43) = &H31
        GS1_Databar_8(44) = &H0
        ControlCommand(GS1_Databar_8, 45)
        ControlCommand(RESETCOMMAND, 1)

        iSpool = SaveSpool(" " & ControlChars.Lf & ControlChars.Lf, &H0, False)

        Call PrintSpool(True)
    End Sub


    ''' <summary>
    ''' Every message to the form passes through here, and only the registered one is inspected.
    ''' MyBase.WndProc runs for all of them, including that one, so normal form handling continues.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As Message)
        If msg.Msg = WM_RECEIVE_MSG Then 'WOOSIM-USB受信メッセージ
            ' WParam picks the status; a code not listed leaves both text boxes unchanged.
            If msg.WParam = DATA Then
                TextBox1.Text = "DATA"
                Dim Data As String = Nothing
                ' LParam is read as a null-terminated UTF-16 string, re-encoded to UTF-16 bytes,
                ' and each byte becomes one character through Chr. For example, "AB" becomes bytes
                ' 41 00 42 00 and so four characters, with Chr(0) after each letter.
                Dim UstrData As String = Marshal.PtrToStringUni(msg.LParam)
                Dim DataByteArr As Byte() = Encoding.Unicode.GetBytes(UstrData)
                For i As Integer = 0 To DataByteArr.Length - 1
                    ' Data starts as Nothing, and VB string concatenation treats Nothing as empty,
                    ' so the first byte yields a one-character string.
                    Data += Chr(DataByteArr(i))
                Next
                TextBox2.Text = Data
            ElseIf msg.WParam = EOT Then
                TextBox1.Text = "EOT"
            ElseIf msg.WParam = ETX Then
                TextBox1.Text = "ETX"
            ElseIf msg.WParam = ACK Then
                TextBox1.Text = "ACK"
            ElseIf msg.WParam = NACK Then
                TextBox1.Text = "NACK"
            ElseIf msg.WParam = MSR_FAIL Then
                TextBox1.Text = "MSR_FAIL"
            End If
        End If
        MyBase.WndProc(msg)
    End Sub

End Class
