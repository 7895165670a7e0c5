' Feeds the stand-in for adicticidu.dll from a file of frames named by CIDU_DEVICE, as the
' README does, and reads the API polling demo's Form1 back.
Public Class APIPollingDemoTests
    Dim Form As New API_Polling_Demo.Form1

    <Fact>
    Public Sub PollsTheLinesUntilTheWindowCloses()
        Dim Frames As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(Frames, "SS2F0042XSS11111XSS12XSS21222XSS22XSS241X")
        Environment.SetEnvironmentVariable("CIDU_DEVICE", Frames)
        Form.Show()
        Assert.True(WaitFor(Function() Form.ListView1.Items.Count = 2 AndAlso Form.ListView1.Items(1).SubItems(3).Text = "Yes"))
        Assert.Equal("裝置序號：0042", Form.Label1.Text)
        Assert.Equal({"1", "111", "On", ""}, Row(Form.ListView1, 0))
        Assert.Equal({"2", "222", "On", "Yes"}, Row(Form.ListView1, 1))

        IO.File.AppendAllText(Frames, "SS13XSS240X")
        Assert.True(WaitFor(Function() Form.ListView1.Items(1).SubItems(3).Text = ""))
        Assert.Equal({"1", "", "", ""}, Row(Form.ListView1, 0))
        Assert.Equal({"2", "", "On", ""}, Row(Form.ListView1, 1))

        Form.Close()
        ' Closing the window stopped the device already.
        Assert.False(API_Polling_Demo.CIDU_StopDevice())
    End Sub

    <Fact>
    Public Sub ShowsAnErrorWhenTheDeviceCannotStart()
        Environment.SetEnvironmentVariable("CIDU_DEVICE", "no such device")
        Answer("")
        Form.Show()
        Assert.Equal(0, Unanswered())
        Assert.Equal(0, Form.ListView1.Items.Count)
        Form.Close()
    End Sub
End Class
