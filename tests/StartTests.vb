''' <summary>
''' Shows Form1 directly, without Driver, to check the controls and list contents it loads and that
''' Button6 closes the form.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Opens_fills_lists_and_exit_closes()
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Dim port = CType(form.Controls("m_cboCtrlSetPort"), ComboBox)
        Assert.Equal(22, form.Controls.Count)
        Assert.Equal(10, port.Items.Count)
        ' Ten ports, so the last item, index 9, is COM10.
        Assert.Equal("COM10", port.Items(9))
        Assert.Equal({"9600 BPS", "19200 BPS", "38400 BPS", "57600 BPS", "115200 BPS"}, CType(form.Controls("m_cboCtrlBaud"), ComboBox).Items.Cast(Of String)())
        Assert.Equal({"USE", "NOT USE"}, CType(form.Controls("m_cboCtrlProtocol"), ComboBox).Items.Cast(Of String)())
        CType(form.Controls("Button6"), Button).PerformClick()
        Application.DoEvents()
        ' Clicking Button6 has to dispose the form, not just hide it.
        Assert.True(form.IsDisposed)
    End Sub
End Class
