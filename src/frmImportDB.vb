''' <summary>
''' Declares frmImportDB with an empty body, adding no fields, methods or event handlers.
''' </summary>
Public Class frmImportDB

End Class
