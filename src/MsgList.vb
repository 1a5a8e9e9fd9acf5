Public Class MsgList
    Inherits RichTextBox

    Public Sub Print(txt As String, Optional typ As MsgTyp = MsgTyp.Standard)

        With Me
            ' Set at the end of the text before AppendText, so the new line takes this style and a
            ' selection of the user keeps its own; other typ values keep the current one.
            .Select(.TextLength, 0)
            Select Case typ
                Case MsgTyp.Standard
                    .SelectionColor = Color.Black
                    .SelectionFont = New Drawing.Font("Arial", 10, FontStyle.Regular)
                Case MsgTyp.Alarm
                    .SelectionColor = Color.Red
                    .SelectionFont = New Drawing.Font("Arial", 10, FontStyle.Bold)
                Case MsgTyp.Ende
                    .SelectionColor = Color.Blue
                    .SelectionFont = New Drawing.Font("Arial", 10, FontStyle.Bold)
            End Select

            .AppendText(Date.Now.ToLongTimeString() & ":  " & txt & vbCrLf)
            .ScrollToCaret()
        End With

        ' Repaints the log while long work blocks the UI thread.
        Application.DoEvents()

    End Sub

End Class
