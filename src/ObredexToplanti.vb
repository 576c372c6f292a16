Imports System.Data
Imports System.Data.SqlClient
Imports ObredexCommon.Obredex

Public Module ObredexSqlCore

    ''' <summary>
    ''' Sql sorgusunun sonucunu liste olarak getiriyor.
    ''' </summary>
    Public Function sqlVeriGetirList(Of T As {Class, New})(sqlcode As String) As List(Of T)
        Try
            Dim _Dt As New DataTable

            ''infinity uygulamasına bağlantı aç!
            Using conn = New SqlConnection(ObredexCommon.Islemler.Command.Connection.ConnectionString)
                Using mCom As New SqlClient.SqlCommand(sqlcode, conn)
                    Using Adp As New SqlClient.SqlDataAdapter(mCom)
                        conn.Open()
                        Adp.Fill(_Dt)
                    End Using
                End Using
            End Using
            '' Sorgu sonucu List<T> tipine çevriliyor, kayıt yoksa 0 elemanlı liste döner.
            Return HelperList.DataTableToList(Of T)(_Dt)
        Catch ex As Exception
            ' An error reaches the caller; only a query with no rows gives an empty list.
            Throw
        End Try
    End Function
    Public Function sqlVeriGetirFirst(Of T As {Class, New})(sqlcode As String) As T
        Try
            Dim _Dt As New DataTable

            ''infinity uygulamasına bağlantı aç!
            Using conn = New SqlConnection(ObredexCommon.Islemler.Command.Connection.ConnectionString)
                Using mCom As New SqlClient.SqlCommand(sqlcode, conn)
                    Using Adp As New SqlClient.SqlDataAdapter(mCom)
                        conn.Open()
                        Adp.Fill(_Dt)
                    End Using
                End Using
            End Using
            '' Sorgu sonucunun ilk kaydı T tipine çevriliyor.
            Return HelperFirst.DataTableToFirst(Of T)(_Dt)
        Catch ex As Exception
            ' An error reaches the caller; only a query with no rows gives Nothing.
            Throw
        End Try
    End Function

End Module
''' <summary>
''' Toplantı kırılımı ile ilgili tüm metodlar bu sınıfın altında toplanacaktır.
''' </summary>
Public Class ObredexToplanti
    Dim Con As New Convert
    Dim Baglan As New System.Data.SqlClient.SqlConnection(ObredexCommon.Islemler.Command.Connection.ConnectionString)
    Public Function InsertKarar(_kar As List(Of TOPKARAR), _Ilg As List(Of TOPKARARILG), _topId As Integer) As Integer
        Try
            Dim KarariId As Integer = 0
            Baglan.Open()

            Dim command As New SqlClient.SqlCommand()
            command.Connection = Baglan
            ' The deletes and inserts are one transaction: when a step fails, the Close in Finally
            ' rolls it back and the meeting keeps its previous set.
            command.Transaction = Baglan.BeginTransaction()

            command.Parameters.AddWithValue("@TOPID", _topId)

            ' Saving replaces the meeting's whole set: all its decisions and linked codes are
            ' deleted first, so an empty list leaves the meeting with none.
            command.CommandText = "delete from TTOPKARAR WHERE TOPKARTOPID=@TOPID"
            command.ExecuteNonQuery()

            command.CommandText = "DELETE FROM TTOPKARARILG WHERE KARTOPID=@TOPID"
            command.ExecuteNonQuery()

            For Each item In _kar
                ' Clears @TOPID and the previous item's parameters; adding the same names again
                ' would otherwise raise a duplicate-parameter error.
                command.Parameters.Clear()

                ' The appended SELECT makes ExecuteScalar return the identity just created in this
                ' batch.
                command.CommandText = "INSERT INTO TTOPKARAR(TOPKARTOPID,TOPKARGOREVID,TOPKARKONU,TOPKARBITTAR,TOPKARBASTAR) 
VALUES(@TOPKARTOPID,@TOPKARGOREVID,@TOPKARKONU,@TOPKARBITTAR,@TOPKARBASTAR)
SELECT CAST(SCOPE_IDENTITY() AS INT)"
                command.Parameters.AddWithValue("@TOPKARTOPID", item.TOPKARTOPID)
                command.Parameters.AddWithValue("@TOPKARGOREVID", item.TOPKARGOREVID)
                command.Parameters.AddWithValue("@TOPKARKONU", item.TOPKARKONU)
                command.Parameters.AddWithValue("@TOPKARBITTAR", item.TOPKARBITTAR)
                command.Parameters.AddWithValue("@TOPKARBASTAR", item.TOPKARBASTAR)

                KarariId = CInt(command.ExecuteScalar())
                ' Shares the command, so its text and parameters are overwritten here; the next
                ' loop pass resets them.
                InsertKararIlg(item.KARARILG, command, KarariId, item.TOPKARTOPID)
            Next
            command.Transaction.Commit()

            ' Returns only the last inserted decision's id, or 0 when the list is empty.
            Return KarariId
        Catch ex As Exception
            Throw ex
        Finally
            Baglan.Close()
        End Try
    End Function
    Public Sub InsertKararIlg(_Ilg As List(Of TOPKARARILG), Command As SqlClient.SqlCommand, _kararId As Integer, _topId As Integer)
        Try
            For Each item In _Ilg
                Command.Parameters.Clear()
                ' KARILGGOREVID is always stored as '0'; the item's own value is not used.
                Command.CommandText = "INSERT INTO TTOPKARARILG(KARILGKARID,KARILGGOREVID,KARILGKOD,KARTOPID) 
VALUES(@KARILGKARID,'0',@KARILGKOD,@KARTOPID)"
                Command.Parameters.AddWithValue("@KARILGKARID", _kararId)
                ' A Nothing code is sent as DBNull.Value so the column gets NULL.
                Command.Parameters.AddWithValue("@KARILGKOD", If(CObj(item.KARILGKOD), DBNull.Value))
                ' Stored under the decision's meeting, the one KararGetir reads the codes back by.
                Command.Parameters.AddWithValue("@KARTOPID", _topId)
                Command.ExecuteNonQuery()
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Function KararGetir(topId As Integer) As List(Of TOPKARAR)
        Try
            Dim _karar = sqlVeriGetirList(Of TOPKARAR)("SELECT * FROM " & ObredexCommon.Islemler.SirketName & "..TTOPKARAR WITH(NOLOCK) 
WHERE TOPKARTOPID='" & topId & "'")

            For Each it In _karar
                it.KARARILG = sqlVeriGetirList(Of TOPKARARILG)("SELECT * FROM " & ObredexCommon.Islemler.SirketName & "..TTOPKARARILG WITH(NOLOCK) 
WHERE KARTOPID='" & it.TOPKARTOPID & "' AND KARILGKARID='" & it.TOPKARID & "'")

                For Each itt In it.KARARILG
                    ' Codes "A" and "B" become "A,B,", then the trailing comma is cut to give
                    ' "A,B".
                    it.TOPKARILG += itt.KARILGKOD & ","
                Next
                If Not String.IsNullOrEmpty(it.TOPKARILG) Then
                    it.TOPKARILG = it.TOPKARILG.Substring(0, it.TOPKARILG.Length - 1)
                End If
            Next
            Return _karar
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
