' Temp_Service accepts a message string; its empty body performs no action.
Namespace My
Public Class Global_Service

    Sub New()
    End Sub

    Public Shared Sub Temp_Service(ByVal Msg_SMS As String)
    End Sub
End Class
End Namespace
