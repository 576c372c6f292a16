''' <summary>
''' Plain data holders with no behaviour: TKALINC carries its answers as a list of
''' TKALGRPACIKLAMATEK items, while TKALGRPACIKLAMA keeps one answer string with an integer
''' reference.
''' </summary>
Public Class TKALINC
    Public Property KALITEINCID() As Integer = 0
    Public Property KALGRUPREFNO() As Integer = 0
    Public Property KALGRUPACIKLAMA() As String = ""
    Public Property KALGRUPTIP() As String = ""
    ''' <summary>
    ''' This starts as Nothing, not an empty list, so callers must create the list before adding to
    ''' it and check for Nothing before looping over it.
    ''' </summary>
    Public Property CEVAPLAR() As List(Of TKALGRPACIKLAMATEK) = Nothing
End Class

Public Class TKALGRPACIKLAMATEK
    Public Property VERILECEKCEVAP() As String = ""
End Class

Public Class TKALGRPACIKLAMA
    Public Property KLTGRUPACIKID() As Integer = 0
    Public Property KALITEINCREFNO() As Integer = 0
    Public Property KALITECEVAP() As String = ""
End Class
