''' <summary>
''' Holds one record as plain auto-properties: FOLYETID and FOLYETFOLID start at 0, FOLYETKULKOD
''' starts as an empty string, and all seven boolean flags start False.
''' </summary>
Public Class FOLYET
    Public Property FOLYETID As Integer = 0

    Public Property FOLYETFOLID As Integer = 0

    Public Property FOLYETKULKOD As String = ""

    Public Property FOLYETOKUMA As Boolean = False

    Public Property FOLYETYAZMA As Boolean = False

    Public Property FOLYETSILME As Boolean = False

    Public Property FOLYETGORUNTULE As Boolean = False

    Public Property FOLYETONAYGONDER As Boolean = False

    Public Property FOLYETONAY As Boolean = False

    Public Property FOLYETARSIV As Boolean = False

End Class
