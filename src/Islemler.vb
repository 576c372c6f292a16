' Turns DataTable rows into typed objects, records activity rows through a caller-supplied
' SqlCommand, and offers shared lists and query helpers for users, meeting places, meetings and
' invitations. For both the list and the single-row conversion, a case-insensitive column map is
' built first and DataRowToObject is then called for each row. DataRowToObject fills each writable
' public property whose name matches a column, converting the value with DonusturDeger. Only
' DataTableToList reuses reflected properties through the shared PropertyCache. The meeting
' helpers run separate queries and attach meeting places and participants in memory.
Imports System.Data
Imports System.Data.SqlClient
Imports ObredexCommon
Imports System.Collections.Concurrent
Imports System.Reflection
Module HelperList
    ''' <summary>
    ''' Keyed by target type, so reflection runs once per type across all DataTableToList calls.
    ''' Concurrent callers can share the cache, though GetOrAdd may run the factory more than once
    ''' in a race.
    ''' </summary>
    Private ReadOnly PropertyCache As New ConcurrentDictionary(Of Type, PropertyInfo())()
    Public Function DataTableToList(Of T As {Class, New})(table As DataTable) As List(Of T)
        Dim list As New List(Of T)
        ' A null or empty table gives an empty list, never Nothing.
        If table Is Nothing OrElse table.Rows.Count = 0 Then Return list
        Dim properties = PropertyCache.GetOrAdd(GetType(T), Function(tp) tp.GetProperties(BindingFlags.Public Or BindingFlags.Instance))
        ' OrdinalIgnoreCase lets a property named KulKod match a column named KULKOD.
        Dim columnMap As New Dictionary(Of String, DataColumn)(StringComparer.OrdinalIgnoreCase)
        For Each col As DataColumn In table.Columns
            columnMap(col.ColumnName) = col
        Next
        For Each row As DataRow In table.Rows
            list.Add(DataRowToObject(Of T)(row, properties, columnMap))
        Next
        Return list
    End Function

    Friend Function DataRowToObject(Of T As {Class, New})(row As DataRow, properties As IEnumerable(Of PropertyInfo), columnMap As Dictionary(Of String, DataColumn)) As T
        Dim obj As New T
        For Each prop As PropertyInfo In properties
            ' Read-only properties, and properties with no matching column, keep whatever the
            ' parameterless constructor set.
            If Not prop.CanWrite OrElse Not columnMap.ContainsKey(prop.Name) Then Continue For
            Dim value As Object = row(prop.Name)
            ' DBNull leaves the property at its default instead of assigning Nothing, so an
            ' Integer property stays 0.
            If value Is DBNull.Value Then Continue For
            ' A value that cannot be converted fails the read instead of leaving the default.
            prop.SetValue(obj, DonusturDeger(value, prop.PropertyType), Nothing)
        Next
        Return obj
    End Function

    Friend Function DonusturDeger(value As Object, hedefTip As Type) As Object
        If value Is Nothing OrElse value Is DBNull.Value Then Return Nothing
        ' A Nullable(Of Integer) target is converted as Integer, and the boxed result can be
        ' assigned to the nullable property.
        Dim underlying As Type = If(Nullable.GetUnderlyingType(hedefTip), hedefTip)
        ' An Int32 value going to an Integer property is returned unchanged, while the string "5"
        ' going to an Integer property falls through to ChangeType.
        If underlying.IsAssignableFrom(value.GetType()) Then Return value
        If underlying.IsEnum Then
            ' Numbers and numeric text are both accepted through Convert.ToInt32, and any integer
            ' becomes an enum value even if no member has it; for example, 2 going to AktiviteType
            ' gives Duzenleme.
            Return [Enum].ToObject(underlying, Convert.ToInt32(value))
        ElseIf underlying Is GetType(Guid) Then
            ' Guids are parsed from text because ChangeType cannot produce a Guid from a string;
            ' malformed text throws FormatException.
            Return Guid.Parse(value.ToString())
        Else
            ' ChangeType converts strings with the current culture and throws InvalidCastException
            ' when the value is not IConvertible.
            Return Convert.ChangeType(value, underlying)
        End If
    End Function
End Module
Module HelperFirst
    Public Function DataTableToFirst(Of T As {Class, New})(table As DataTable) As T
        ' Only the first row is read, and the properties are reflected on every call rather than
        ' taken from PropertyCache.
        If table Is Nothing OrElse table.Rows.Count = 0 Then Return Nothing
        Dim properties = GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance)
        Dim columnMap As New Dictionary(Of String, DataColumn)(StringComparer.OrdinalIgnoreCase)
        For Each col As DataColumn In table.Columns
            columnMap(col.ColumnName) = col
        Next
        Return DataRowToObject(Of T)(table.Rows(0), properties, columnMap)
    End Function
End Module

''' <summary>Kaliteye özel işlemler için kullanılan sınıf</summary>
Public Class IslAktivite

    ''' <summary>
    ''' Create neither opens nor closes this command's connection, so the caller must supply it
    ''' already open.
    ''' </summary>
    Dim Command As SqlCommand
    Dim Con As New ObredexCommon.Obredex.Convert

    Public Sub New(_cmd As SqlCommand)
        Command = _cmd
    End Sub

    Public Sub Create(mdl As LanlaTro.Obredex.Doc.Enums.Modul, _Type As Integer, Aciklama As String, KulKod As String, RefNo As Integer, Kod As String, _OkMesaj As String, _RevNo As String)
        Try
            ' Clearing the parameters lets the same command be reused after earlier statements
            ' without duplicate parameter names.
            Command.Parameters.Clear()
            ' The table name has no database prefix, so the row goes to the connection's current
            ' database.
            Command.CommandText = "INSERT INTO TDOCAKT(DOCAKTMODUL,DOCAKTREFNO,DOCAKTKOD,DOCAKTTAR,DOCAKTTIPI,DOCAKTACIKLAMA,
