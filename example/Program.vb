Imports System.Windows.Forms
Imports CymeDor

''' <summary>
''' Starts the library: a form with a docked MsgList that prints the program folder and the
''' order path from peldavel.xml.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Dim log As New MsgList With {.Dock = DockStyle.Fill}
        Dim frm As New Form With {.Text = "CymeDor", .Width = 640, .Height = 240}
        frm.Controls.Add(log)
        AddHandler frm.Shown,
            Sub()
                log.Print("Programmordner: " & Tools.PATH_Program_PeldaVel())
                Dim pfad As String = Tools.GetAuftragspfad()
                If pfad = "" Then
                    log.Print("peldavel.xml nennt keinen Pfad_Auftrag", MsgTyp.Alarm)
                Else
                    log.Print("Auftragspfad: " & pfad)
                End If
                log.Print("Fertig", MsgTyp.Ende)
            End Sub
        Application.Run(frm)
    End Sub
End Module
