''' <summary>
''' Starts the caller-ID device when the form loads and shows its serial number. It then adds one
''' row per line, with three blank cells for the number, ring and pickup state, and enables the
''' timer whose ticks poll every line into those cells. Rows exist before the timer is enabled, so
''' Tick's indexes stay in range. If the device fails to start, Load returns without enabling the
''' timer. Closing the form stops the device.
''' </summary>
Public Class Form1
    Dim LineCount As Integer


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "裝置序號："
        '啟動來電裝置
        If Not CIDU_StartDevice() Then
            MsgBox("無法開啟來電裝置 !!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Label1.Text = "裝置序號：" & CIDU_GetDeviceSerialNo(0)
        '取得線路數
        LineCount = CIDU_GetLineCount()
        '初始化顯示
        ListView1.Items.Clear()
        ' Row text counts from 1 while the library's line IDs count from 0.
        For i As Integer = 1 To LineCount
            ListView1.Items.Add(i)
            ListView1.Items(i - 1).SubItems.Add("")
            ListView1.Items(i - 1).SubItems.Add("")
            ListView1.Items(i - 1).SubItems.Add("")
        Next
        Timer1.Enabled = True
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Line IDs of the library start at 0, so row i holds line i + 1.
        For i As Integer = 0 To LineCount - 1
            '電話號碼
            ListView1.Items(i).SubItems(1).Text = CIDU_GetCallerID(i)
            '響鈴 On
            ListView1.Items(i).SubItems(2).Text = IIf(CIDU_IsRing(i), "On", "")
            '摘機(Yes/No)
            ListView1.Items(i).SubItems(3).Text = IIf(CIDU_IsPickup(i), "Yes", "")
        Next
    End Sub


    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        CIDU_StopDevice()
    End Sub
End Class