DOCAKTOKMSG,DOCAKTILKKULKOD,DOCAKTILKTAR,DOCAKTREVNO) 
VALUES(@MODUL,@REFNO,@KOD,@TAR,@TIP,@ACIKLAMA,@OKMSG,@KULKOD,@ILKTAR,@REVNO)"
            Command.Parameters.AddWithValue("@MODUL", CInt(mdl))
            Command.Parameters.AddWithValue("@REFNO", RefNo)
            ' Nothing strings are stored as empty text rather than NULL.
            Command.Parameters.AddWithValue("@KOD", If(Kod, String.Empty))
            Command.Parameters.AddWithValue("@TAR", Con.DateToSting(Now))
            Command.Parameters.AddWithValue("@TIP", _Type)
            Command.Parameters.AddWithValue("@ACIKLAMA", If(Aciklama, String.Empty))
            Command.Parameters.AddWithValue("@OKMSG", If(_OkMesaj, String.Empty))
            Command.Parameters.AddWithValue("@KULKOD", If(KulKod, String.Empty))
            Command.Parameters.AddWithValue("@ILKTAR", Con.DateToSting(Now, True))
            Command.Parameters.AddWithValue("@REVNO", If(_RevNo, String.Empty))

            Command.ExecuteNonQuery()
        Catch ex As Exception
            ' Rethrowing keeps the original stack trace and leaves failure handling to the caller.
            Throw

        End Try
    End Sub
