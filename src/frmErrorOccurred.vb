''' <summary>
''' A form class whose body declares no members or handlers.
''' </summary>
Public Class frmErrorOccurred

End Class
