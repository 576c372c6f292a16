''' <summary>
''' Holds one TOPLANTIILG row, linked to its parent through the TOPLANTI property, while the parent
''' lists its rows in TOPLANTI.TOPLANTIILG. TOPILGDURUM and TOPILGTIPI are plain integers. The two
''' GetEnums functions map such a number to ToplantiState or ToplantiKatilimciType by passing its
''' text to Enum.Parse, which accepts any number, so a value without a named member comes back as
''' that raw number instead of failing. Other fields default to 0, empty text or 01.01.1900.
''' </summary>
Public Class TOPLANTIILG
    Private _TOPILGDURUM As Integer
    Public Property TOPILGDURUM() As Integer
        Get
            Return _TOPILGDURUM
        End Get
        Set(ByVal value As Integer)
            _TOPILGDURUM = value
        End Set
    End Property
    Private _TOPILGTIPI As Integer
    Public Property TOPILGTIPI() As Integer
        Get
            Return _TOPILGTIPI
        End Get
        Set(ByVal value As Integer)
            _TOPILGTIPI = value
        End Set
    End Property


    Public Function GetEnumsToplantiState(ByVal deger As Integer) As Obredex.Doc.Enums.ToplantiState
        Return CType(System.Enum.Parse(GetType(Obredex.Doc.Enums.ToplantiState), deger, True), Obredex.Doc.Enums.ToplantiState)
    End Function

    Public Function GetEnumsToplantiKatilimciType(ByVal deger As Integer) As Obredex.Doc.Enums.ToplantiKatilimciType
        Return CType(System.Enum.Parse(GetType(Obredex.Doc.Enums.ToplantiKatilimciType), deger, True), Obredex.Doc.Enums.ToplantiKatilimciType)
    End Function


    Public Property TOPILGID() As Integer = 0
    Public Property TOPILGFISID() As Integer = 0
    Public Property TOPILGNEDEN() As String = ""
    Public Property TOPILGKULKOD() As String = ""
    Public Property TOPILGADISOYADI() As String = ""
    Public Property TOPILGUNVAN() As String = ""
    Public Property TOPILGEPOSTA() As String = ""
    Public Property TOPILGISLTAR() As DateTime = "01.01.1900"

    Public Property TOPLANTI() As TOPLANTI
End Class
