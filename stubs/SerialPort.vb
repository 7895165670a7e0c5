' Stand-in for System.IO.Ports.SerialPort, built into the RS232 demo when not on Windows.
' Mono's SerialPort throws NotImplementedException on ReceivedBytesThreshold and cannot open a
' pseudo-terminal, and there is no serial hardware here. This one opens PortName as a file in the
' working folder (COM3 is ./COM3), e.g. one end of a socat pseudo-terminal pair, and raises
' DataReceived from a background reader whenever bytes arrive. Only the members Form1 uses.
Namespace Global.System.IO.Ports
    Public Class SerialPort
        Inherits System.ComponentModel.Component

        Public Property PortName As String
        Public Property BaudRate As Integer
        Public Property Parity As Parity
        Public Property DataBits As Integer
        Public Property StopBits As StopBits
        Public Property ReceivedBytesThreshold As Integer
        Public Event DataReceived As SerialDataReceivedEventHandler

        Dim Reader, Writer As System.IO.FileStream
        Dim Received As String = ""

        Public Sub New(ByVal Container As System.ComponentModel.IContainer)
            Container.Add(Me)
        End Sub

        Public Sub Open()
            Reader = New System.IO.FileStream(PortName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
            Writer = New System.IO.FileStream(PortName, System.IO.FileMode.Open, System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite)
            Dim ReadThread As New System.Threading.Thread(AddressOf ReadLoop)
            ReadThread.IsBackground = True
            ReadThread.Start()
        End Sub

        Public Sub Write(ByVal Text As String)
            Dim Bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Text)
            Writer.Write(Bytes, 0, Bytes.Length)
            Writer.Flush()
        End Sub

        Public Function ReadExisting() As String
            SyncLock Me
                ReadExisting = Received
                Received = ""
            End SyncLock
        End Function

        Private Sub ReadLoop()
            Dim Buffer(1023) As Byte, Count As Integer
            Do
                Try
                    Count = Reader.Read(Buffer, 0, Buffer.Length)
                Catch ex As System.IO.IOException
                    ' The device's end was closed: nothing more can arrive.
                    Exit Sub
                End Try
                If Count = 0 Then
                    ' End of a plain file: wait for more to be appended.
                    System.Threading.Thread.Sleep(50)
                Else
                    SyncLock Me
                        Received &= System.Text.Encoding.ASCII.GetString(Buffer, 0, Count)
                    End SyncLock
                    RaiseEvent DataReceived(Me, Nothing)
                End If
            Loop
        End Sub
    End Class
End Namespace
