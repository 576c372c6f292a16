' Writes document activity rows into TDOCAKT of the company database and reads them back by
' reference number and code, both through one SqlCommand passed in. The constructor opens that
' command's connection if it is closed, so later calls run on it. SetAktivite reports its errors
' through Msg.Hata and does not throw, while GetAktivite rethrows to its caller.
Imports System.Data.SqlClient
Imports ObredexCommon
Imports ObredexCommon.Obredex
Imports ObredexCommon.Obredex.Editors

Namespace Obredex.Doc
''' <summary>Aktivite kaydetmek için kullanılan sınıf</summary>
Public Class Aktivite

    Private Command As SqlCommand

    Private Msg As New ObredexCommon.Obredex.Editors.Messages(ObredexCommon.Islemler.ApplicationName)
    Public Sub New(_Command As SqlCommand)
        Command = _Command
        ' Command.Connection must already be assigned; it is left open for the lifetime of this
        ' object.
        If Command.Connection.State = ConnectionState.Closed Then Command.Connection.Open()
    End Sub
    Public Sub SetAktivite(mdl As Enums.Modul, _Type As Enums.AktiviteType, Id As Integer, Kod As String, Aciklama As String, TamamlamaMesaji As String, _KulKod As String, _Tarih As Date)
        Try
            Dim tar As String
            ' A year-1 date (the Date default) or a year-1900 placeholder is replaced by today,
            ' and any other date is written as yyyyMMdd with no time part.
            tar = (If(IsNothing(_Tarih), Now, If(_Tarih.Year = 1900 Or _Tarih.Year = 1, Now(), _Tarih))).ToString("yyyyMMdd")
            Command.Parameters.Clear()
            Command.CommandText = "INSERT INTO " & ObredexCommon.Islemler.SirketName & "..TDOCAKT([DOCAKTMODUL], [DOCAKTREFNO], [DOCAKTKOD],
[DOCAKTTAR], [DOCAKTTIPI], [DOCAKTACIKLAMA], [DOCAKTOKMSG], [DOCAKTILKKULKOD], [DOCAKTILKTAR])
VALUES(@MODUL,@REFNO,@KOD,@TAR,@TIP,@ACIKLAMA,@OKMSG,@KULKOD,@ILKTAR)"
            ' Numeric values are passed as their decimal text.
            Command.Parameters.AddWithValue("@MODUL", CStr(CInt(mdl)))
            Command.Parameters.AddWithValue("@REFNO", CStr(Id))
            Command.Parameters.AddWithValue("@KOD", If(Kod, String.Empty))
            Command.Parameters.AddWithValue("@TAR", tar)
            Command.Parameters.AddWithValue("@TIP", CStr(CInt(_Type)))
            Command.Parameters.AddWithValue("@ACIKLAMA", If(Aciklama, String.Empty))
            Command.Parameters.AddWithValue("@OKMSG", If(TamamlamaMesaji, String.Empty))
            Command.Parameters.AddWithValue("@KULKOD", If(_KulKod, String.Empty))
            ' ILKTAR records the current date and time of insertion, unlike TAR, which has only
            ' the date.
            Command.Parameters.AddWithValue("@ILKTAR", Date.Now.ToString("yyyyMMdd HH:mm:ss"))
            Command.ExecuteNonQuery()

        Catch ex As Exception
            ' The failure is shown to the user and swallowed, so the caller cannot tell that the
            ' insert did not happen.
            Msg.Hata(ex)
        End Try

    End Sub

    Public Function GetAktivite(AktRefNo As Integer, AktKod As String) As DataTable
        Try
            Dim _Table As New DataTable
            Command.Parameters.Clear()
            ' DOCAKTMODUL is not filtered, so rows from both modules that share a reference number
            ' and code come back together.
            Command.CommandText = $"SELECT * FROM {ObredexCommon.Islemler.SirketName}..TDOCAKT WHERE DOCAKTREFNO=@REFNO AND DOCAKTKOD=@KOD"
            Command.Parameters.AddWithValue("@REFNO", CStr(AktRefNo))
            Command.Parameters.AddWithValue("@KOD", If(AktKod, String.Empty))
            ' Fill leaves an already-open connection open.
            Dim da As New SqlClient.SqlDataAdapter(Command)
            da.Fill(_Table)
            Return _Table
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
