''' <summary>
''' Reads text frames from a device on a serial port and shows each line's number, ring and pickup
''' state in ListView1. On load the user types a COM port number; the port is opened at 9600 baud, 8
''' data bits, no parity, one stop bit, and "TT00X" is sent. Each DataReceived event appends the raw
''' text to CommData and calls UpdateUI, which moves to the UI thread and parses frames that start
''' with "SS" and end with "X". An "F" frame sets the line count and rebuilds the rows that later
''' frames update, and a trailing partial frame waits in CommData for more data.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Receive buffer shared by the event handler and UpdateUI; it holds text not yet parsed.
    ''' </summary>
    Dim CommData As String
    ''' <summary>
    ''' Set by the "F" frame; it equals the number of rows built.
    ''' </summary>
    Dim LineCount As Integer


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ComPort As String

        Label1.Text = "裝置序號："
        '詢問來電裝置使用哪一個 COM PORT
        ComPort = InputBox("請輸入來電裝置所使用的 COM PORT" & vbCr & vbCr & vbCr & "例如：COM3 請輸入 3")
        ' Non-numeric input shows an error and leaves the port closed.
        If IsNumeric(ComPort) Then
            SerialPort1.PortName = "COM" & ComPort
            SerialPort1.BaudRate = 9600
            SerialPort1.Parity = IO.Ports.Parity.None
            SerialPort1.DataBits = 8
            SerialPort1.StopBits = IO.Ports.StopBits.One
            SerialPort1.ReceivedBytesThreshold = 1

            ' Makes a failed Open set Err instead of throwing, so the next line can report it.
            On Error Resume Next
            SerialPort1.Open()
            If Err.Number > 0 Then
                MsgBox("無法開啟 COM" & ComPort & " !!", MsgBoxStyle.Critical)
                Exit Sub
            Else
                SerialPort1.Write("TT00X")
            End If
        Else
            MsgBox("輸入錯誤!!", MsgBoxStyle.Critical)
            Exit Sub
        End If
      
    End Sub


    Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        ' ReadExisting can return only part of a frame, so text is appended rather than parsed at
        ' once.
        CommData = CommData & SerialPort1.ReadExisting
        Call UpdateUI()
    End Sub

    Private Delegate Sub UpdateUICallback() 'Used to call the Callback
    Private Sub UpdateUI()
        ' The handler runs off the UI thread, so Invoke calls UpdateUI again on the UI thread
        ' before any control is touched.
        If Me.InvokeRequired Then
            Dim MyUpdate As New UpdateUICallback(AddressOf UpdateUI)
            Invoke(MyUpdate)
        Else
            While InStr(CommData, "SS") > 0
                ' Drops any text before the first "SS".
                CommData = Mid(CommData, InStr(CommData, "SS"))

                ' With no "X" yet, the loop exits and the partial frame stays buffered.
                If InStr(CommData, "X") > 0 Then
                    Dim CCommData, PickupState As String
                    Dim Line As Integer

                    ' Given "SS2F0012X", CCommData becomes "SS2F0012": the count is 2, the type is
                    ' "F" and the serial is "0012".
                    CCommData = Microsoft.VisualBasic.Left(CommData, InStr(CommData, "X") - 1)
                    CommData = Mid(CommData, InStr(CommData, "X") + 1)
                    ' A line frame for a line without a row (before the "F" frame, or beyond its
                    ' count) is dropped.
                    Line = Val(Mid(CCommData, 3, 1))
                    ' Val of one character gives 0 to 9, so at most nine lines can be addressed.
                    If Mid(CCommData, 4, 1) <> "F" And (Line < 1 Or Line > ListView1.Items.Count) Then Continue While

                    Select Case Mid(CCommData, 4, 1)
                        Case "F"
                            '取得線路數
                            LineCount = Val(Mid(CCommData, 3, 1))
                            '初始化顯示
                            CCommData = Mid(CCommData, 5)
                            Label1.Text = "裝置序號：" & CCommData
                            ListView1.Items.Clear()
                            ' Columns hold the line number, phone number, ring state and pickup
                            ' state.
                            For i As Integer = 1 To LineCount
                                ListView1.Items.Add(i)
                                ListView1.Items(i - 1).SubItems.Add("")
                                ListView1.Items(i - 1).SubItems.Add("")
                                ListView1.Items(i - 1).SubItems.Add("")
                            Next
                        Case "1"
                            '電話號碼
                            CCommData = Mid(CCommData, 5)
                            ListView1.Items(Line - 1).SubItems(1).Text = CCommData

                        Case "2"
                            '響鈴 On
                            ListView1.Items(Line - 1).SubItems(2).Text = "On"
                        Case "3"
                            '響鈴 Off
                            ListView1.Items(Line - 1).SubItems(2).Text = ""
                            '如果沒有摘機，就清除電話號碼
                            If ListView1.Items(Line - 1).SubItems(3).Text = "" Then ListView1.Items(Line - 1).SubItems(1).Text = ""
                        ' Pickup "0" clears the number, and pickup "1" keeps it.
                        Case "4"
                            '摘機(Yes/No)
                            PickupState = Mid(CCommData, 5, 1)
                            Select Case PickupState
                                Case "0"
                                    ListView1.Items(Line - 1).SubItems(3).Text = ""
                                    ListView1.Items(Line - 1).SubItems(1).Text = ""
                                Case "1"
                                    ListView1.Items(Line - 1).SubItems(3).Text = "Yes"
                            End Select
                        Case "5"
                            '電話號碼
                            CCommData = Mid(CCommData, 5)
                            ' Unlike type "1", this appends to the shown number rather than
                            ' replacing it.
                            ListView1.Items(Line - 1).SubItems(1).Text &= CCommData
                    End Select
                Else
                    Exit Sub
                End If
            End While
        End If
    End Sub 'End UpdatUI

   
End Class
