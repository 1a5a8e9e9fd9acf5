''' <summary>
''' Checks that MsgList.Print writes one line per message, prefixed by the long time string and two
''' spaces, in black, bold red or bold blue at 10 points according to the message type.
''' </summary>
Public Class MsgListTests
    <Fact>
    Public Sub PrintWritesTimedLinesInTheirStyle()
        Dim m As New MsgList()
        Dim vor As String = Date.Now.ToLongTimeString()
        m.Print("Eins")
        m.Print("Zwei", MsgTyp.Alarm)
        m.Print("Drei", MsgTyp.Ende)
        Dim nach As String = Date.Now.ToLongTimeString()
        Dim erwartet = {"Eins", Color.Black, False, "Zwei", Color.Red, True, "Drei", Color.Blue, True}
        For i As Integer = 0 To 2
            Dim txt As String = erwartet(3 * i)
            ' Times taken before and after printing let the test pass even if a second ticks over
            ' in between.
            Assert.Contains(m.Lines(i), {vor & ":  " & txt, nach & ":  " & txt})
            m.Select(m.Text.IndexOf(txt), txt.Length)
            Assert.Equal(erwartet(3 * i + 1).ToArgb(), m.SelectionColor.ToArgb())
            Assert.Equal(erwartet(3 * i + 2), m.SelectionFont.Bold)
            Assert.Equal(10.0F, m.SelectionFont.Size)
        Next
    End Sub
End Class
