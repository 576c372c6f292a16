' Builds DevExpress lookup editors for choosing a row from TMAKINE in a named catalog or from
' TKULDETAY in a named master database, and computes day spans between dates. Cihaz and Kullanici
' are DataTables that run their query and fill themselves in their constructors. LookCihaz and
' LookKullanici attach them to a standalone LookUpEdit, while CihazGrid and KullaniciGrid wrap
' them as repository items for grid columns. The user lookups share the Shared ClmId and ClmName
' column objects, so a change to either shows in every editor that holds it.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports ObredexCommon.Islemler

Public Class ObredexKalibrasyon

#Region "LookUp İşlemleri"

    ''' <summary>
    ''' Built when an instance is created, so Command and its Connection must already exist at that
    ''' point.
    ''' </summary>
    Private Baglan As New SqlClient.SqlConnection(Command.Connection.ConnectionString)
    ''' <summary>
    ''' There is one instance for the whole program. LookKullanici and KullaniciGrid both hide it
    ''' and add it, so every user lookup shows only the name column.
    ''' </summary>
    Public Shared ClmId As LookUpColumnInfo = New LookUpColumnInfo("id", "Id")
    Public Shared ClmName As LookUpColumnInfo = New LookUpColumnInfo("name", "Lütfen Seçim Yapınız ...")

    Public Sub LookCihaz(ByVal Con As SqlClient.SqlConnection, ByVal Catalog As String, ByVal look As LookUpEdit)
        Try

            ' These locals shadow the shared ClmId and ClmName, so the device Id column stays visible.
            Dim ClmId As LookUpColumnInfo = New LookUpColumnInfo("id", "Id")
            Dim ClmName As LookUpColumnInfo = New LookUpColumnInfo("name", "Name")
            Dim ClmSeriNo As LookUpColumnInfo = New LookUpColumnInfo("serino", "Seri No")

            look.Properties.Columns.Add(ClmId)
            look.Properties.Columns.Add(ClmName)
            look.Properties.Columns.Add(ClmSeriNo)

            ' Con only lends its connection string, because Cihaz opens and closes its own
            ' connection, so Con need not be open. Catalog goes into the SQL text as a database
            ' name.
            look.Properties.DataSource = New Cihaz(Con, Catalog)
            ' EditValue becomes MAKKOD, aliased as id, while the box shows MAKADI. Both member
            ' names must match the aliases in Cihaz's query.
            look.Properties.ValueMember = "id"
            look.Properties.DisplayMember = "name"
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub LookKullanici(ByVal Con As SqlClient.SqlConnection, ByVal MasterName As String, ByVal look As LookUpEdit)
        Try
            ClmId.Visible = False
            look.Properties.Columns.Add(ClmId)
            look.Properties.Columns.Add(ClmName)
            look.Properties.DataSource = New Kullanici(Con, MasterName)
            look.Properties.ValueMember = "id"
            look.Properties.DisplayMember = "name"
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Each instance owns its column objects, so the Id column stays visible here, unlike in the
    ''' user items.
    ''' </summary>
    Public Class CihazGrid
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
        Private ClmId As LookUpColumnInfo = New LookUpColumnInfo("id", "Id")
        Private ClmName As LookUpColumnInfo = New LookUpColumnInfo("name", "Name")
        Private ClmSeriNo As LookUpColumnInfo = New LookUpColumnInfo("serino", "Seri No")

        Public Sub New(ByVal Connection As SqlClient.SqlConnection, ByVal Catalog As String)
            MyBase.New()

            Try
                Me.Columns.Add(ClmId)
                Me.Columns.Add(ClmName)
                Me.Columns.Add(ClmSeriNo)
                Me.DataSource = New ObredexKalibrasyon.Cihaz(Connection, Catalog)
                Me.ValueMember = "id"
                Me.DisplayMember = "name"
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

    End Class


    Public Class KullaniciGrid
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

        Public Sub New(ByVal Connection As SqlClient.SqlConnection, ByVal MasterName As String)
            MyBase.New()

            Try
                ClmId.Visible = False

                Me.Columns.Add(ClmId)
                Me.Columns.Add(ClmName)
                Me.DataSource = New ObredexKalibrasyon.Kullanici(Connection, MasterName)
                Me.ValueMember = "id"
                Me.DisplayMember = "name"
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

    End Class

    Public Class Cihaz
        Inherits System.Data.DataTable

        Public Sub New(ByVal Con As SqlClient.SqlConnection, ByVal Catalog As String)
            MyBase.New()
            Try
                ' A new connection is opened from Con's string and disposed by Using after Fill,
                ' so Con itself is never opened or changed.
                Using Baglan As New SqlClient.SqlConnection
                    Baglan.ConnectionString = Con.ConnectionString
                    If Baglan.State = ConnectionState.Open Then
                        Baglan.Close()
                    End If
                    Baglan.Open()

                    Dim Command As New SqlClient.SqlCommand
                    Command.Connection = Baglan
                    ' The id, name and serino aliases are what the lookup columns and
                    ' ValueMember/DisplayMember bind to. WITH(NOLOCK) reads without shared locks,
                    ' so uncommitted rows may appear.
                    Command.CommandText = "SELECT MAKKOD id,MAKADI name,MAKSERINO serino FROM " & Catalog & "..TMAKINE WITH(NOLOCK) order by MAKKOD"
                    Dim DA As New SqlClient.SqlDataAdapter(Command)
                    ' Filling Me makes the table itself the data source that the editors receive.
                    DA.Fill(Me)
                End Using
            Catch ex As Exception

                Throw ex
            End Try
        End Sub
    End Class

    Public Class Kullanici
        Inherits System.Data.DataTable

        Public Sub New(ByVal Con As SqlClient.SqlConnection, ByVal MasterName As String)
            MyBase.New()
            Try
                Using Baglan As New SqlClient.SqlConnection
                    Baglan.ConnectionString = Con.ConnectionString
                    If Baglan.State = ConnectionState.Open Then
                        Baglan.Close()
                    End If
                    Baglan.Open()

                    Dim Command As New SqlClient.SqlCommand
                    Command.Connection = Baglan
                    ' Follows the same pattern as Cihaz, with id and name aliased over KULKOD and
                    ' KULADI and rows ordered by KULKOD.
                    Command.CommandText = "SELECT KULKOD id,KULADI name FROM " & MasterName & "..TKULDETAY WITH(NOLOCK) order by KULKOD"
                    Dim DA As New SqlClient.SqlDataAdapter(Command)
                    DA.Fill(Me)
                End Using
            Catch ex As Exception

                Throw ex
            End Try
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' Returns whole days from dt1 to dt2, truncated toward zero. From 10:00 one day to 09:00 two
    ''' days later is 1 day 23 hours, giving 1, and a dt2 36 hours before dt1 gives -1.
    ''' </summary>
    Public Function GunHesapla(ByVal dt1 As DateTime, ByVal dt2 As DateTime) As Integer
        Try
            Return (dt2 - dt1).Days
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
