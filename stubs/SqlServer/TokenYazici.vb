' Part of the SQL Server stand-in: writes TDS tokens, little-endian, into one reply.
Imports System.Text

Friend Class TokenYazici
    Public ReadOnly Tampon As New IO.MemoryStream
    Private ReadOnly yazici As New IO.BinaryWriter(Tampon, Encoding.Unicode)
    ''' <summary>The collation sent with the login and with every string column.</summary>
    Public Shared ReadOnly Harmanlama As Byte() = {&H1F, &H4, &HD0, 0, 0}

    Public Sub Bayt(ParamArray degerler As Byte())
        yazici.Write(degerler)
    End Sub

    Public Sub U16(deger As Integer)
        yazici.Write(CUShort(deger))
    End Sub

    Public Sub I32(deger As Integer)
        yazici.Write(deger)
    End Sub

    Public Sub I64(deger As Long)
        yazici.Write(deger)
    End Sub

    ''' <summary>A byte of length in characters, then the UTF-16 text.</summary>
    Public Sub BMetin(metin As String)
        Bayt(CByte(metin.Length))
        yazici.Write(Encoding.Unicode.GetBytes(metin))
    End Sub

    ''' <summary>A USHORT of length in characters, then the UTF-16 text.</summary>
    Public Sub UsMetin(metin As String)
        U16(metin.Length)
        yazici.Write(Encoding.Unicode.GetBytes(metin))
    End Sub

    ''' <summary>A token with a USHORT length before its body.</summary>
    Public Sub Uzunluklu(token As Byte, govde As Action(Of TokenYazici))
        Dim ic As New TokenYazici
        govde(ic)
        Bayt(token)
        U16(CInt(ic.Tampon.Length))
        yazici.Write(ic.Tampon.ToArray())
    End Sub

    ''' <summary>DONE, DONEPROC or DONEINPROC with its status and row count.</summary>
    Public Sub Bitti(token As Byte, durum As Integer, sayi As Long)
        Bayt(token)
        U16(durum)
        U16(0)
        I64(sayi)
    End Sub

    Public Sub Hata(mesaj As String)
        Uzunluklu(&HAA, Sub(t)
                            t.I32(50000)
                            t.Bayt(1, 16)
                            t.UsMetin(mesaj)
                            t.BMetin("SqlServer")
                            t.BMetin("")
                            t.I32(1)
                        End Sub)
    End Sub

    ''' <summary>A PLP value: total length, one chunk, then the zero terminator.</summary>
    Public Sub Plp(veri As Byte())
        I64(veri.Length)
        If veri.Length > 0 Then
            I32(veri.Length)
            yazici.Write(veri)
        End If
        I32(0)
    End Sub
End Class