End Class
Public Module Islemler

    Public geceliRoot As String = ObredexCommon.Islemler.Path.KaliteDocumentPath
    ''' <summary>
    ''' These lists are shared process-wide, and nothing in this file fills them.
    ''' </summary>
    Public KullaniciYetkileri As New List(Of FOLYET)
    Public KullaniciYetkiliOlduguKalsorler As New List(Of FOLDER)
    Public KullaniciDokumanlari As New List(Of DOCUMENT)
    Public KullaniciListesi As New List(Of TKULDETAY)
    ''' <summary>Kullanıcı listesini verir</summary>
    Public Function KulList() As DataTable
        Try
            ' A separate connection is opened from the shared command's connection string, so that
            ' command is left untouched; the Using blocks close it even on an early Return.
            Using _Conn As New SqlConnection(ObredexCommon.Islemler.Command.Connection.ConnectionString)
                If _Conn.State = ConnectionState.Closed Then _Conn.Open()
                Using _Comm As New SqlCommand
                    _Comm.Connection = _Conn
                    ' Only users with KULFLAG=1 are returned, sorted by name, from the database
                    ' named by MasterName.
                    _Comm.CommandText = "Select KULKOD,KULADI,KULDEPARTMAN,KULMAIL FROM " & ObredexCommon.Islemler.MasterName & "..TKULDETAY WITH(NOLOCK) WHERE KULFLAG=1 ORDER BY KULADI"
                    Using da As New SqlClient.SqlDataAdapter(_Comm)
                        Dim _Table As New DataTable
                        da.Fill(_Table)
                        Return _Table
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>Toplantı yerlerini veren liste metodu</summary>
    Function ToplantiYerleriniListele() As List(Of TTOPTANYER)
        Dim MySQL As String = "Select  * FROM  " & ObredexCommon.Islemler.SirketName & "..TTOPTANYER With(NOLOCK)"
        Return ObredexSqlCore.sqlVeriGetirList(Of TTOPTANYER)(MySQL)
    End Function
    ''' <summary>Toplantıları listelemek için Sql sorgu</summary>

    Public Function ToplantiListesi() As List(Of TOPLANTI)
        ' Meetings and places are loaded with two queries and joined in memory, so a meeting whose
        ' TOPYERI matches no TOPYERID gets Nothing as its place.
        Dim Toplantilar As List(Of TOPLANTI) = ObredexSqlCore.sqlVeriGetirList(Of TOPLANTI)($"Select * FROM {ObredexCommon.Islemler.SirketName}..TTOPLANTI With(NOLOCK) ORDER BY TOPILKTAR")
        Dim ToplantiYerleri As List(Of TTOPTANYER) = ObredexSqlCore.sqlVeriGetirList(Of TTOPTANYER)($"Select * FROM {ObredexCommon.Islemler.SirketName}..TTOPTANYER With(NOLOCK)")
        If Toplantilar IsNot Nothing Then
            For Each tp In Toplantilar
                tp.TTOPTANYER = ToplantiYerleri.FirstOrDefault(Function(t) t.TOPYERID = tp.TOPYERI)
            Next
        End If
        Return Toplantilar
    End Function
    Public Function ToplantiGetir(Id As Integer) As TOPLANTI
        Dim _doc As TOPLANTI
        _doc = ObredexSqlCore.sqlVeriGetirFirst(Of TOPLANTI)($"Select * FROM {ObredexCommon.Islemler.SirketName}..TTOPLANTI With(NOLOCK) WHERE TOPID='{Id}'")
        ' An unknown Id gives Nothing, as sqlVeriGetirFirst does.
        If _doc Is Nothing Then Return Nothing
        ' The place and the participants are loaded with separate queries keyed on the meeting's
        ' own fields.
        _doc.TTOPTANYER = ObredexSqlCore.sqlVeriGetirFirst(Of TTOPTANYER)($"SELECT * FROM {ObredexCommon.Islemler.SirketName}..TTOPTANYER WITH(NOLOCK) WHERE TOPYERID='{_doc.TOPYERI}'")
        _doc.TOPLANTIILG = ObredexSqlCore.sqlVeriGetirList(Of TOPLANTIILG)($"SELECT * FROM {ObredexCommon.Islemler.SirketName}..TTOPLANTIILG WITH(NOLOCK) WHERE TOPILGFISID='{_doc.TOPID}'")
        Return _doc
    End Function

    Public Function KullaniciTopkatilimList() As List(Of TOPLANTIILG)
        ' Status '0' selects the current user's pending invitations, matched on
        ' ObredexCommon.Islemler.KulKod.
        Return ObredexSqlCore.sqlVeriGetirList(Of TOPLANTIILG)($"SELECT * FROM {ObredexCommon.Islemler.SirketName}..TTOPLANTIILG WITH(NOLOCK) where TOPILGDURUM='0'  and TOPILGKULKOD='{ObredexCommon.Islemler.KulKod}'")
    End Function
End Module
