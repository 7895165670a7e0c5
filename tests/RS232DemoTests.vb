' Plays the device for the RS232 demo's Form1 through a socat pseudo-terminal pair, as the
' README does: the form opens COM3 in the working folder, the test writes frames into device.
Public Class RS232DemoTests
    Implements IDisposable

    ''' <summary>
    ''' Links two pseudo-terminals as COM3 and device in the test's folder, and runs until Dispose
    ''' kills it.
    ''' </summary>
    Dim Socat As Process
    Dim Device As IO.FileStream
    Dim Form As New RS232_Demo.Form1

    Public Sub New()
        Environment.CurrentDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Socat = Process.Start("socat", "pty,raw,echo=0,link=COM3 pty,raw,echo=0,link=device")
        ' socat creates the links after it starts, so the device end can only be opened once both
        ' exist.
        WaitFor(Function() IO.File.Exists("COM3") AndAlso IO.File.Exists("device"))
        Device = New IO.FileStream("device", IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite)
    End Sub

    ' Starts Form1 as the program does, answering its InputBox with port 3.
    Private Sub Start()
        ' Queued before Show so the Ui clock can close the InputBox as soon as it appears, and an
        ' empty queue afterwards proves the dialog was answered.
        Answer("3")
        Form.Show()
        Assert.Equal(0, Unanswered())
    End Sub

    Private Sub Send(ByVal Frames As String)
        Dim Bytes As Byte() = Text.Encoding.ASCII.GetBytes(Frames)
        Device.Write(Bytes, 0, Bytes.Length)
        ' Flushing pushes the frames into the pseudo-terminal at once, so the form's reader sees
        ' them without delay.
        Device.Flush()
    End Sub

    ' Starts Form1 and identifies a device with two lines.
    Private Sub StartWithTwoLines()
        Start()
        ' As IdentifiesTheDeviceAndItsLines shows, this frame yields serial 0001 and two rows.
        Send("SS2F0001X")
        Assert.True(WaitFor(Function() Form.ListView1.Items.Count = 2))
    End Sub

    <Fact>
    Public Sub OpensThePortAndQueriesTheDevice()
        ' Listens on the device end before the form starts, so the query it writes on opening is
        ' not missed; reading stops at the first X.
        Dim Query = Task.Run(Function()
                                 Using Reader As New IO.StreamReader(New IO.FileStream("device", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
                                     Dim Received As String = ""
                                     Do Until Received.EndsWith("X")
                                         Received &= ChrW(Reader.Read())
                                     Loop
                                     Return Received
                                 End Using
                             End Function)
        Start()
        Assert.True(Query.Wait(5000))
        Assert.Equal("TT00X", Query.Result)
    End Sub

    <Fact>
    Public Sub ShowsAnErrorForAnAnswerThatIsNotANumberOrAPortThatCannotOpen()
        ' "abc" is not a number, so the form shows an error answered by the empty text and never
        ' sets PortName.
        Answer("abc", "")
        Form.Show()
        Assert.Equal(0, Unanswered())
        Assert.Null(Form.SerialPort1.PortName)

        Dim Other As New RS232_Demo.Form1
        ' Port 7 has no link in the folder, so opening fails even though PortName was already set
        ' to COM7.
        Answer("7", "")
        Other.Show()
        Assert.Equal(0, Unanswered())
        Assert.Equal("COM7", Other.SerialPort1.PortName)
        Other.Dispose()
    End Sub

    <Fact>
    Public Sub IdentifiesTheDeviceAndItsLines()
        Start()
        ' Frames for a line without a row, before the F frame or beyond its count, are dropped.
        Send("SS11123XSS2F0001XSS31456XSS21789X")
        Assert.True(WaitFor(Function() Form.ListView1.Items.Count = 2 AndAlso Form.ListView1.Items(1).SubItems(1).Text = "789"))
        Assert.Equal("裝置序號：0001", Form.Label1.Text)
        Assert.Equal({"1", "", "", ""}, Row(Form.ListView1, 0))
        Assert.Equal({"2", "789", "", ""}, Row(Form.ListView1, 1))
    End Sub

    <Fact>
    Public Sub ShowsTheCallerNumberAndAppendsDigits()
        StartWithTwoLines()
        Send("SS210987X")
        Assert.True(WaitFor(Function() Form.ListView1.Items(1).SubItems(1).Text = "0987"))
        Send("SS2565X")
        Assert.True(WaitFor(Function() Form.ListView1.Items(1).SubItems(1).Text = "098765"))
        Assert.Equal("", Form.ListView1.Items(0).SubItems(1).Text)
    End Sub

    <Fact>
    Public Sub RingOffClearsAnUnansweredNumberAndHangUpClearsAnAnsweredOne()
        StartWithTwoLines()
        Send("SS11111XSS12XSS21222XSS22XSS241X")
        Assert.True(WaitFor(Function() Form.ListView1.Items(1).SubItems(3).Text = "Yes"))
        Assert.Equal({"1", "111", "On", ""}, Row(Form.ListView1, 0))
        Assert.Equal({"2", "222", "On", "Yes"}, Row(Form.ListView1, 1))

        Send("SS13XSS23X")
        Assert.True(WaitFor(Function() Form.ListView1.Items(1).SubItems(2).Text = ""))
        Assert.Equal({"1", "", "", ""}, Row(Form.ListView1, 0))
        Assert.Equal({"2", "222", "", "Yes"}, Row(Form.ListView1, 1))

        Send("SS240X")
        Assert.True(WaitFor(Function() Form.ListView1.Items(1).SubItems(3).Text = ""))
        Assert.Equal({"2", "", "", ""}, Row(Form.ListView1, 1))
    End Sub

    <Fact>
    Public Sub JoinsAFrameSplitOverTwoReadsAndDropsBytesBeforeIt()
        StartWithTwoLines()
        Send("noiseSS1105")
        ' Pumps messages for the full five seconds, so the first half is read on its own before
        ' the rest is sent.
        WaitFor(Function() False)
        Send("55X")
        Assert.True(WaitFor(Function() Form.ListView1.Items(0).SubItems(1).Text = "0555"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Socat is stopped first, then the device end and the form are disposed.
        Socat.Kill()
        Socat.WaitForExit()
        Device.Dispose()
        Form.Dispose()
    End Sub
End Class
