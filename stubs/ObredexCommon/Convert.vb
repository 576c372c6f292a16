' Stand-in for the maker's common library ObredexCommon (not served by any registry): date text
' and enum tables. Members called by LanlaTro only.
Imports System.ComponentModel
Imports System.Globalization

Namespace ObredexCommon.Obredex

    Public Class Convert

        ''' <summary>
        ''' The date as the database text yyyyMMdd, or yyyyMMdd HH:mm:ss with saat. Text is read
        ''' day.month.year, as the record classes write their dates, whatever the culture.
        ''' </summary>
        Public Function DateToSting(tarih As Object, Optional saat As Boolean = False) As String
            Dim gun As Date
            If TypeOf tarih Is String Then
                gun = Date.ParseExact(CStr(tarih).Trim(), {"d.M.yyyy", "d.M.yyyy H:m:s", "d.M.yyyy H:m"}, CultureInfo.InvariantCulture, DateTimeStyles.None)
            Else
                gun = CDate(tarih)
            End If
            Return gun.ToString(If(saat, "yyyyMMdd HH:mm:ss", "yyyyMMdd"), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>One row per member: its number (id) and its Description, else its name.</summary>
        Public Function EnumToDatatable(tip As Type) As DataTable
            Dim tablo As New DataTable(tip.Name)
            tablo.Columns.Add("id", GetType(Integer))
            tablo.Columns.Add("name", GetType(String))
            For Each alan In tip.GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                Dim aciklama = CType(Attribute.GetCustomAttribute(alan, GetType(DescriptionAttribute)), DescriptionAttribute)
                tablo.Rows.Add(System.Convert.ToInt32(alan.GetValue(Nothing)), If(aciklama Is Nothing, alan.Name, aciklama.Description))
            Next
            Return tablo
        End Function
    End Class
End Namespace
