''' <summary>
''' One decision of a meeting. KARARILG holds its linked codes, and TOPKARILG the same codes joined
''' as "A,B" by KararGetir.
''' </summary>
Public Class TOPKARAR
    Public Property TOPKARID As Integer = 0
    Public Property TOPKARTOPID As Integer = 0
    Public Property TOPKARGOREVID As Integer = 0
    Public Property TOPKARKONU As String = ""
    Public Property TOPKARBASTAR As DateTime = "01.01.1900"
    Public Property TOPKARBITTAR As DateTime = "01.01.1900"
    Public Property KARARILG As New List(Of TOPKARARILG)
    Public Property TOPKARILG As String = ""
End Class

''' <summary>
''' One code linked to a decision.
''' </summary>
Public Class TOPKARARILG
    Public Property KARILGKOD As String = ""
    Public Property KARTOPID As Integer = 0
End Class
