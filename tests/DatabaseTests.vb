Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports LanlaTro.Obredex.Doc

''' <summary>The database jobs, through the SQL Server stand-in, with ObredexCommon.Islemler set.</summary>
Public Class DatabaseTests
    Implements IClassFixture(Of Sunucu)

    ''' <summary>
    ''' xUnit builds one Sunucu for the whole class and hands the same instance to every test, so
    ''' all facts share one server process and the rows it seeded.
    ''' </summary>
    Private ReadOnly sunucu As Sunucu

    ''' <summary>
    ''' xUnit makes a new instance of this class for each fact, so this runs before every test and
    ''' gives each one a freshly opened shared command, undoing any replacement an earlier test
    ''' made.
    ''' </summary>
    Public Sub New(sunucu As Sunucu)
        Me.sunucu = sunucu
        sunucu.HostAyarla()
    End Sub

    ''' <summary>
    ''' A host whose connection string allows one pooled connection: a call that leaves its
    ''' connection open makes the next one wait a second and fail.
    ''' </summary>
    Private Sub TekBaglantiliHavuz()
        ' The connection is left closed here, so whatever uses this command has to open it itself.
        ObredexCommon.Islemler.Command = New SqlCommand("", New SqlConnection(sunucu.Baglanti & ";Max Pool Size=1;Connect Timeout=1"))
    End Sub

    <Fact>
    Public Sub SqlVeriGetir_FillsTypedRecords_NoRowsGiveEmptyOrNothing_AndErrorsReachTheCaller()
        ' The database..table form reaches the master database although the connection's catalog
        ' is the company one; the three users come back in KULKOD order, and C3 was seeded with
        ' KULFLAG 0.
        Dim kullanicilar = ObredexSqlCore.sqlVeriGetirList(Of TKULDETAY)($"SELECT KULKOD,KULADI,KULFLAG FROM {Sunucu.Master}..TKULDETAY ORDER BY KULKOD")
        Assert.Equal({"A1", "B2", "C3"}, kullanicilar.Select(Function(k) k.KULKOD))
        Assert.Equal(0, kullanicilar(2).KULFLAG)
        ' Meeting 10 was seeded without TOPBASTAR, and the record still carries a set date: the
        ' value asserted below, not the Date type's default of year 1.
        Dim toplanti = ObredexSqlCore.sqlVeriGetirFirst(Of TOPLANTI)("SELECT * FROM TTOPLANTI WHERE TOPID=10")
        Assert.Equal(#12/1/2026#, toplanti.TOPILKTAR)
        Assert.Equal(#1/1/1900#, toplanti.TOPBASTAR)
        ' TOPID -1 matches nothing: the list form returns an empty list, while the first-row form
        ' returns Nothing.
        Assert.Empty(ObredexSqlCore.sqlVeriGetirList(Of TOPLANTI)("SELECT * FROM TTOPLANTI WHERE TOPID=-1"))
        Assert.Null(ObredexSqlCore.sqlVeriGetirFirst(Of TOPLANTI)("SELECT * FROM TTOPLANTI WHERE TOPID=-1"))
        ' TYOK does not exist, so the server's error must surface as a SqlException rather than
        ' being swallowed or turned into an empty result.
        Assert.Throws(Of SqlException)(Function() ObredexSqlCore.sqlVeriGetirList(Of TOPLANTI)("SELECT * FROM TYOK"))
        Assert.Throws(Of SqlException)(Function() ObredexSqlCore.sqlVeriGetirFirst(Of TOPLANTI)("SELECT * FROM TYOK"))
    End Sub

    <Fact>
    Public Sub Aktivite_IsStoredAndReadBack()
        Dim aktivite As New Aktivite(ObredexCommon.Islemler.Command)
        Dim uzun = New String("x"c, 5000)
        ' Module Klasor and type Revizyon are read back below as 2 and 3, so the enums are stored
        ' as their numbers.
        aktivite.SetAktivite(Enums.Modul.Klasor, Enums.AktiviteType.Revizyon, 21, "D-21", uzun, "tamam", "A1", #2/13/2026#)
        ' An unset date stands for today.
        aktivite.SetAktivite(Enums.Modul.Dosya, Enums.AktiviteType.Onaylandi, 21, "D-21", "", "", "A1", Nothing)
        ' Rows come back in the order they were added, so row 0 is the one given an explicit date.
        Dim satirlar = aktivite.GetAktivite(21, "D-21").Rows
        Assert.Equal(2, satirlar.Count)
        Assert.Equal(#2/13/2026#, satirlar(0)("DOCAKTTAR"))
        Assert.Equal(3, satirlar(0)("DOCAKTTIPI"))
        Assert.Equal(2, satirlar(0)("DOCAKTMODUL"))
        ' The 5000-character text must come back whole, with no cut at any shorter column or reply
        ' limit.
        Assert.Equal(uzun, satirlar(0)("DOCAKTACIKLAMA"))
        Assert.Equal(Date.Today, satirlar(1)("DOCAKTTAR"))
        ' Only the id 21 and the number D-21 together select rows, so a different number with the
        ' same id finds none.
        Assert.Equal(0, aktivite.GetAktivite(21, "D-22").Rows.Count)
    End Sub

    <Fact>
    Public Sub IslAktivite_LogsOnTheCallersCommand_AndErrorsReachTheCaller()
        Dim islem As New IslAktivite(ObredexCommon.Islemler.Command)
        ' Arguments in order: module, type code 4, description, user B2, id 31, number D-31, an
        ' empty field, revision R1.
        islem.Create(Enums.Modul.Dosya, 4, "görüldü", "B2", 31, "D-31", "", "R1")
        ' Single also checks that exactly one row was written for 31/D-31.
        Dim satir = New Aktivite(ObredexCommon.Islemler.Command).GetAktivite(31, "D-31").Rows.Cast(Of DataRow).Single()
        Assert.Equal("R1", satir("DOCAKTREVNO"))
        Assert.Equal(4, satir("DOCAKTTIPI"))
        ' The master database has no TDOCAKT: the engine's error reaches the caller.
        Dim master As New SqlConnection(New SqlConnectionStringBuilder(sunucu.Baglanti) With {.InitialCatalog = Sunucu.Master}.ConnectionString)
        master.Open()
        ' Call is needed because VB does not allow a statement that starts with New to invoke a
        ' member directly.
        Dim hata = Assert.Throws(Of SqlException)(Sub() Call New IslAktivite(master.CreateCommand()).Create(Enums.Modul.Dosya, 1, "", "", 1, "", "", ""))
        Assert.Contains("TDOCAKT", hata.Errors(0).Message)
        master.Close()
    End Sub

    <Fact>
    Public Sub KulList_GivesActiveUsersByName_AndReleasesItsConnection()
        TekBaglantiliHavuz()
        ' With a one-connection pool the second pass can only open within the one-second timeout
        ' if the first pass gave its connection back.
        For i = 1 To 2
            Dim tablo = KulList()
            ' C3 has KULFLAG 0 and is left out; the other two come in name order, so Ali (B2)
            ' precedes Zeynep (A1) although their codes run the other way.
            Assert.Equal({"Ali", "Zeynep"}, tablo.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("KULADI"))))
        Next
    End Sub

    <Fact>
    Public Sub Toplantilar_GetTheirPlacesAndParticipants()
        ' Neither list's order is asserted, so both sides are sorted before comparing.
        Assert.Equal({3, 4}, ToplantiYerleriniListele().Select(Function(y) y.TOPYERID).OrderBy(Function(i) i))
        Dim liste = ToplantiListesi()
        ' Ordered by TOPILKTAR; a meeting whose place is unknown keeps Nothing.
        Assert.Equal({11, 10}, liste.Select(Function(t) t.TOPID))
        Assert.Null(liste(0).TTOPTANYER)
        Assert.Equal(3, liste(1).TTOPTANYER.TOPYERID)
        Dim toplanti = ToplantiGetir(10)
        Assert.Equal("Plan", toplanti.TOPKONU)
        Assert.Equal(3, toplanti.TTOPTANYER.TOPYERID)
        ' Participants 1, 2 and 3 are the ones seeded with TOPILGFISID 10; participant 4 belongs
        ' to meeting 11.
        Assert.Equal({1, 2, 3}, toplanti.TOPLANTIILG.Select(Function(i) i.TOPILGID).OrderBy(Function(i) i))
        Assert.Null(ToplantiGetir(99))
    End Sub

    <Fact>
    Public Sub KullaniciTopkatilimList_GivesTheCurrentUsersPendingInvitations()
        ' The current user is A1; of A1's rows 1, 2 and 4, row 2 has TOPILGDURUM 1 and drops out,
        ' and row 3 belongs to B2.
        Assert.Equal({1, 4}, KullaniciTopkatilimList().Select(Function(i) i.TOPILGID).OrderBy(Function(i) i))
    End Sub

    <Fact>
    Public Sub InsertKalibre_InsertsAndUpdates_DeleteKalibreRemoves()
        Dim yonetici As New ManageKalibre
        Dim komut = ObredexCommon.Islemler.Command
        Dim kayit As New KALIBRE With {.MAKKALCIHAZ = "M1", .MAKKALTAR = "13.02.2026", .MAKKALILKKULKOD = "A1", .MAKKALILKTAR = #2/13/2026#}
        ' The record has no ID set, so it is inserted, and the new identity is returned.
        Dim id = yonetici.InsertKalibre(komut, New List(Of KALIBRE) From {kayit})
        Assert.True(id > 0)
        ' Carrying the existing ID turns the call into an update of that row.
        Dim guncel As New KALIBRE With {.ID = id, .MAKKALCIHAZ = "M2", .MAKKALTAR = "20.03.2026", .MAKKALILKKULKOD = "B2", .MAKKALSONKULKOD = "B2", .MAKKALPERIYOD = 6}
        Assert.Equal(id, yonetici.InsertKalibre(komut, New List(Of KALIBRE) From {guncel}))
        Dim okunan = ObredexSqlCore.sqlVeriGetirFirst(Of KALIBRE)("SELECT * FROM TMAKKALHAR WHERE ID=" & id)
        Assert.Equal("M2", okunan.MAKKALCIHAZ)
        Assert.Equal(6, okunan.MAKKALPERIYOD)
        ' The update leaves MAKKALTAR, MAKKALILKKULKOD and MAKKALILKTAR as stored.
        Assert.Equal(#2/13/2026#, CDate(okunan.MAKKALTAR))
        Assert.Equal("A1", okunan.MAKKALILKKULKOD)
        Assert.Equal(#2/13/2026#, okunan.MAKKALILKTAR)
        ' A second blank record is inserted, and the next identity is expected to be one above the
        ' first.
        Dim ikinci = yonetici.InsertKalibre(komut, New List(Of KALIBRE) From {New KALIBRE})
        Assert.Equal(id + 1, ikinci)

        ' Only the given ID is deleted; the row inserted afterwards must remain.
        yonetici.DeleteKalibre(komut, id)
        Assert.Null(ObredexSqlCore.sqlVeriGetirFirst(Of KALIBRE)("SELECT * FROM TMAKKALHAR WHERE ID=" & id))
        Assert.NotNull(ObredexSqlCore.sqlVeriGetirFirst(Of KALIBRE)("SELECT * FROM TMAKKALHAR WHERE ID=" & ikinci))

        ' A command with no connection string is refused.
        Assert.Throws(Of Exception)(Function() yonetici.InsertKalibre(New SqlCommand With {.Connection = New SqlConnection()}, New List(Of KALIBRE)))
    End Sub

    <Fact>
    Public Sub Pickers_FillFromDevicesAndUsers()
        Dim kalibrasyon As New ObredexKalibrasyon
        ' The connection is never opened here; the last assertion of this test checks that each
        ' picker left it closed.
        Dim con As New SqlConnection(sunucu.Baglanti)
        Dim cihaz As New LookUpEdit
        kalibrasyon.LookCihaz(con, Sunucu.Sirket, cihaz)
        Dim cihazlar = CType(cihaz.Properties.DataSource, DataTable)
        ' M2 was seeded before M1, so this order comes from sorting by code, and serino is taken
        ' from MAKSERINO.
        Assert.Equal({"M1", "M2"}, cihazlar.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("id"))))
        Assert.Equal("S-1", cihazlar.Rows(0)("serino"))
        Assert.Equal({"id", "name", "serino"}, cihaz.Properties.Columns.Select(Function(c) c.FieldName))

        Dim kullanici As New LookUpEdit
        ' Unlike KulList, this list includes the inactive user C3.
        kalibrasyon.LookKullanici(con, Sunucu.Master, kullanici)
        Assert.Equal({"A1", "B2", "C3"}, CType(kullanici.Properties.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("id"))))
        ' The user picker hides its id column, while the device grid below keeps its first column
        ' visible.
        Assert.False(kullanici.Properties.Columns(0).Visible)

        Dim cihazGrid As New ObredexKalibrasyon.CihazGrid(con, Sunucu.Sirket)
        Assert.Equal(2, CType(cihazGrid.DataSource, DataTable).Rows.Count)
        Assert.True(cihazGrid.Columns(0).Visible)
        Dim kullaniciGrid As New ObredexKalibrasyon.KullaniciGrid(con, Sunucu.Master)
        ' Zeynep comes first here, so this grid is not in the name order KulList uses.
        Assert.Equal("Zeynep", CType(kullaniciGrid.DataSource, DataTable).Rows(0)("name"))
        Assert.Equal(ConnectionState.Closed, con.State)
    End Sub

    <Fact>
    Public Sub Kararlar_ReplaceTheMeetingsSet_AndComeBackWithTheirCodes()
        ' Each save and read below must give its connection back, or the next one times out.
        TekBaglantiliHavuz()
        Dim toplanti As New ObredexToplanti
        Dim ilk As New TOPKARAR With {.TOPKARTOPID = 50, .TOPKARKONU = "eski"}
        ilk.KARARILG.Add(New TOPKARARILG With {.KARILGKOD = "X", .KARTOPID = 50})
        ' This first save gives meeting 50 one decision with code X, which the next save must
        ' replace.
        toplanti.InsertKarar(New List(Of TOPKARAR) From {ilk}, Nothing, 50)

        Dim karar As New TOPKARAR With {.TOPKARTOPID = 50, .TOPKARKONU = "yeni", .TOPKARBASTAR = #3/1/2026#}
        karar.KARARILG.Add(New TOPKARARILG With {.KARILGKOD = "A", .KARTOPID = 50})
        ' A code that leaves KARTOPID unset is stored under its decision's meeting.
        karar.KARARILG.Add(New TOPKARARILG With {.KARILGKOD = "B"})
        Dim bos As New TOPKARAR With {.TOPKARTOPID = 50, .TOPKARKONU = "kodsuz"}
        ' The second save replaces the meeting's whole set: the earlier decision and its code X
        ' are gone, and the returned value is the ID of the last decision saved.
        Dim sonId = toplanti.InsertKarar(New List(Of TOPKARAR) From {karar, bos}, Nothing, 50)

        Dim kararlar = toplanti.KararGetir(50)
        Assert.Equal({"yeni", "kodsuz"}, kararlar.Select(Function(k) k.TOPKARKONU))
        Assert.Equal(sonId, kararlar(1).TOPKARID)
        ' A decision's codes come back joined with commas in the order they were added; a decision
        ' with none gives an empty string.
        Assert.Equal("A,B", kararlar(0).TOPKARILG)
        Assert.Equal("", kararlar(1).TOPKARILG)
        Assert.Equal(#3/1/2026#, kararlar(0).TOPKARBASTAR)
        ' Only A and B remain under meeting 50: X was removed, and B was stored under 50 although
        ' it left KARTOPID unset.
        Assert.Equal(2, sunucu.Oku("SELECT * FROM TTOPKARARILG WHERE KARTOPID=50").Rows.Count)

        ' A decision with an unset start date fails the save, and the meeting keeps its previous set.
        Dim tarihsiz As New TOPKARAR With {.TOPKARTOPID = 50, .TOPKARBASTAR = Nothing}
        ' The assertions after this expect neither the removal of the old set nor any new insert
        ' to remain after the failure.
        Assert.ThrowsAny(Of Exception)(Function() toplanti.InsertKarar(New List(Of TOPKARAR) From {New TOPKARAR With {.TOPKARTOPID = 50}, tarihsiz}, Nothing, 50))
        Assert.Equal({"yeni", "kodsuz"}, toplanti.KararGetir(50).Select(Function(k) k.TOPKARKONU))
        Assert.Equal(2, sunucu.Oku("SELECT * FROM TTOPKARARILG WHERE KARTOPID=50").Rows.Count)
    End Sub
End Class
