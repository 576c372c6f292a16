Imports System.Data.SqlClient

''' <summary>
''' Starts the SQL Server stand-in on a free port with an empty folder, applies LanlaTro's schema
''' to the company database SIRKET and the master database YONETIM, and writes the data the
''' database tests read.
''' </summary>
Public Class Sunucu
    Implements IDisposable

    ''' <summary>
    ''' The two database names; the server keeps one database file per name in its folder.
    ''' </summary>
    Public Const Sirket As String = "SIRKET"
    Public Const Master As String = "YONETIM"
    Private ReadOnly islem As Process
    ''' <summary>
    ''' A new folder for each fixture, removed again in Dispose.
    ''' </summary>
    Private ReadOnly klasor As String = IO.Path.Combine(IO.Path.GetTempPath(), "lanlatro-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Baglanti As String

    Public Sub New()
        Dim cikti As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Dim kok = cikti
        ' Walks up from the test output folder until it reaches the folder holding the solution
        ' file.
        While Not IO.File.Exists(IO.Path.Combine(kok.FullName, "LanlaTro.slnx"))
            kok = kok.Parent
        End While
        ' The output folder sits at bin/CONFIG/net10.0, so its parent's name, such as Release,
        ' selects the server build of the same configuration.
        Dim sunucu = IO.Path.Combine(kok.FullName, "stubs", "SqlServer", "bin", cikti.Parent.Name, "net10.0", "SqlServer.dll")
        ' Port 0 lets the server take any free port; standard output is redirected so its first
        ' line can be read.
        islem = Process.Start(New ProcessStartInfo("dotnet", $"""{sunucu}"" 0 ""{klasor}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The server's first line ends with ",PORT", so the text after the last comma is the port.
        Dim port = islem.StandardOutput.ReadLine().Split(","c).Last()
        ' With the company database as Initial Catalog, unqualified table names in Ekle and in the
        ' tests reach SIRKET.
        Baglanti = $"Data Source=127.0.0.1,{port};Initial Catalog={Sirket};User ID=sa;Password=test"
        ' Each schema is applied to its own database before any rows are inserted.
        Uygula(Sirket, "Sirket.sql")
        Uygula(Master, "Master.sql")

        For Each kul In {({"A1", "Zeynep", 1}), ({"B2", "Ali", 1}), ({"C3", "Mert", 0})}
            Ekle($"{Master}..TKULDETAY", "KULKOD,KULADI,KULFLAG", kul)
        Next
        ' M2 is inserted before M1, so a list sorted by code shows a different order from
        ' insertion.
        Ekle("TMAKINE", "MAKKOD,MAKADI,MAKSERINO", "M2", "Kumpas", "S-2")
        Ekle("TMAKINE", "MAKKOD,MAKADI,MAKSERINO", "M1", "Terazi", "S-1")
        Ekle("TTOPTANYER", "TOPYERID", 3)
        Ekle("TTOPTANYER", "TOPYERID", 4)
        Ekle("TTOPLANTI", "TOPID,TOPYERI,TOPKONU,TOPILKTAR", 10, 3, "Plan", #12/1/2026#)
        ' Place 99 has no TTOPTANYER row, and this meeting's TOPILKTAR is a month earlier than
        ' meeting 10's.
        Ekle("TTOPLANTI", "TOPID,TOPYERI,TOPKONU,TOPILKTAR", 11, 99, "Denetim", #11/1/2026#)
        ' Each array gives ID, meeting, state, type and user, in that column order.
        For Each ilg In {({1, 10, 0, 1, "A1"}), ({2, 10, 1, 0, "A1"}), ({3, 10, 0, 0, "B2"}), ({4, 11, 0, 0, "A1"})}
            Ekle("TTOPLANTIILG", "TOPILGID,TOPILGFISID,TOPILGDURUM,TOPILGTIPI,TOPILGKULKOD", ilg)
        Next
    End Sub

    ''' <summary>Sets ObredexCommon.Islemler as the host program does, on an open connection.</summary>
    Public Sub HostAyarla()
        ' The connection is opened and kept open for the test's whole run.
        Dim con As New SqlConnection(Baglanti)
        con.Open()
        ObredexCommon.Islemler.Command = con.CreateCommand()
        ObredexCommon.Islemler.SirketName = Sirket
        ObredexCommon.Islemler.MasterName = Master
        ObredexCommon.Islemler.KulKod = "A1"
        ObredexCommon.Islemler.ApplicationName = "LanlaTro tests"
    End Sub

    Private Sub Uygula(veritabani As String, dosya As String)
        Dim kurucu As New SqlConnectionStringBuilder(Baglanti) With {.InitialCatalog = veritabani}
        ' The schema file is read from the Schema folder next to the test binaries and sent as one
        ' batch on its own connection.
        Calistir(kurucu.ConnectionString, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema", dosya)))
    End Sub

    ''' <summary>Inserts one row, its values as parameters.</summary>
    Public Sub Ekle(tablo As String, kolonlar As String, ParamArray degerler As Object())
        ' The placeholders @P0, @P1 and so on match the names Calistir gives the parameters.
        Dim adlar = Enumerable.Range(0, degerler.Length).Select(Function(i) "@P" & i)
        Calistir(Baglanti, $"INSERT INTO {tablo}({kolonlar}) VALUES({String.Join(",", adlar)})", degerler)
    End Sub

    Public Function Oku(sql As String) As DataTable
        Dim tablo As New DataTable
        ' Fill opens and closes the adapter's own connection.
        Using da As New SqlDataAdapter(sql, Baglanti)
            da.Fill(tablo)
        End Using
        Return tablo
    End Function

    Private Shared Sub Calistir(baglanti As String, sql As String, ParamArray degerler As Object())
        ' Each call opens its own connection and disposes it at the end of the block.
        Using con As New SqlConnection(baglanti), cmd As New SqlCommand(sql, con)
            For i = 0 To degerler.Length - 1
                cmd.Parameters.AddWithValue("@P" & i, degerler(i))
            Next
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server process is stopped first, then pooled connections to it are dropped, and only
        ' then is the folder with its database files removed.
        islem.Kill()
        islem.WaitForExit()
        SqlConnection.ClearAllPools()
        IO.Directory.Delete(klasor, True)
    End Sub
End Class
