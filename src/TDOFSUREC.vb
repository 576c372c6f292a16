''' <summary>
''' Bu sınıf "TDOFSUREC" veritabanı tablosu ile bire bir ilişkilidir...
''' </summary>
Public Class TDOFSUREC
    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : ID Kolon Tipi : Int
    ''' </summary>
    Private _ID As Integer = 0
    ''' <summary>
    ''' One instance holds one TDOFSUREC row. ID starts at 0 and DOFSURECADI at "" until they are
    ''' set.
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
    ''' Kolon Adı : DOFSURECADI Kolon Tipi : Varchar
    ''' </summary>
    Private _DOFSURECADI As String = ""
    Public Property DOFSURECADI() As String
        Get
            Return Me._DOFSURECADI
        End Get
        Set(ByVal value As String)
            Me._DOFSURECADI = value
        End Set
    End Property

    ''' <summary>
    ''' Sıra No 
    ''' Kolon Adı : DOFSURECTAR Kolon Tipi : DateTime
    ''' </summary>
    Private _DOFSURECTAR As DateTime
    ''' <summary>
    ''' With no initializer, DOFSURECTAR starts as DateTime.MinValue, not the 1900 default used in
    ''' TDOF and DOCUMENT.
    ''' </summary>
    Public Property DOFSURECTAR() As DateTime
        Get
            Return Me._DOFSURECTAR
        End Get
        Set(ByVal value As DateTime)
            Me._DOFSURECTAR = value
        End Set
    End Property

End Class
