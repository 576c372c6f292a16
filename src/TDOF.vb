''' <summary>
''' Bu sınıf "TDOF" veritabanı tablosu ile bire bir ilişkilidir...
''' </summary>
Public Class TDOF
    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : ID Kolon Tipi : Int
    ''' </summary>
    Private _ID As Integer = 0
    ''' <summary>
    ''' One instance holds one row of the TDOF table. Every property only stores and returns its
    ''' value, with no checks, trimming or length limits, so any value is kept exactly as given. A
    ''' new instance reports ID 0 until one is assigned.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : FALIYETTURU Kolon Tipi : Varchar
    ''' </summary>
    Private _FALIYETTURU As String = ""
    ''' <summary>
    ''' String properties start as "" rather than Nothing, so a fresh instance never returns
    ''' Nothing. Because each setter stores whatever it is given, the getter returns Nothing once a
    ''' caller assigns Nothing.
    ''' </summary>
    Public Property FALIYETTURU() As String
        Get
            Return Me._FALIYETTURU
        End Get
        Set(ByVal value As String)
            Me._FALIYETTURU = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : HATABILDIRIMI Kolon Tipi : Varchar
    ''' </summary>
    Private _HATABILDIRIMI As String = ""
    Public Property HATABILDIRIMI() As String
        Get
            Return Me._HATABILDIRIMI
        End Get
        Set(ByVal value As String)
            Me._HATABILDIRIMI = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFNO Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFNO As String = ""
    ''' <summary>
    ''' DOFNO is a string, not a number, so this class checks neither its format nor its uniqueness.
    ''' </summary>
    Public Property DOFNO() As String
        Get
            Return Me._DOFNO
        End Get
        Set(ByVal value As String)
            Me._DOFNO = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFTARIHI Kolon Tipi : DateTime
    ''' </summary>
    Private _DOFTARIHI As DateTime = "01.01.1900"
    ''' <summary>
    ''' The string "01.01.1900" is converted to a DateTime each time an instance is created, which
    ''' compiles only with Option Strict Off. Day and month are both 1, so the result is 1 January
    ''' 1900 whether the text is read day-first or month-first. This is the only date in TDOF with
    ''' an explicit default.
    ''' </summary>
    Public Property DOFTARIHI() As DateTime
        Get
            Return Me._DOFTARIHI
        End Get
        Set(ByVal value As DateTime)
            Me._DOFTARIHI = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : UYGPERKULKOD Kolon Tipi : Varchar
    ''' </summary>
    Private _UYGPERKULKOD As String = ""
    Public Property UYGPERKULKOD() As String
        Get
            Return Me._UYGPERKULKOD
        End Get
        Set(ByVal value As String)
            Me._UYGPERKULKOD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : UYGPOERKULAD Kolon Tipi : Varchar
    ''' </summary>
    Private _UYGPOERKULAD As String = ""
    ''' <summary>
    ''' UYGPOERKULAD is set separately from UYGPERKULKOD. Changing one leaves the other as it was,
    ''' so a caller changing the code must set both.
    ''' </summary>
    Public Property UYGPOERKULAD() As String
        Get
            Return Me._UYGPOERKULAD
        End Get
        Set(ByVal value As String)
            Me._UYGPOERKULAD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : UYGPERDEP Kolon Tipi : Varchar
    ''' </summary>
    Private _UYGPERDEP As String = ""
    Public Property UYGPERDEP() As String
        Get
            Return Me._UYGPERDEP
        End Get
        Set(ByVal value As String)
            Me._UYGPERDEP = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFACBIRIM Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFACBIRIM As String = ""
    Public Property DOFACBIRIM() As String
        Get
            Return Me._DOFACBIRIM
        End Get
        Set(ByVal value As String)
            Me._DOFACBIRIM = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFACBIRKULKOD Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFACBIRKULKOD As String = ""
    Public Property DOFACBIRKULKOD() As String
        Get
            Return Me._DOFACBIRKULKOD
        End Get
        Set(ByVal value As String)
            Me._DOFACBIRKULKOD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFACBIRKULAD Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFACBIRKULAD As String = ""
    Public Property DOFACBIRKULAD() As String
        Get
            Return Me._DOFACBIRKULAD
        End Get
        Set(ByVal value As String)
            Me._DOFACBIRKULAD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFTAKIPPERKULKOD Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFTAKIPPERKULKOD As String = ""
    Public Property DOFTAKIPPERKULKOD() As String
        Get
            Return Me._DOFTAKIPPERKULKOD
        End Get
        Set(ByVal value As String)
            Me._DOFTAKIPPERKULKOD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFTAKIPPERKULAD Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFTAKIPPERKULAD As String = ""
    Public Property DOFTAKIPPERKULAD() As String
        Get
            Return Me._DOFTAKIPPERKULAD
        End Get
        Set(ByVal value As String)
            Me._DOFTAKIPPERKULAD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFTAKIPTAR Kolon Tipi : DateTime
    ''' </summary>
    Private _DOFTAKIPTAR As DateTime
    ''' <summary>
    ''' With no initializer, DOFTAKIPTAR starts as DateTime.MinValue (1 January 0001), not the 1900
    ''' value of DOFTARIHI. A check for an unset date has to compare against the default of the
    ''' field it reads.
    ''' </summary>
    Public Property DOFTAKIPTAR() As DateTime
        Get
            Return Me._DOFTAKIPTAR
        End Get
        Set(ByVal value As DateTime)
            Me._DOFTAKIPTAR = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFHATAKAYNAGI Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFHATAKAYNAGI As String = ""
    Public Property DOFHATAKAYNAGI() As String
        Get
            Return Me._DOFHATAKAYNAGI
        End Get
        Set(ByVal value As String)
            Me._DOFHATAKAYNAGI = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFMUSTERICARKOD Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFMUSTERICARKOD As String = ""
    ''' <summary>
    ''' DOFMUSTERICARKOD and DOFMUSTERICARUNVAN are independent properties. Setting one never
    ''' updates the other.
    ''' </summary>
    Public Property DOFMUSTERICARKOD() As String
        Get
            Return Me._DOFMUSTERICARKOD
        End Get
        Set(ByVal value As String)
            Me._DOFMUSTERICARKOD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFMUSTERICARUNVAN Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFMUSTERICARUNVAN As String = ""
    Public Property DOFMUSTERICARUNVAN() As String
        Get
            Return Me._DOFMUSTERICARUNVAN
        End Get
        Set(ByVal value As String)
            Me._DOFMUSTERICARUNVAN = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFTEDCARKOD Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFTEDCARKOD As String = ""
    ''' <summary>
    ''' As with the customer pair, DOFTEDCARKOD and DOFTEDCARUNVAN are set separately and nothing
    ''' keeps them consistent.
    ''' </summary>
    Public Property DOFTEDCARKOD() As String
        Get
            Return Me._DOFTEDCARKOD
        End Get
        Set(ByVal value As String)
            Me._DOFTEDCARKOD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFTEDCARUNVAN Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFTEDCARUNVAN As String = ""
    Public Property DOFTEDCARUNVAN() As String
        Get
            Return Me._DOFTEDCARUNVAN
        End Get
        Set(ByVal value As String)
            Me._DOFTEDCARUNVAN = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFSTKKOD Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFSTKKOD As String = ""
    Public Property DOFSTKKOD() As String
        Get
            Return Me._DOFSTKKOD
        End Get
        Set(ByVal value As String)
            Me._DOFSTKKOD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFSTKADI Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFSTKADI As String = ""
    Public Property DOFSTKADI() As String
        Get
            Return Me._DOFSTKADI
        End Get
        Set(ByVal value As String)
            Me._DOFSTKADI = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFSTKMIK Kolon Tipi : Int
    ''' </summary>
    Private _DOFSTKMIK As Integer = 0
    ''' <summary>
    ''' DOFSTKMIK is an Integer, so it holds whole numbers from -2,147,483,648 to 2,147,483,647.
    ''' Zero and negatives are stored as given. With Option Strict Off, assigning a fractional
    ''' number rounds it to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Public Property DOFSTKMIK() As Integer
        Get
            Return Me._DOFSTKMIK
        End Get
        Set(ByVal value As Integer)
            Me._DOFSTKMIK = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFSTKBIRIM Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFSTKBIRIM As String = ""
    ''' <summary>
    ''' DOFSTKBIRIM is free text kept apart from DOFSTKMIK. Nothing pairs the two, so a quantity
    ''' with an empty unit is accepted.
    ''' </summary>
    Public Property DOFSTKBIRIM() As String
        Get
            Return Me._DOFSTKBIRIM
        End Get
        Set(ByVal value As String)
            Me._DOFSTKBIRIM = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFHIZMETSTKKOD Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFHIZMETSTKKOD As String = ""
    Public Property DOFHIZMETSTKKOD() As String
        Get
            Return Me._DOFHIZMETSTKKOD
        End Get
        Set(ByVal value As String)
            Me._DOFHIZMETSTKKOD = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFHIZMETSTKADI Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFHIZMETSTKADI As String = ""
    Public Property DOFHIZMETSTKADI() As String
        Get
            Return Me._DOFHIZMETSTKADI
        End Get
        Set(ByVal value As String)
            Me._DOFHIZMETSTKADI = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFONCEGORULDU Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFONCEGORULDU As String = ""
    Public Property DOFONCEGORULDU() As String
        Get
            Return Me._DOFONCEGORULDU
        End Get
        Set(ByVal value As String)
            Me._DOFONCEGORULDU = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFONCERAPNO Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFONCERAPNO As String = ""
    Public Property DOFONCERAPNO() As String
        Get
            Return Me._DOFONCERAPNO
        End Get
        Set(ByVal value As String)
            Me._DOFONCERAPNO = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFONGORTAR Kolon Tipi : DateTime
    ''' </summary>
    Private _DOFONGORTAR As DateTime
    ''' <summary>
    ''' DOFONGORTAR also starts at DateTime.MinValue. As a non-nullable DateTime it cannot be empty,
    ''' so an unset value shows up as that minimum date.
    ''' </summary>
    Public Property DOFONGORTAR() As DateTime
        Get
            Return Me._DOFONGORTAR
        End Get
        Set(ByVal value As DateTime)
            Me._DOFONGORTAR = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFGERFALIYET Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFGERFALIYET As String = ""
    Public Property DOFGERFALIYET() As String
        Get
            Return Me._DOFGERFALIYET
        End Get
        Set(ByVal value As String)
            Me._DOFGERFALIYET = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFACILANPERTAHMIN Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFACILANPERTAHMIN As String = ""
    Public Property DOFACILANPERTAHMIN() As String
        Get
            Return Me._DOFACILANPERTAHMIN
        End Get
        Set(ByVal value As String)
            Me._DOFACILANPERTAHMIN = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFFALIYETSONUCU Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFFALIYETSONUCU As String = ""
    Public Property DOFFALIYETSONUCU() As String
        Get
            Return Me._DOFFALIYETSONUCU
        End Get
        Set(ByVal value As String)
            Me._DOFFALIYETSONUCU = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFDENETIM Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFDENETIM As String = ""
    Public Property DOFDENETIM() As String
        Get
            Return Me._DOFDENETIM
        End Get
        Set(ByVal value As String)
            Me._DOFDENETIM = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFKAPATTAR Kolon Tipi : DateTime
    ''' </summary>
    Private _DOFKAPATTAR As DateTime
    ''' <summary>
    ''' DOFKAPATTAR defaults to DateTime.MinValue as well. No property here compares one value with
    ''' another, so a closing date earlier than DOFTARIHI, or one that disagrees with DOFDURUM, is
    ''' stored unchanged.
    ''' </summary>
    Public Property DOFKAPATTAR() As DateTime
        Get
            Return Me._DOFKAPATTAR
        End Get
        Set(ByVal value As DateTime)
            Me._DOFKAPATTAR = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFSURECSEC Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFSURECSEC As String = ""
    Public Property DOFSURECSEC() As String
        Get
            Return Me._DOFSURECSEC
        End Get
        Set(ByVal value As String)
            Me._DOFSURECSEC = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFONEMI Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFONEMI As String = ""
    Public Property DOFONEMI() As String
        Get
            Return Me._DOFONEMI
        End Get
        Set(ByVal value As String)
            Me._DOFONEMI = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFDOKNO Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFDOKNO As String = ""
    ''' <summary>
    ''' DOFDOKNO and DOFDOKDEGIS are set independently; neither property reads the other.
    ''' </summary>
    Public Property DOFDOKNO() As String
        Get
            Return Me._DOFDOKNO
        End Get
        Set(ByVal value As String)
            Me._DOFDOKNO = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFDOKDEGIS Kolon Tipi : Bit
    ''' </summary>
    Private _DOFDOKDEGIS As Boolean = False
    ''' <summary>
    ''' DOFDOKDEGIS is the only Boolean in TDOF and matches a Bit column. A new record reads False
    ''' until it is set.
    ''' </summary>
    Public Property DOFDOKDEGIS() As Boolean
        Get
            Return Me._DOFDOKDEGIS
        End Get
        Set(ByVal value As Boolean)
            Me._DOFDOKDEGIS = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFDURUM Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFDURUM As String = ""
    ''' <summary>
    ''' DOFDURUM is free text with no fixed set of values in this class. Any string is accepted,
    ''' including "" and Nothing.
    ''' </summary>
    Public Property DOFDURUM() As String
        Get
            Return Me._DOFDURUM
        End Get
        Set(ByVal value As String)
            Me._DOFDURUM = value
        End Set
    End Property

End Class
