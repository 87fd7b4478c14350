Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

' One window and one printer port: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives the real Form1 as a user would: shown, its controls found by name, clicked.</summary>
Friend Class Driver
    Implements IDisposable
    Public ReadOnly Form As New Form1()

    Public Sub New()
        Form.Show()
        Pump()
    End Sub

    Public Function Ctl(Of T As Control)(name As String) As T
        Return CType(Form.Controls(name), T)
    End Function

    Public ReadOnly Property Text1 As String
        Get
            Return Ctl(Of TextBox)("TextBox1").Text
        End Get
    End Property

    Public Sub Click(name As String)
        Ctl(Of Button)(name).PerformClick()
        Pump()
    End Sub

    Public Sub OpenTcp(address As String)
        Ctl(Of CheckBox)("chkTcpip").Checked = True
        Ctl(Of TextBox)("textIPaddress").Text = address
        Click("OPEN")
    End Sub

    ''' <summary>Clicks a button that shows a message box, closes the box and returns its text.</summary>
    Public Function ClickForMessage(name As String) As String
        Dim message As String = Nothing
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms
                    If box.GetType().Name = "MessageBoxForm" Then
                        message = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                        timer.Stop()
                        box.Close()
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Click(name)
        timer.Dispose()
        Return message
    End Function

    ''' <summary>Runs the form's messages, until the condition holds or five seconds have passed.</summary>
    Public Shared Sub Pump(Optional condition As Func(Of Boolean) = Nothing)
        Dim deadline = DateTime.Now.AddSeconds(5)
        Do
            Application.DoEvents()
            If condition Is Nothing OrElse condition() OrElse DateTime.Now > deadline Then Exit Do
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form1.ClosePrinter()
        Form.Dispose()
    End Sub
End Class

''' <summary>A printer on 127.0.0.1:1470 that keeps the bytes it receives and can answer.</summary>
Friend Class FakePrinter
    Implements IDisposable
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 1470)
    Private ReadOnly received As New MemoryStream()
    Private client As TcpClient
    Private reader As Threading.Thread

    Public Sub New()
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        reader = New Threading.Thread(
            Sub()
                Try
                    client = listener.AcceptTcpClient()
                    Dim buffer(4095) As Byte, n As Integer
                    Do
                        n = client.GetStream().Read(buffer, 0, buffer.Length)
                        SyncLock received
                            received.Write(buffer, 0, n)
                        End SyncLock
                    Loop While n > 0
                Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
                End Try
            End Sub) With {.IsBackground = True}
        reader.Start()
    End Sub

    Public Function Bytes() As Byte()
        SyncLock received
            Return received.ToArray()
        End SyncLock
    End Function

    ''' <summary>The bytes received until the program closed the connection.</summary>
    Public Function All() As Byte()
        reader.Join(5000)
        Return Bytes()
    End Function

    Public Sub Answer(ParamArray answer() As Byte)
        Driver.Pump(Function() client IsNot Nothing)
        client.GetStream().Write(answer, 0, answer.Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        client?.Close()
        listener.Stop()
    End Sub
End Class

Friend Module Expect
    ''' <summary>Bytes from text (one byte a character), numbers (one byte each) and byte arrays, in order.</summary>
    Public Function Seq(ParamArray parts() As Object) As Byte()
        Dim out As New List(Of Byte)
        For Each part In parts
            If TypeOf part Is String Then
                out.AddRange(Text.Encoding.GetEncoding(28591).GetBytes(CStr(part)))
            ElseIf TypeOf part Is Byte() Then
                out.AddRange(CType(part, Byte()))
            Else
                out.Add(CByte(part))
            End If
        Next
        Return out.ToArray()
    End Function

    ''' <summary>What SaveSpool(text, 0, False) spools: the plain print mode, then the text.</summary>
    Public Function Plain(text As String) As Byte()
        Return Seq(&H1B, &H21, 0, text)
    End Function
End Module
