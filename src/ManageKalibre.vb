''' <summary>
''' Writes KALIBRE items to table TMAKKALHAR and deletes rows from it, always through a SqlCommand
''' the caller supplies. InsertKalibre walks the list in order and picks, per item, either an INSERT
''' that returns the new identity or an UPDATE keyed by ID. Both statements get their parameters
''' from KalibreParametreleriEkle. Both public methods open the command's connection when it is
''' closed and leave it open, so closing it stays with the caller.
''' </summary>
Public Class ManageKalibre
    ''' <summary>
    ''' Kept on the instance and not reset per call, so InsertKalibre with an empty list returns
    ''' whatever the previous call left here, or 0 on a new instance.
    ''' </summary>
    Private KalId As Integer = 0
    Private con As New ObredexCommon.Obredex.Convert()

    ''' <summary>
    ''' Clears first because one command object is reused for every item and by DeleteKalibre;
    ''' without it a second item would carry two copies of each parameter. One helper serves both
    ''' statements, so it binds every column and each statement uses only the names it contains.
    ''' </summary>
    Private Sub KalibreParametreleriEkle(_command As SqlClient.SqlCommand, item As KALIBRE)
        _command.Parameters.Clear()
        _command.Parameters.AddWithValue("@ID", item.ID)
        _command.Parameters.AddWithValue("@MAKKALBAKTIP", item.MAKKALBAKTIP)
        _command.Parameters.AddWithValue("@MAKKALCIHAZ", item.MAKKALCIHAZ)

        ' Dates are bound as the strings DateToSting returns, not as DateTime values.
        _command.Parameters.AddWithValue("@MAKKALPLANTAR", con.DateToSting(item.MAKKALPLANTAR))
        _command.Parameters.AddWithValue("@MAKKALTAR", con.DateToSting(item.MAKKALTAR))

        _command.Parameters.AddWithValue("@MAKKALPERIYOD", item.MAKKALPERIYOD)
        _command.Parameters.AddWithValue("@MAKKALSONRATAR", con.DateToSting(item.MAKKALSONRATAR))

        _command.Parameters.AddWithValue("@MAKKALACIK", item.MAKKALACIK)
        _command.Parameters.AddWithValue("@MAKKALOZKOD1", item.MAKKALOZKOD1)
        _command.Parameters.AddWithValue("@MAKKALOZKOD2", item.MAKKALOZKOD2)
        _command.Parameters.AddWithValue("@MAKKALOZKOD3", item.MAKKALOZKOD3)
        _command.Parameters.AddWithValue("@MAKKALOZKOD4", item.MAKKALOZKOD4)
        _command.Parameters.AddWithValue("@MAKKALOZKOD5", item.MAKKALOZKOD5)
        _command.Parameters.AddWithValue("@MAKKALILKKULKOD", item.MAKKALILKKULKOD)
        _command.Parameters.AddWithValue("@MAKKALILKTAR", con.DateToSting(item.MAKKALILKTAR))
        _command.Parameters.AddWithValue("@MAKKALSONKULKOD", item.MAKKALSONKULKOD)
        _command.Parameters.AddWithValue("@MAKKALSONTAR", con.DateToSting(item.MAKKALSONTAR))
        _command.Parameters.AddWithValue("@MAKKALPERIYODTIP", item.MAKKALPERIYODTIP)
    End Sub

    Public Function InsertKalibre(ByVal _command As SqlClient.SqlCommand, ByVal _kal As List(Of KALIBRE)) As Integer
        Try
            If _command.Connection.ConnectionString = "" Then
                Throw New Exception("Command Nesnesine Bağlantı Atanmamış...")
            End If
            If _command.Connection.State = ConnectionState.Closed Then
                _command.Connection.Open()
            End If
            ' Nothing here starts a transaction, so when an item fails, the items before it stay
            ' written unless the caller's command already carries one.
            For Each item As KALIBRE In _kal
                If item.ID = 0 Then
                    ' The trailing SELECT returns the identity made by this INSERT in the same
                    ' scope, which ExecuteScalar picks up.
                    _command.CommandText = "INSERT INTO TMAKKALHAR(MAKKALBAKTIP,MAKKALCIHAZ,MAKKALPLANTAR,MAKKALTAR,MAKKALPERIYOD," & vbLf _
                        & "MAKKALSONRATAR,MAKKALACIK,MAKKALOZKOD1,MAKKALOZKOD2,MAKKALOZKOD3,MAKKALOZKOD4,MAKKALOZKOD5,MAKKALILKKULKOD,MAKKALILKTAR,MAKKALPERIYODTIP) " & vbLf _
                        & "VALUES(@MAKKALBAKTIP,@MAKKALCIHAZ,@MAKKALPLANTAR,@MAKKALTAR,@MAKKALPERIYOD,@MAKKALSONRATAR,@MAKKALACIK," & vbLf _
                        & "@MAKKALOZKOD1,@MAKKALOZKOD2,@MAKKALOZKOD3,@MAKKALOZKOD4,@MAKKALOZKOD5,@MAKKALILKKULKOD,@MAKKALILKTAR,@MAKKALPERIYODTIP); " & vbLf _
                        & "SELECT CAST(SCOPE_IDENTITY() AS INT)"
                    KalibreParametreleriEkle(_command, item)
                    ' Only KalId receives the new identity; item.ID stays 0. With items [ID 0, ID
                    ' 7] the call returns 7, and with [ID 7, ID 0] it returns the new row's
                    ' identity.
                    KalId = _command.ExecuteScalar
                Else
                    _command.CommandText = "UPDATE TMAKKALHAR SET" & vbLf _
                        & "MAKKALBAKTIP=@MAKKALBAKTIP," & vbLf _
                        & "MAKKALCIHAZ=@MAKKALCIHAZ," & vbLf _
                        & "MAKKALPLANTAR=@MAKKALPLANTAR," & vbLf _
                        & "MAKKALPERIYOD=@MAKKALPERIYOD," & vbLf _
                        & "MAKKALSONRATAR=@MAKKALSONRATAR," & vbLf _
                        & "MAKKALACIK=@MAKKALACIK," & vbLf _
                        & "MAKKALOZKOD1=@MAKKALOZKOD1," & vbLf _
                        & "MAKKALOZKOD2=@MAKKALOZKOD2," & vbLf _
                        & "MAKKALOZKOD3=@MAKKALOZKOD3," & vbLf _
                        & "MAKKALOZKOD4=@MAKKALOZKOD4," & vbLf _
                        & "MAKKALOZKOD5=@MAKKALOZKOD5," & vbLf _
                        & "MAKKALSONKULKOD=@MAKKALSONKULKOD," & vbLf _
                        & "MAKKALSONTAR=@MAKKALSONTAR," & vbLf _
                        & "MAKKALPERIYODTIP=@MAKKALPERIYODTIP" & vbLf _
                        & "WHERE ID=@ID"
                    KalibreParametreleriEkle(_command, item)
                    _command.ExecuteNonQuery()
                    KalId = item.ID
                End If
            Next
            Return KalId
        Catch ex As Exception

            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' An Id with no matching row runs without error, because the affected-row count is not
    ''' checked.
    ''' </summary>
    Public Sub DeleteKalibre(ByVal _command As SqlClient.SqlCommand, Id As Integer)
        Try
            If _command.Connection.ConnectionString = "" Then
                Throw New Exception("Command Nesnesine Bağlantı Atanmamış...")
            End If
            If _command.Connection.State = ConnectionState.Closed Then
                _command.Connection.Open()
            End If
            ' Drops the parameters that InsertKalibre may have left on a reused command, so only
            ' @ID is sent.
            _command.Parameters.Clear()

            _command.CommandText = "delete from TMAKKALHAR WHERE ID=@ID"

            _command.Parameters.AddWithValue("@ID", Id)
            _command.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
