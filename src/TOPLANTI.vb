''' <summary>
''' Holds one TOPLANTI record. Each DateTime property starts from the string "01.01.1900", which VB
''' converts when the object is created, while strings and integers start empty or 0. TOPLANTIILG
''' and TTOPTANYER get no initial value, so they are Nothing until a caller assigns them.
''' </summary>
Public Class TOPLANTI
    Public Property TOPID As Integer = 0
    Public Property TOPBASTAR As DateTime = "01.01.1900"
    Public Property TOPBITTAR As DateTime = "01.01.1900"
    Public Property TOPYERI As Integer = 0
    Public Property TOPKONU As String = ""
    Public Property TOPAMAC As String = ""
    Public Property TOPNO As String = ""
    Public Property TOPMAILBILGI As String = ""
    Public Property TOPYAYTAR As DateTime = "01.01.1900"
    Public Property TOPYAYKULKOD As String = ""
    Public Property TOPILKTAR As DateTime = "01.01.1900"
    Public Property TOPSONTAR As DateTime = "01.01.1900"
    Public Property TOPILKKULKOD As String = ""
    Public Property TOPSONKULKOD As String = ""
    Public Property TOPDURUM As Integer = 0
    Public Property TOPIPTALTAR As DateTime = "01.01.1900"
    Public Property TOPIPTALKULKOD As String = ""
    Public Property TOPIPTALNEDEN As String = ""
    Public Property TOPLANTIILG As List(Of TOPLANTIILG)

    Public Property TTOPTANYER As TTOPTANYER
End Class
