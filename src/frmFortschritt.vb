''' <summary>
''' Its body is empty, so it declares no members here.
''' </summary>
Public Class frmFortschritt

End Class
