' Holds the enums for document activity types, modules, meeting participant kinds and meeting
' states, with a Turkish Description on each activity type. NormalizeAktiviteType maps a stored
' code to an AktiviteType, and NormalizeAktiviteTypeKod returns the same mapping as an integer.
' The instance methods turn an enum into a DataTable through Con.EnumToDatatable.
Imports System.ComponentModel
Imports ObredexCommon.Obredex

Namespace Obredex.Doc
''' <summary>Dökuman sınıfı için kullanılan Enumlar</summary>
Public Class Enums
    ''' <summary>
    ''' Con is an instance field, so AktiviteTypeData and ModulData need an Enums instance, while
    ''' the normalizers are Shared.
    ''' </summary>
    Dim Con As New ObredexCommon.Obredex.Convert
    ''' <summary>Dokuman aktivite tipleri</summary>
    Public Enum AktiviteType
        <Description("Oluşturuldu")>
        Olusturuldu = 1
        <Description("Düzenleme")>
        Duzenleme = 2
        <Description("Revizyon")>
        Revizyon = 3
        <Description("Görüntüleme")>
        Goruntuleme = 4
        <Description("Onaya Gönderildi")>
        OnayaGonderildi = 5
        <Description("Onaylandı")>
        Onaylandi = 6
        <Description("Yürürlüğe Alındı")>
        YururlugeAlindi = 7
        <Description("Reddedildi")>
        Reddedildi = 8
        <Description("Arşivlendi")>
        Arsivlendi = 9
    End Enum
    ''' <summary>AktiviteType değerini normalleştirir</summary>
    Public Shared Function NormalizeAktiviteType(value As Object) As AktiviteType
        Dim rawType As Integer = 0
        ' Nothing becomes 0, and text that is not an integer also leaves rawType at 0; "2.0", for
        ' example, fails to parse.
        Integer.TryParse((If(value, 0)).ToString(), rawType)

        ' A negative code maps to the same member as its positive code, so -3 gives Revizyon,
        ' while 0, 10 or unparsable input gives Olusturuldu.
        Select Case rawType
            Case -1, 1 'Olusturuldu
                Return AktiviteType.Olusturuldu
            Case -2, 2 'Duzenleme
                Return AktiviteType.Duzenleme
            Case -3, 3 'Revizyon
                Return AktiviteType.Revizyon
            Case -4, 4 'Goruntuleme
                Return AktiviteType.Goruntuleme
            Case -5, 5 'Onaya Gönderildi
                Return AktiviteType.OnayaGonderildi
            Case -6, 6 'Onaylandi
                Return AktiviteType.Onaylandi
            Case -7, 7 'Yururlugeye Alındı
                Return AktiviteType.YururlugeAlindi
            Case -8, 8 'Reddedildi
                Return AktiviteType.Reddedildi
            Case -9, 9 'Arsivlendi
                Return AktiviteType.Arsivlendi
            Case Else
                Return AktiviteType.Olusturuldu
        End Select
    End Function
    ''' <summary>AktiviteType değerini normalleştirir ve int döner</summary>
    Public Shared Function NormalizeAktiviteTypeKod(value As Object) As Integer
        ' For example, -7 is normalized to YururlugeAlindi and returned as 7.
        Return CInt(NormalizeAktiviteType(value))
    End Function
    ''' <returns>AktiviteType enum datatable döndürür</returns>
    Public Function AktiviteTypeData() As DataTable
        Try
            Return Con.EnumToDatatable(GetType(AktiviteType))
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The number of each member is what Create and SetAktivite write into DOCAKTMODUL through
    ''' CInt.
    ''' </summary>
    Public Enum Modul
        Dosya = 1
        Klasor = 2
    End Enum
    Public Enum ToplantiKatilimciType
        IcKatilimci = 0
        Misafir = 1
    End Enum
    Public Enum ToplantiState
        OnayBekliyor = 0
        Onaylandi = 1
        RedEdildi = 2
    End Enum
    ''' <returns>Modul enum datatable döndürür</returns>
    Public Function ModulData() As DataTable
        Try
            Return Con.EnumToDatatable(GetType(Modul))
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
