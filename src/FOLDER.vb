''' <summary>
''' Holds one record as plain auto-properties with no methods or validation, so callers set and read
''' every value directly. FOLID, FOLPARENTID and FOLKEY start at 0. FOLPATH, FOLNAME and the twenty
''' strings FOLPRIVATE1 to FOLPRIVATE20 start as empty strings rather than Nothing, so a freshly
''' built instance can be read without null checks until a caller assigns Nothing. The twenty
''' booleans FOLPRIFLAG1 to FOLPRIFLAG20 start False. Each numbered slot is independent, and nothing
''' in the class ties a FOLPRIVATE string to the FOLPRIFLAG with the same number.
''' </summary>
Public Class FOLDER
    Public Property FOLID As Integer = 0

    Public Property FOLPATH As String = ""

    Public Property FOLNAME As String = ""

    Public Property FOLPRIVATE1 As String = ""

    Public Property FOLPRIVATE2 As String = ""

    Public Property FOLPRIVATE3 As String = ""

    Public Property FOLPRIVATE4 As String = ""

    Public Property FOLPRIVATE5 As String = ""

    Public Property FOLPRIVATE6 As String = ""

    Public Property FOLPRIVATE7 As String = ""

    Public Property FOLPRIVATE8 As String = ""

    Public Property FOLPRIVATE9 As String = ""

    Public Property FOLPRIVATE10 As String = ""

    Public Property FOLPRIVATE11 As String = ""

    Public Property FOLPRIVATE12 As String = ""

    Public Property FOLPRIVATE13 As String = ""

    Public Property FOLPRIVATE14 As String = ""

    Public Property FOLPRIVATE15 As String = ""

    Public Property FOLPRIVATE16 As String = ""

    Public Property FOLPRIVATE17 As String = ""

    Public Property FOLPRIVATE18 As String = ""

    Public Property FOLPRIVATE19 As String = ""

    Public Property FOLPRIVATE20 As String = ""

    Public Property FOLPRIFLAG1 As Boolean = False

    Public Property FOLPRIFLAG2 As Boolean = False

    Public Property FOLPRIFLAG3 As Boolean = False

    Public Property FOLPRIFLAG4 As Boolean = False

    Public Property FOLPRIFLAG5 As Boolean = False

    Public Property FOLPRIFLAG6 As Boolean = False

    Public Property FOLPRIFLAG7 As Boolean = False

    Public Property FOLPRIFLAG8 As Boolean = False

    Public Property FOLPRIFLAG9 As Boolean = False

    Public Property FOLPRIFLAG10 As Boolean = False

    Public Property FOLPRIFLAG11 As Boolean = False

    Public Property FOLPRIFLAG12 As Boolean = False

    Public Property FOLPRIFLAG13 As Boolean = False

    Public Property FOLPRIFLAG14 As Boolean = False

    Public Property FOLPRIFLAG15 As Boolean = False

    Public Property FOLPRIFLAG16 As Boolean = False

    Public Property FOLPRIFLAG17 As Boolean = False

    Public Property FOLPRIFLAG18 As Boolean = False

    Public Property FOLPRIFLAG19 As Boolean = False

    Public Property FOLPRIFLAG20 As Boolean = False
    Public Property FOLPARENTID As Integer = 0

    Public Property FOLKEY As Integer = 0

End Class
