''' <summary>
''' A meeting place, matched to TOPLANTI.TOPYERI by TOPYERID.
''' </summary>
Public Class TTOPTANYER
    Public Property TOPYERID As Integer = 0
End Class
