''' <summary>
''' Bu sınıf "DOCUMENT" veritabanı tablosu ile bire bir ilişkilidir...
''' </summary>
Public Class DOCUMENT
    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCID Kolon Tipi : Int
    ''' </summary>
    Private _DOCID As Integer = 0
    ''' <summary>
    ''' One instance holds one DOCUMENT row. DOCID, DOCFOLID and DOCBAGID all start at 0, and
    ''' nothing here checks them against other rows.
    ''' </summary>
    Public Property DOCID() As Integer
        Get
            Return Me._DOCID
        End Get
        Set(ByVal value As Integer)
            Me._DOCID = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCFOLID Kolon Tipi : Int
    ''' </summary>
    Private _DOCFOLID As Integer = 0
    Public Property DOCFOLID() As Integer
        Get
            Return Me._DOCFOLID
        End Get
        Set(ByVal value As Integer)
            Me._DOCFOLID = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCNAME Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCNAME As String = ""
    Public Property DOCNAME() As String
        Get
            Return Me._DOCNAME
        End Get
        Set(ByVal value As String)
            Me._DOCNAME = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCCAPTION Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCCAPTION As String = ""
    Public Property DOCCAPTION() As String
        Get
            Return Me._DOCCAPTION
        End Get
        Set(ByVal value As String)
            Me._DOCCAPTION = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCEXTENSION Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCEXTENSION As String = ""
    ''' <summary>
    ''' DOCEXTENSION is stored apart from DOCNAME, and this class does not fix whether it carries a
    ''' leading dot. Code that joins the two must agree on one form.
    ''' </summary>
    Public Property DOCEXTENSION() As String
        Get
            Return Me._DOCEXTENSION
        End Get
        Set(ByVal value As String)
            Me._DOCEXTENSION = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCSIZE Kolon Tipi : Numeric
    ''' </summary>
    Private _DOCSIZE As Decimal = 0
    ''' <summary>
    ''' DOCSIZE is a Decimal for a Numeric column. It starts at 0 and accepts negatives and
    ''' fractions, and the unit it counts in is not fixed here.
    ''' </summary>
    Public Property DOCSIZE() As Decimal
        Get
            Return Me._DOCSIZE
        End Get
        Set(ByVal value As Decimal)
            Me._DOCSIZE = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE1 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE1 As String = ""
    ''' <summary>
    ''' DOCPRIVATE1 to DOCPRIVATE10 are ten Varchar slots of the same shape. This class gives them
    ''' no meaning and no limits.
    ''' </summary>
    Public Property DOCPRIVATE1() As String
        Get
            Return Me._DOCPRIVATE1
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE1 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE2 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE2 As String = ""
    Public Property DOCPRIVATE2() As String
        Get
            Return Me._DOCPRIVATE2
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE2 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE3 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE3 As String = ""
    Public Property DOCPRIVATE3() As String
        Get
            Return Me._DOCPRIVATE3
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE3 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE4 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE4 As String = ""
    Public Property DOCPRIVATE4() As String
        Get
            Return Me._DOCPRIVATE4
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE4 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE5 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE5 As String = ""
    Public Property DOCPRIVATE5() As String
        Get
            Return Me._DOCPRIVATE5
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE5 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE6 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE6 As String = ""
    Public Property DOCPRIVATE6() As String
        Get
            Return Me._DOCPRIVATE6
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE6 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE7 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE7 As String = ""
    Public Property DOCPRIVATE7() As String
        Get
            Return Me._DOCPRIVATE7
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE7 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE8 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE8 As String = ""
    Public Property DOCPRIVATE8() As String
        Get
            Return Me._DOCPRIVATE8
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE8 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE9 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE9 As String = ""
    Public Property DOCPRIVATE9() As String
        Get
            Return Me._DOCPRIVATE9
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE9 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPRIVATE10 Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPRIVATE10 As String = ""
    Public Property DOCPRIVATE10() As String
        Get
            Return Me._DOCPRIVATE10
        End Get
        Set(ByVal value As String)
            Me._DOCPRIVATE10 = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCPATH Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCPATH As String = ""
    ''' <summary>
    ''' DOCPATH is stored as given. It is not checked to exist or to agree with DOCNAME and
    ''' DOCEXTENSION.
    ''' </summary>
    Public Property DOCPATH() As String
        Get
            Return Me._DOCPATH
        End Get
        Set(ByVal value As String)
            Me._DOCPATH = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCDESCRIPTION Kolon Tipi : Varchar
    ''' </summary>
    Private _DOCDESCRIPTION As String = ""
    Public Property DOCDESCRIPTION() As String
        Get
            Return Me._DOCDESCRIPTION
        End Get
        Set(ByVal value As String)
            Me._DOCDESCRIPTION = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : DOCBAGID Kolon Tipi : Int
    ''' </summary>
    Private _DOCBAGID As Integer = 0
    Public Property DOCBAGID() As Integer
        Get
            Return Me._DOCBAGID
        End Get
        Set(ByVal value As Integer)
            Me._DOCBAGID = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : REVNO Kolon Tipi : Varchar
    ''' </summary>
    Private _REVNO As String = ""
    ''' <summary>
    ''' REVNO is a string, so revision numbers compare as text. For example, "10" sorts before "9"
    ''' unless the numbers are padded to the same width.
    ''' </summary>
    Public Property REVNO() As String
        Get
            Return Me._REVNO
        End Get
        Set(ByVal value As String)
            Me._REVNO = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra 
    ''' Kolon Adı : REVTAR Kolon Tipi : DateTime
    ''' </summary>
    Private _REVTAR As DateTime = "01.01.1900"
    ''' <summary>
    ''' As in TDOF, "01.01.1900" is converted to a DateTime per instance, which requires Option
    ''' Strict Off. Day and month are both 1, so it becomes 1 January 1900 whichever is read first.
    ''' REVTAR and DOFTARIHI share this default, while the other dates start at DateTime.MinValue.
    ''' </summary>
    Public Property REVTAR() As DateTime
        Get
            Return Me._REVTAR
        End Get
        Set(ByVal value As DateTime)
            Me._REVTAR = value
        End Set
    End Property

End Class
