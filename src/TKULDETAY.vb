''' <summary>
''' Holds one user's record as a flat set of properties covering codes, a password string, mail
''' account settings, integer flags, dates and message texts, with no behaviour of its own. Other
''' code fills and reads the values. New instances start with empty strings, zero integers, dates of
''' 1 January 1900 and byte arrays left as Nothing. KULSEVNO and KULISLSEVNO read and write one
''' shared field, so they always hold the same value.
''' </summary>
Public Class TKULDETAY
    Private _KULMAIL As String = ""
    ''' <summary>
    ''' Backing store shared by both KULSEVNO and KULISLSEVNO, so they cannot diverge.
    ''' </summary>
    Private _KULSEVNO As Integer = 0
    Public Property KULKOD As String = ""
    Public Property KULADI As String = ""
    Public Property KULSIFRE As String = ""
    Public Property KULSEVNO As Integer
        Get
            Return _KULSEVNO
        End Get
        Set(value As Integer)
            _KULSEVNO = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same _KULSEVNO as KULSEVNO. For example, setting KULSEVNO to 5 makes this property
    ''' return 5, and a later assignment of 7 here changes KULSEVNO to 7 as well.
    ''' </summary>
    Public Property KULISLSEVNO As Integer
        Get
            Return _KULSEVNO
        End Get
        Set(value As Integer)
            _KULSEVNO = value
        End Set
    End Property
    Public Property KULDEPARTMAN As String = ""
    Public Property KULFLAG As Integer = 0
    Public Property KULOZELKOD1 As String = ""
    Public Property KULOZELKOD2 As String = ""
    Public Property KULOZELKOD3 As String = ""
    Public Property KULOZELKOD4 As String = ""
    Public Property KULOZELKOD5 As String = ""
    Public Property KULGRUPKOD As String = ""
    ''' <summary>
    ''' The string is converted to a Date each time an instance is built. Because day and month are
    ''' both 1, the result is 1 January 1900 whichever order they are read in. The other Date
    ''' properties use the same default.
    ''' </summary>
    Public Property KULGECTAR As Date = "01.01.1900"
    ''' <summary>
    ''' Has no initializer, so it is Nothing until assigned. Code reading it, or KULBANNER, must
    ''' allow for that before taking its length.
    ''' </summary>
    Public Property KULFOTO As Byte()
    Public Property KULMAILADI As String = ""
    ''' <summary>
    ''' Backed by _KULMAIL, which starts as an empty string. The getter and setter pass the value
    ''' through unchanged, with no checks.
    ''' </summary>
    Public Property KULMAIL As String
        Get
            Return _KULMAIL
        End Get
        Set(value As String)
            _KULMAIL = value
        End Set
    End Property
    Public Property KULMAILSIFRE As String = ""
    Public Property KULMAILPORT As Integer = 0
    Public Property KULMAILHOST As String = ""
    Public Property KULMAILSSL As Integer = 0
    Public Property KULMAILIMZA As String = ""
    Public Property KULBANNER As Byte()
    Public Property KULYONETICIFLAG As Integer = 0
    Public Property KULYETKIKOD As Integer = 0
    Public Property KULKISITKOD As String = ""
    Public Property KULTEMA As String = ""
    Public Property KULLISAN As Integer = 0
    Public Property KULACIKLAMA1 As String = ""
    Public Property KULACIKLAMA2 As String = ""
    Public Property KULACIKLAMA3 As String = ""
    Public Property KULACIKLAMA4 As String = ""
    Public Property KULACIKLAMA5 As String = ""
    Public Property KULYETKIKODMOBIL As Integer = 0
    Public Property KULADMINFLAG As Integer = 0
    Public Property KULGOREV As String = ""
    Public Property KULCALKONTFLAG As Integer = 0
    Public Property KULYETTUTFLAG As Integer = 0
    Public Property KULLOGTUTFLAG As Integer = 0
    Public Property KULDEPTUTFLAG As Integer = 0
    Public Property KULYETKIGRUPKOD As String = ""
    Public Property KULLOGGRUPKOD As String = ""
    Public Property KULDEPOGRUPKOD As String = ""
    Public Property KULYETYDLDETKOD As String = ""
    Public Property KULLOGYDLDETKOD As String = ""
    Public Property KULISBASTAR As Date = "01.01.1900"
    Public Property KULISSONTAR As Date = "01.01.1900"
    Public Property KULILKSIRKET As String = ""
    Public Property KULILKMODUL As Integer = 0
    Public Property KULILKTARTIP As Integer = 0
    Public Property KULILKTARIH As Date = "01.01.1900"
    Public Property KULSONGIRTAR As Date = "01.01.1900"
    Public Property KULSONGIRSAAT As String = ""
    Public Property KULSONCIKTAR As Date = "01.01.1900"
    Public Property KULSONCIKSAAT As String = ""
    Public Property KULKARTACTAR As Date = "01.01.1900"
    Public Property KULSIFREMAXGUN As Integer = 0
    Public Property KULSIFRESONTAR As Date = "01.01.1900"
    Public Property KULDEFYAZICI As String = ""
    Public Property KULYAZOZKOD As String = ""
    Public Property KULMSGDOGRULA As String = ""
    Public Property KULMESHATA As String = ""
    Public Property KULMESUYARI As String = ""
    Public Property KULMESBILGI As String = ""
    Public Property KULMESEMIN As String = ""
    Public Property KULMESYARDIM As String = ""
    Public Property KULMES07 As String = ""
    Public Property KULMES08 As String = ""
    Public Property KULMES09 As String = ""
    Public Property KULMES10 As String = ""
    Public Property KULSBDDZNFLAG As Integer = 0
End Class
