' The host program's part, and no more: it takes the connection string of the company database
' from its command line, applies LanlaTro's schema, sets ObredexCommon.Islemler, writes a little
' data and prints what a few of LanlaTro's jobs give back.
Imports LanlaTro

Module Program
    Const MasterName As String = "YONETIM"

    ''' <summary>
    ''' The catalog in the given connection string is replaced by veritabani, so the same server and
    ''' login reach both the company and the master database. The whole file is sent as a single
    ''' command, so a script containing GO separators would fail, because GO is not T-SQL.
    ''' </summary>
    Sub SemaUygula(baglanti As String, veritabani As String, dosya As String)
        Dim kurucu As New SqlConnectionStringBuilder(baglanti) With {.InitialCatalog = veritabani}
        Using con As New SqlConnection(kurucu.ConnectionString), cmd As New SqlCommand(IO.File.ReadAllText(dosya), con)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Sub Yaz(cmd As SqlCommand, sql As String, ParamArray degerler As Object())
        cmd.Parameters.Clear()
        cmd.CommandText = sql
        For i = 0 To degerler.Length - 1
            cmd.Parameters.AddWithValue("@P" & i, degerler(i))
        Next
        cmd.ExecuteNonQuery()
    End Sub

    Sub Main(args As String())
        ' The connection string is the first argument and is required. Without it, args(0) throws
        ' before anything runs.
        Dim baglanti = args(0)
        Dim sirket = New SqlConnectionStringBuilder(baglanti).InitialCatalog
        Dim sema = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema")
        SemaUygula(baglanti, sirket, IO.Path.Combine(sema, "Sirket.sql"))
        ' The company schema is applied first, then the master schema. The master database is
        ' reached by the fixed catalog name YONETIM, on the same server as the company database.
        SemaUygula(baglanti, MasterName, IO.Path.Combine(sema, "Master.sql"))

        Dim con As New SqlConnection(baglanti)
        con.Open()
        ' This shared state is set before any LanlaTro call below. The command stays bound to con,
        ' so con must remain open until the last call.
        ObredexCommon.Islemler.Command = con.CreateCommand()
        ObredexCommon.Islemler.SirketName = sirket
        ObredexCommon.Islemler.MasterName = MasterName
        ObredexCommon.Islemler.KulKod = "AYSE"
        ObredexCommon.Islemler.ApplicationName = "LanlaTro example"

        Dim cmd = con.CreateCommand()
        ' This row goes into the master database through the YONETIM..TKULDETAY name. The inserts
        ' that follow go to the connection's own company catalog.
        Yaz(cmd, $"INSERT INTO {MasterName}..TKULDETAY(KULKOD,KULADI,KULDEPARTMAN,KULMAIL,KULFLAG) VALUES(@P0,@P1,@P2,@P3,1)", "AYSE", "Ayşe Kaya", "Kalite", "ayse@example.com")
        Yaz(cmd, "INSERT INTO TTOPTANYER(TOPYERID) VALUES(@P0)", 3)
        ' The first meeting date is given as yyyyMMdd text. Meeting 10 and place 3 are the keys
        ' that ToplantiGetir(10) and KararGetir(10) read back below.
        Yaz(cmd, "INSERT INTO TTOPLANTI(TOPID,TOPYERI,TOPKONU,TOPILKTAR) VALUES(@P0,@P1,@P2,@P3)", 10, 3, "Kalibrasyon planı", "20261201")
        ' This makes AYSE, the KulKod set above, a participant of meeting 10. The participant
        ' count printed on the next lines relies on this row.
        Yaz(cmd, "INSERT INTO TTOPLANTIILG(TOPILGID,TOPILGFISID,TOPILGDURUM,TOPILGTIPI,TOPILGKULKOD) VALUES(@P0,@P1,0,0,@P2)", 1, 10, "AYSE")

        For Each kul As DataRow In KulList().Rows
            Console.WriteLine($"user: {kul("KULKOD")} {kul("KULADI")} ({kul("KULDEPARTMAN")})")
        Next
        Dim toplanti = ToplantiGetir(10)
        Console.WriteLine($"meeting {toplanti.TOPID}: {toplanti.TOPKONU} at place {toplanti.TTOPTANYER.TOPYERID}, {toplanti.TOPLANTIILG.Count} participant(s), opened {toplanti.TOPILKTAR:yyyy-MM-dd}")
        Console.WriteLine($"pending invitations of {ObredexCommon.Islemler.KulKod}: {KullaniciTopkatilimList().Count}")

        Dim aktivite As New Obredex.Doc.Aktivite(ObredexCommon.Islemler.Command)
        aktivite.SetAktivite(Obredex.Doc.Enums.Modul.Dosya, Obredex.Doc.Enums.AktiviteType.Onaylandi, 7, "DOC-7", "Onaylandı", "", "AYSE", Nothing)
        For Each akt As DataRow In aktivite.GetAktivite(7, "DOC-7").Rows
            Console.WriteLine($"activity on DOC-7: type {akt("DOCAKTTIPI")}, module {akt("DOCAKTMODUL")}, day {akt("DOCAKTTAR"):yyyy-MM-dd}")
        Next

        ' MAKKALTAR is given as day.month.year text rather than as yyyyMMdd.
        Dim kalibre As New KALIBRE With {.MAKKALCIHAZ = "TERAZI-1", .MAKKALTAR = "13.02.2026", .MAKKALPERIYOD = 12}
        Console.WriteLine($"calibration record saved with ID {New ManageKalibre().InsertKalibre(cmd, New List(Of KALIBRE) From {kalibre})}")

        Dim toplantiIslemleri As New ObredexToplanti
        Dim karar As New TOPKARAR With {.TOPKARTOPID = 10, .TOPKARKONU = "Terazi yeniden kalibre edilecek"}
        karar.KARARILG.Add(New TOPKARARILG With {.KARILGKOD = "TERAZI-1", .KARTOPID = 10})
        karar.KARARILG.Add(New TOPKARARILG With {.KARILGKOD = "TERAZI-2", .KARTOPID = 10})
        toplantiIslemleri.InsertKarar(New List(Of TOPKARAR) From {karar}, Nothing, 10)
        For Each k In toplantiIslemleri.KararGetir(10)
            Console.WriteLine($"decision {k.TOPKARID}: {k.TOPKARKONU} [{k.TOPKARILG}]")
        Next
        con.Close()
    End Sub
End Module
