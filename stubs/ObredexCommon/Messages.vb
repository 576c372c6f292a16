' Stand-in for the maker's common library ObredexCommon (not served by any registry): the message
' boxes, real WinForms ones with the application name as caption. Members called by LanlaTro only.
Namespace ObredexCommon.Obredex.Editors

    Public Class Messages
        Private ReadOnly baslik As String

        Public Sub New(applicationName As String)
            baslik = applicationName
        End Sub

        Public ReadOnly Property AskCloseSave As String = "Kaydedilmemiş değişiklikler var. Kaydetmeden kapatılsın mı?"

        Public Sub Hata(ex As Exception)
            MessageBox.Show(ex.Message, baslik, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        ''' <summary>Asks with OK and Cancel when tamamIptal, else with Yes and No.</summary>
        Public Function Sor(soru As String, tamamIptal As Boolean) As DialogResult
            Return MessageBox.Show(soru, baslik, If(tamamIptal, MessageBoxButtons.OKCancel, MessageBoxButtons.YesNo), MessageBoxIcon.Question)
        End Function
    End Class
End Namespace
