' Stand-in for the maker's common library ObredexCommon (not served by any registry): the shared
' state that the host program sets before it calls LanlaTro. Members called by LanlaTro only.
Imports System.Data.SqlClient

Namespace ObredexCommon

    Public NotInheritable Class Islemler
        ''' <summary>The host program's command on its open company connection.</summary>
        Public Shared Property Command As SqlCommand
        Public Shared Property SirketName As String = ""
        Public Shared Property MasterName As String = ""
        Public Shared Property KulKod As String = ""
        Public Shared Property ApplicationName As String = ""

        Public NotInheritable Class Path
            Public Shared Property KaliteDocumentPath As String = ""
        End Class
    End Class
End Namespace
