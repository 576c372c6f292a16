' Part of the SQL Server stand-in: one client connection, its TDS messages, and its own SQLite
' connection, so that last_insert_rowid() behaves as SCOPE_IDENTITY().
Imports System.Globalization
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Friend Class Oturum
    Private Const PaketBoyu As Integer = 4096
    Private Shared ReadOnly Gun0 As New Date(1900, 1, 1)
    Private Shared ReadOnly TarihBicimleri As String() = {"yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"}

    Private ReadOnly istemci As TcpClient
    Private ReadOnly akis As NetworkStream
    Private ReadOnly klasor As String
    Private ReadOnly ekliler As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private vtAdi As String
    Private db As SqliteConnection

    Public Sub New(istemci As TcpClient, klasor As String)
        Me.istemci = istemci
        Me.klasor = klasor
        akis = istemci.GetStream()
    End Sub

    Public Sub Calis()
        Try
            Do
                Dim tip As Byte
                Dim veri = MesajOku(tip)
                If veri Is Nothing Then Exit Do
                ' Other message types, such as an attention (cancel) request, are read and dropped
                ' with no reply. SQL Server answers an attention with a DONE token that carries
                ' its attention flag.
                Select Case tip
                    Case &H12
                        ' Pre-login: VERSION, then ENCRYPTION 2 (not supported).
                        Gonder(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2})
                    Case &H10
                        Gonder(Giris(veri))
                    Case &H1
                        Dim basla = BitConverter.ToInt32(veri, 0)
                        Gonder(Calistir(Encoding.Unicode.GetString(veri, basla, veri.Length - basla), New Dictionary(Of String, Object), False))
                    Case &H3
                        Gonder(Rpc(veri))
                    Case &HE
                        Gonder(Islem(veri))
                End Select
            Loop
        Catch ex As Exception
            ' A client that goes away, or a message this stand-in cannot read, ends that session
            ' alone.
            If Not TypeOf ex Is IO.IOException Then Console.Error.WriteLine(ex)
        Finally
            db?.Dispose()
            istemci.Close()
        End Try
    End Sub

    ''' <summary>A whole message, its packets joined; Nothing when the client has gone.</summary>
    Private Function MesajOku(ByRef tip As Byte) As Byte()
        Dim mesaj As New IO.MemoryStream
        Dim baslik(7) As Byte
        Do
            If Not Oku(baslik) Then Return Nothing
            tip = baslik(0)
            Dim govde(baslik(2) * 256 + baslik(3) - 9) As Byte
            If Not Oku(govde) Then Return Nothing
            mesaj.Write(govde, 0, govde.Length)
            If (baslik(1) And 1) = 1 Then Return mesaj.ToArray()
        Loop
    End Function

    Private Function Oku(tampon As Byte()) As Boolean
        Dim alinan = 0
        While alinan < tampon.Length
            Dim n = akis.Read(tampon, alinan, tampon.Length - alinan)
            If n = 0 Then Return False
            alinan += n
        End While
        Return True
    End Function

    ''' <summary>Sends a reply (type 4) in packets of the client's size.</summary>
    Private Sub Gonder(veri As Byte())
        Dim konum = 0
        Dim no = 1
        Do
            Dim parca = Math.Min(PaketBoyu - 8, veri.Length - konum)
            Dim son = konum + parca >= veri.Length
            Dim uzunluk = parca + 8
            Dim baslik As Byte() = {4, CByte(If(son, 1, 0)), CByte(uzunluk >> 8), CByte(uzunluk And &HFF), 0, 0, CByte(no And &HFF), 0}
            akis.Write(baslik, 0, 8)
            akis.Write(veri, konum, parca)
            konum += parca
            no += 1
            If son Then Exit Do
        Loop
    End Sub

    ''' <summary>Login7: the database it names becomes the current one; any login is accepted.</summary>
    Private Function Giris(veri As Byte()) As Byte()
        Dim konum = BitConverter.ToUInt16(veri, 68)
        Dim uzunluk = BitConverter.ToUInt16(veri, 70)
        vtAdi = If(uzunluk = 0, "master", Encoding.Unicode.GetString(veri, konum, uzunluk * 2))
        ' The connection opens in SQLite's default read-write-create mode. A database name with no
        ' file therefore yields a new empty database, instead of the login failure SQL Server
        ' gives for an unknown database.
        db = New SqliteConnection("Data Source=" & DosyaYolu(vtAdi) & ";Pooling=False")
        db.Open()
        Dim y As New TokenYazici
        y.Uzunluklu(&HE3, Sub(t)
                              t.Bayt(7, 5)
                              t.Bayt(TokenYazici.Harmanlama)
                              t.Bayt(0)
                          End Sub)
        y.Uzunluklu(&HE3, Sub(t)
                              t.Bayt(1)
                              t.BMetin(vtAdi)
                              t.BMetin("")
                          End Sub)
        y.Uzunluklu(&HAD, Sub(t)
                              t.Bayt(1, &H74, 0, 0, 4)
                              t.BMetin("SqlServer")
                              t.Bayt(&HF, 0, 7, &HD0)
                          End Sub)
        y.Bitti(&HFD, 0, 0)
        Return y.Tampon.ToArray()
    End Function

    Private Function DosyaYolu(ad As String) As String
        Return IO.Path.Combine(klasor, ad.ToUpperInvariant() & ".db")
    End Function

    ''' <summary>
    ''' A transaction manager request after its ALL_HEADERS: begin (5), commit (7) or rollback (8)
    ''' on the session's SQLite connection, answered with ENVCHANGE 8, 9 or 10 and descriptor 1.
    ''' </summary>
    Private Function Islem(veri As Byte()) As Byte()
        Dim istek = BitConverter.ToUInt16(veri, BitConverter.ToInt32(veri, 0))
        Dim y As New TokenYazici
        Try
            Using komut = db.CreateCommand()
                ' Every request other than begin (5) and commit (7), a savepoint request included,
                ' runs ROLLBACK. The isolation level and transaction descriptor sent by the client
                ' are not read.
                komut.CommandText = If(istek = 5, "BEGIN", If(istek = 7, "COMMIT", "ROLLBACK"))
                komut.ExecuteNonQuery()
            End Using
            y.Uzunluklu(&HE3, Sub(t)
                                  t.Bayt(CByte(istek + 3))
                                  If istek <> 5 Then t.Bayt(0)
                                  t.Bayt(8)
                                  t.I64(1)
                                  If istek = 5 Then t.Bayt(0)
                              End Sub)
            y.Bitti(&HFD, 0, 0)
        Catch ex As SqliteException
            y.Hata(ex.Message)
            y.Bitti(&HFD, 2, 0)
        End Try
        Return y.Tampon.ToArray()
    End Function

    ''' <summary>sp_executesql: @stmt, @params, then the named values.</summary>
    Private Function Rpc(veri As Byte()) As Byte()
        Dim k = BitConverter.ToInt32(veri, 0)
        Dim adUzunlugu = BitConverter.ToUInt16(veri, k)
        k += 2
        ' The procedure name or number is skipped, so every RPC is run as sp_executesql with its
        ' first parameter as the statement. The declarations in the second parameter are
        ' discarded.
        If adUzunlugu = &HFFFF Then
            k += 2
        Else
            k += adUzunlugu * 2
        End If
        k += 2
        Dim sql As String = Nothing
        Dim degerler As New Dictionary(Of String, Object)
        Dim sira = 0
        While k < veri.Length
            Dim ad = Encoding.Unicode.GetString(veri, k + 1, veri(k) * 2)
            k += 1 + veri(k) * 2 + 1
            Dim deger = DegerOku(veri, k)
            If sira = 0 Then
                sql = CStr(deger)
            ElseIf sira > 1 Then
                degerler(ad) = deger
            End If
            sira += 1
        End While
        Return Calistir(sql, degerler, True)
    End Function

    ''' <summary>One parameter's TYPE_INFO and value, for the types the library sends.</summary>
    Private Shared Function DegerOku(veri As Byte(), ByRef k As Integer) As Object
        Dim tip = veri(k)
        Select Case tip
            Case &H26, &H6F
                Dim uzunluk = veri(k + 2)
                k += 3
                Dim baslangic = k
                k += uzunluk
                If uzunluk = 0 Then Return DBNull.Value
                If tip = &H26 Then Return If(uzunluk = 8, BitConverter.ToInt64(veri, baslangic), CObj(BitConverter.ToInt32(veri, baslangic)))
                Dim zaman = Gun0.AddDays(BitConverter.ToInt32(veri, baslangic)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(veri, baslangic + 4) * 10 / 3.0))
                Return zaman.ToString("yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture)
            Case &HE7
                Dim enBuyuk = BitConverter.ToUInt16(veri, k + 1)
                k += 8
                If enBuyuk <> &HFFFF Then
                    Dim uzunluk = BitConverter.ToUInt16(veri, k)
                    k += 2
                    If uzunluk = &HFFFF Then Return DBNull.Value
                    k += uzunluk
                    Return Encoding.Unicode.GetString(veri, k - uzunluk, uzunluk)
                End If
                Dim toplam = BitConverter.ToUInt64(veri, k)
                k += 8
                If toplam = UInt64.MaxValue Then Return DBNull.Value
                Dim metin As New IO.MemoryStream
                Do
                    Dim parca = BitConverter.ToInt32(veri, k)
                    k += 4
                    If parca = 0 Then Exit Do
                    metin.Write(veri, k, parca)
                    k += parca
                Loop
                Return Encoding.Unicode.GetString(metin.ToArray())
            Case &H63
                k += 10
                Dim uzunluk = BitConverter.ToInt32(veri, k)
                k += 4
                If uzunluk < 0 Then Return DBNull.Value
                k += uzunluk
                Return Encoding.Unicode.GetString(veri, k - uzunluk, uzunluk)
            ' This exception is thrown in Rpc, outside Calistir's handler. Any other parameter
            ' type, such as BIT or DECIMAL, therefore ends the whole session instead of producing
            ' an ERROR reply as SQL Server would.
            Case Else
                Throw New NotSupportedException("parameter type 0x" & tip.ToString("X2"))
        End Select
    End Function

    ''' <summary>
    ''' Runs the batch in SQLite and writes its results: a result set a SELECT, a DONE (in an RPC
    ''' DONEINPROC) for each, and an ERROR token with the engine's message when it fails.
    ''' </summary>
    Private Function Calistir(sql As String, degerler As Dictionary(Of String, Object), rpc As Boolean) As Byte()
        Dim y As New TokenYazici
        Dim bitis As Byte = If(rpc, &HFF, &HFD)
        Dim devam = If(rpc, 1, 0)
        Dim sayi = -1
        Dim hata = 0
        Try
            Using komut = db.CreateCommand()
                komut.CommandText = Cevir(sql)
                For Each d In degerler
                    komut.Parameters.AddWithValue(d.Key, d.Value)
                Next
                Using okuyucu = komut.ExecuteReader()
                    Dim onceki = 0
                    Do
                        If okuyucu.FieldCount > 0 Then
                            If okuyucu.RecordsAffected > onceki Then
                                y.Bitti(bitis, &H11, okuyucu.RecordsAffected - onceki)
                                onceki = okuyucu.RecordsAffected
                            End If
                            SonucYaz(y, okuyucu, bitis)
                        End If
                    Loop While okuyucu.NextResult()
                    If okuyucu.RecordsAffected >= 0 Then sayi = okuyucu.RecordsAffected - onceki
                End Using
            End Using
        Catch ex As Exception
            y.Hata(If(TypeOf ex Is SqliteException, CType(ex, SqliteException).Message.Replace("SQLite Error " & CType(ex, SqliteException).SqliteErrorCode & ": ", ""), ex.Message))
            hata = 2
            sayi = -1
        End Try
        y.Bitti(bitis, devam Or hata Or If(sayi >= 0, &H10, 0), Math.Max(sayi, 0))
        If rpc Then
            y.Bayt(&H79)
            y.I32(0)
            y.Bitti(&HFE, hata, 0)
        End If
        Return y.Tampon.ToArray()
    End Function

    ''' <summary>
    ''' COLMETADATA, the rows, then DONE with their count. Columns declared INT come back as INT
    ''' and DATETIME as DATETIME (the text the library stores is read as a date); the rest as
    ''' NVARCHAR(MAX).
    ''' </summary>
    Private Shared Sub SonucYaz(y As TokenYazici, okuyucu As SqliteDataReader, bitis As Byte)
        Dim n = okuyucu.FieldCount
        Dim turler(n - 1) As Char
        Dim satirlar As New List(Of Object())
        ' The types are read at the first row, where an expression has one.
        Dim satirVar = okuyucu.Read()
        For i = 0 To n - 1
            Dim tur As String = ""
            Try
                tur = okuyucu.GetDataTypeName(i).ToUpperInvariant()
            Catch ex As Exception
                ' An expression with no row to look at has no type: it goes as text.
            End Try
            ' Column types are reduced to three. Any type name containing INT goes out as a 4-byte
            ' INT, any containing DATE as DATETIME, and everything else, BIT and decimals
            ' included, as NVARCHAR(MAX).
            turler(i) = If(tur.Contains("INT"), "I"c, If(tur.Contains("DATE"), "D"c, "S"c))
        Next
        While satirVar
            Dim satir(n - 1) As Object
            okuyucu.GetValues(satir)
            satirlar.Add(satir)
            satirVar = okuyucu.Read()
        End While
        y.Bayt(&H81)
        y.U16(n)
        For i = 0 To n - 1
            y.I32(0)
            y.Bayt(9, 0)
            Select Case turler(i)
                Case "I"c : y.Bayt(&H26, 4)
                Case "D"c : y.Bayt(&H6F, 8)
                Case Else
                    y.Bayt(&HE7, &HFF, &HFF)
                    y.Bayt(TokenYazici.Harmanlama)
            End Select
            y.BMetin(okuyucu.GetName(i))
        Next
        For Each satir In satirlar
            y.Bayt(&HD1)
            For i = 0 To n - 1
                Dim deger = satir(i)
                Dim bos = deger Is Nothing OrElse deger Is DBNull.Value
                Select Case turler(i)
                    Case "I"c
                        If bos Then
                            y.Bayt(0)
                        Else
                            y.Bayt(4)
                            y.I32(System.Convert.ToInt32(deger, CultureInfo.InvariantCulture))
                        End If
                    Case "D"c
                        If bos Then
                            y.Bayt(0)
                        Else
                            Dim zaman = Date.ParseExact(System.Convert.ToString(deger, CultureInfo.InvariantCulture), TarihBicimleri, CultureInfo.InvariantCulture, DateTimeStyles.None)
                            y.Bayt(8)
                            y.I32(CInt((zaman.Date - Gun0).TotalDays))
                            y.I32(CInt(Math.Round(zaman.TimeOfDay.TotalMilliseconds * 0.3)))
                        End If
                    Case Else
                        If bos Then
                            y.I64(-1)
                        Else
                            y.Plp(Encoding.Unicode.GetBytes(System.Convert.ToString(deger, CultureInfo.InvariantCulture)))
                        End If
                End Select
            Next
        Next
        y.Bitti(bitis, &H11, satirlar.Count)
    End Sub

    ''' <summary>
    ''' The T-SQL that the library and its schema use, in SQLite's terms: NAME..TABLE (another
    ''' database is attached from its file), WITH(NOLOCK), SCOPE_IDENTITY() also on the line after
    ''' a VALUES(...) with no semicolon, IDENTITY columns and (MAX) lengths.
    ''' </summary>
    Private Function Cevir(sql As String) As String
        Dim s = Regex.Replace(sql, "\bWITH\s*\(\s*NOLOCK\s*\)", "", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\)(\s*\n\s*SELECT\s+CAST\s*\(\s*SCOPE_IDENTITY)", ");$1", RegexOptions.IgnoreCase)
        ' last_insert_rowid() keeps the connection's last insert across batches. SCOPE_IDENTITY()
        ' gives NULL in a scope with no insert of its own.
        s = Regex.Replace(s, "\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bINT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\(\s*MAX\s*\)", "", RegexOptions.IgnoreCase)
        Return Regex.Replace(s, "\b(\w+)\.\.(\w+)", Function(m)
                                                         Dim ad = m.Groups(1).Value
                                                         If String.Equals(ad, vtAdi, StringComparison.OrdinalIgnoreCase) Then Return m.Groups(2).Value
                                                         If ekliler.Add(ad) Then
                                                             Using ekle = db.CreateCommand()
                                                                 ' ATTACH creates an empty file when none exists, so
                                                                 ' an unknown database name gives an empty schema
                                                                 ' rather than an error.
                                                                 ekle.CommandText = "ATTACH DATABASE @dosya AS """ & ad & """"
                                                                 ekle.Parameters.AddWithValue("@dosya", DosyaYolu(ad))
                                                                 ekle.ExecuteNonQuery()
                                                             End Using
                                                         End If
                                                         Return """" & ad & """." & m.Groups(2).Value
                                                     End Function)
    End Function
End Class
