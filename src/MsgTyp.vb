''' <summary>
''' Chooses the colour and weight MsgList.Print gives a line.
''' </summary>
Public Enum MsgTyp
    Standard
    Alarm
    Ende
End Enum
