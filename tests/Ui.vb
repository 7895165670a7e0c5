' Drives the programs' windows from a test: pumps their messages and answers their dialogs.
Module Ui
    Dim Answers As New Queue(Of String)
    Dim WithEvents Clock As New Timer With {.Interval = 100}

    ' Pumps messages until Done returns True or five seconds pass, and returns Done.
    Function WaitFor(ByVal Done As Func(Of Boolean)) As Boolean
        Dim Deadline As Date = Now.AddSeconds(5)
        Do Until Done() OrElse Now > Deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return Done()
    End Function

    ' Answers the next dialogs (InputBox, MsgBox) in turn with OK, typing each text into the
    ' dialog's text box where it has one.
    Sub Answer(ByVal ParamArray Texts() As String)
        Answers = New Queue(Of String)(Texts)
        Clock.Start()
    End Sub

    Function Unanswered() As Integer
        Return Answers.Count
    End Function

    Function Row(ByVal List As ListView, ByVal Index As Integer) As String()
        Return List.Items(Index).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(Item) Item.Text).ToArray()
    End Function

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Dialog.Modal AndAlso Answers.Count > 0 Then
                Dim Text As String = Answers.Dequeue()
                For Each Box As TextBox In Dialog.Controls.OfType(Of TextBox)()
                    Box.Text = Text
                Next
                Dialog.DialogResult = DialogResult.OK
            End If
        Next
    End Sub
End Module
