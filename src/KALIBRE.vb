''' <summary>
''' Plain data holder with no behaviour, where every property starts at a default: zero for Integer,
''' empty text for String, and the text 01.01.1900 for the date-like fields.
''' </summary>
Public Class KALIBRE
    Public Property ID() As Integer = 0
    Public Property MAKKALBAKTIP() As Integer = 0
    Public Property MAKKALCIHAZ() As String = ""
    Public Property MAKKALPLANTAR() As String = "01.01.1900"
    Public Property MAKKALTAR() As String = "01.01.1900"
    Public Property MAKKALPERIYOD() As Integer = 0
    Public Property MAKKALSONRATAR() As String = "01.01.1900"
    Public Property MAKKALACIK() As String = ""
    Public Property MAKKALOZKOD1() As String = ""
    Public Property MAKKALOZKOD2() As String = ""
    Public Property MAKKALOZKOD3() As String = ""
    Public Property MAKKALOZKOD4() As String = ""
    Public Property MAKKALOZKOD5() As String = ""
    Public Property MAKKALILKKULKOD() As String = ""
    Public Property MAKKALSONKULKOD() As String = ""
    ''' <summary>
    ''' This field and the next are typed Date, unlike the String date fields above, so the text
    ''' default is converted to a Date value when the object is created.
    ''' </summary>
    Public Property MAKKALILKTAR() As Date = "01.01.1900"
    Public Property MAKKALSONTAR() As Date = "01.01.1900"
    Public Property MAKKALPERIYODTIP() As Integer = 0
End Class
