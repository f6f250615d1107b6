' Shows modal message boxes that prefix every message with the same fixed label, each method
' picking an icon style and some a fixed title. All methods but falta2 are Shared, so they are
' called on the class itself, and no state is kept between calls.
Namespace My
Class Global_MsgBox

    Public Shared Sub green(ByVal Msg As String)
        MsgBox("PP LORNETRO:" & Msg, MsgBoxStyle.Information)
    End Sub

    Public Shared Sub red(ByVal Msg As String)
        MsgBox("PP LORNETRO:" & Msg, MsgBoxStyle.Critical)
    End Sub
    Public Shared Sub orgerange(ByVal Msg As String)
        MsgBox("PP LORNETRO:" & Msg, MsgBoxStyle.Exclamation)
    End Sub
    Public Shared Sub yellow(ByVal Msg As String)
        MsgBox("PP LORNETRO:" & Msg, MsgBoxStyle.Question)
    End Sub

    Public Shared Sub Warning(ByVal Msg As String)
        MsgBox("PP LORNETRO:" & Msg, MsgBoxStyle.Exclamation, "เตือน")
    End Sub
    Public Shared Sub information(ByVal Msg As String)
        MsgBox("PP LORNETRO:" & Msg, MsgBoxStyle.Information, "บรรยาย")
    End Sub

    Public Shared Sub Question(ByVal Msg As String)
        MsgBox("PP LORNETRO:" & Msg, MsgBoxStyle.Question, "ถาม")
    End Sub

    Public Shared Sub falta1(ByVal Msg As String)
        ' MsgBoxSetForeground sets no icon, so this box shows none but is brought to the front.
        MsgBox("PP LORNETRO:" & Msg, MsgBoxStyle.MsgBoxSetForeground, "ผิดพลาดมาก")
    End Sub

    Sub falta2(ByVal Msg As String)
        MsgBox(" PP LORNETRO:ระบบไม่ทำงาน", MsgBoxStyle.MsgBoxSetForeground, " เตือน")
    End Sub

End Class
End Namespace
