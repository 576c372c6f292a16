Imports LanlaTro.Obredex.Doc

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What needs no database: activity type codes, the lookup tables, a document's picture, a
''' participant's state and type, whole days between dates, and the rules that map rows to records.
''' </summary>
Public Class RulesTests

    <Fact>
    Public Sub NormalizeAktiviteType_MapsNegativeCodesAndFallsBackToOlusturuldu()
        ' Negative codes map by their magnitude, so -7 gives YururlugeAlindi, and a numeric string
        ' such as "9" is accepted too.
        Assert.Equal(Enums.AktiviteType.YururlugeAlindi, Enums.NormalizeAktiviteType(-7))
        Assert.Equal(Enums.AktiviteType.Arsivlendi, Enums.NormalizeAktiviteType("9"))
        ' Nothing, non-numeric text, 0 and out-of-range values such as 10 and -10 all fall back to
        ' Olusturuldu.
        For Each gecersiz In New Object() {Nothing, "abc", 0, 10, -10}
            Assert.Equal(Enums.AktiviteType.Olusturuldu, Enums.NormalizeAktiviteType(gecersiz))
        Next
        ' The code form returns a plain number, so -3 gives 3.
        Assert.Equal(3, Enums.NormalizeAktiviteTypeKod(-3))
    End Sub

    <Fact>
    Public Sub EnumTables_GiveNumberAndDescriptionOrName()
        Dim enums As New Enums
        Dim tipler = enums.AktiviteTypeData()
        ' Nine activity types; the row for id 5 carries a text description, while the module rows
        ' below carry the enum names with ids 1 and 2.
        Assert.Equal(9, tipler.Rows.Count)
        Dim onaya = tipler.Select("id = 5").Single()
        Assert.Equal("Onaya Gönderildi", onaya("name"))
        Dim moduller = enums.ModulData()
        Assert.Equal({"Dosya", "Klasor"}, moduller.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("name"))))
        Assert.Equal({1, 2}, moduller.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("id"))))
    End Sub

    <Fact>
    Public Sub Dosyabitmap_GivesInvalidFileForEmptyMissingAndUnreadablePaths()
        Dim io As New IO
        ' GetTempFileName creates an empty file that exists, which covers the case of a path that
        ' is present but not readable as an image.
        Dim mevcut = System.IO.Path.GetTempFileName()
        Try
            For Each yol In {"", Nothing, "/yok/dosya.pdf", mevcut}
                Dim resim = CType(io.Dosyabitmap(yol), Bitmap)
                ' Every path in the loop, including the existing one, gives the same 16 by 16
                ' picture with a white center.
                Assert.Equal(New Size(16, 16), resim.Size)
                Assert.Equal(Color.White.ToArgb(), resim.GetPixel(8, 8).ToArgb())
            Next
        Finally
            System.IO.File.Delete(mevcut)
        End Try
    End Sub

    <Fact>
    Public Sub ParticipantEnums_ComeFromTheirNumbers()
        Dim ilg As New TOPLANTIILG
        ' 2 gives RedEdildi and 1 gives Misafir.
        Assert.Equal(Enums.ToplantiState.RedEdildi, ilg.GetEnumsToplantiState(2))
        Assert.Equal(Enums.ToplantiKatilimciType.Misafir, ilg.GetEnumsToplantiKatilimciType(1))
        ' An undefined number still comes back as that value.
        Assert.Equal(7, CInt(ilg.GetEnumsToplantiState(7)))
    End Sub

    <Fact>
    Public Sub GunHesapla_CountsWholeDaysWithSign()
        ' The host program's command, never opened here.
        ObredexCommon.Islemler.Command = New SqlClient.SqlCommand("", New SqlClient.SqlConnection("Data Source=127.0.0.1,1"))
        Dim kal As New ObredexKalibrasyon
        ' Evening on one day to morning two days later is 36 hours, counted as 1 whole day; the
        ' reversed pair below gives -2, so the sign follows argument order and a part day is
        ' dropped.
        Assert.Equal(1, kal.GunHesapla(#1/1/2026 6:00:00 PM#, #1/3/2026 6:00:00 AM#))
        Assert.Equal(-2, kal.GunHesapla(#1/3/2026#, #1/1/2026#))
    End Sub

    ''' <summary>
    ''' The defaults show which properties the mapper leaves untouched.
    ''' </summary>
    Public Class Kayit
        Public Property KULKOD As String = "ilk"
        Public Property KULFLAG As Integer = 5
        Public Property MODUL As Enums.Modul
        Public Property SAYI As Integer?
        Public ReadOnly Property SABIT As String = "sabit"
    End Class

    ''' <summary>
    ''' Column names differ in case, KULFLAG holds DBNull in one row, Modul is text for an enum,
    ''' SAYI is Long for an Integer?, SABIT has no setter and BILINMEYEN has no property.
    ''' </summary>
    Private Shared Function Tablo() As DataTable
        Dim t As New DataTable
        t.Columns.Add("kulkod", GetType(String))
        t.Columns.Add("KULFLAG", GetType(Object))
        t.Columns.Add("Modul", GetType(String))
        t.Columns.Add("SAYI", GetType(Long))
        t.Columns.Add("SABIT", GetType(String))
        t.Columns.Add("BILINMEYEN", GetType(String))
        t.Rows.Add("K1", DBNull.Value, "2", 42L, "x", "y")
        t.Rows.Add("K2", 3, "1", DBNull.Value, "x", "y")
        Return t
    End Function

    <Fact>
    Public Sub HelperList_MapsColumnsWhateverTheirCaseAndConverts()
        Dim liste = HelperList.DataTableToList(Of Kayit)(Tablo())
        Assert.Equal(2, liste.Count)
        Assert.Equal("K1", liste(0).KULKOD)
        ' DBNull, read-only properties and unknown columns leave the defaults.
        Assert.Equal(5, liste(0).KULFLAG)
        Assert.Equal("sabit", liste(0).SABIT)
        ' The text "2" becomes Modul.Klasor, and the Long 42 fits into the nullable Integer.
        Assert.Equal(Enums.Modul.Klasor, liste(0).MODUL)
        Assert.Equal(42, liste(0).SAYI)
        Assert.Equal(3, liste(1).KULFLAG)
        Assert.Null(liste(1).SAYI)
    End Sub

    <Fact>
    Public Sub Helpers_GiveEmptyListOrNothingForNoRows_AndFirstRowOnly()
        Dim bos As New DataTable
        bos.Columns.Add("KULKOD")
        ' A table with no rows, or no table at all, gives an empty list; the first-row helper
        ' gives Nothing when there are no rows.
        Assert.Empty(HelperList.DataTableToList(Of Kayit)(bos))
        Assert.Empty(HelperList.DataTableToList(Of Kayit)(Nothing))
        Assert.Null(HelperFirst.DataTableToFirst(Of Kayit)(bos))
        Assert.Equal("K1", HelperFirst.DataTableToFirst(Of Kayit)(Tablo()).KULKOD)
    End Sub
End Class
