' Stand-in for the DevExpress WinForms editors (commercial, not served by any registry), built on
' System.Windows.Forms with the members that LanlaTro calls only.
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraEditors.Repository

    Public Class RepositoryItem
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItem
        Public ReadOnly Property Columns As New Collection(Of Controls.LookUpColumnInfo)
        Public Property DataSource As Object
        Public Property ValueMember As String = ""
        Public Property DisplayMember As String = ""
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Class LookUpColumnInfo
        Public Sub New(fieldName As String, caption As String)
            Me.FieldName = fieldName
            Me.Caption = caption
        End Sub

        Public Property FieldName As String
        Public Property Caption As String
        Public Property Visible As Boolean = True
    End Class
End Namespace

Namespace DevExpress.XtraEditors

    ''' <summary>An editor whose value is EditValue; a change raises EditValueChanged.</summary>
    Public Class BaseEdit
        Inherits Control

        Private _editValue As Object

        Public Sub New()
            Me.New(New Repository.RepositoryItem())
        End Sub

        Protected Sub New(ozellikler As Repository.RepositoryItem)
            Properties = ozellikler
            SetStyle(ControlStyles.Selectable, True)
        End Sub

        Public ReadOnly Property Properties As Repository.RepositoryItem

        Public Event EditValueChanged As EventHandler

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                If Object.Equals(_editValue, value) Then Return
                _editValue = value
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>An editor with a popup; ShowPopup opens it and ClosePopup closes it.</summary>
    Public Class PopupBaseEdit
        Inherits BaseEdit

        Protected Sub New(ozellikler As Repository.RepositoryItem)
            MyBase.New(ozellikler)
        End Sub

        Public ReadOnly Property IsPopupOpen As Boolean

        ''' <summary>
        ''' Only the IsPopupOpen flag is set. No dropdown window appears and no popup events fire,
        ''' unlike DevExpress, where ShowPopup opens the editor's popup.
        ''' </summary>
        Public Sub ShowPopup()
            _IsPopupOpen = True
        End Sub

        Public Sub ClosePopup()
            _IsPopupOpen = False
        End Sub
    End Class

    Public Class LookUpEdit
        Inherits PopupBaseEdit

        Public Sub New()
            MyBase.New(New Repository.RepositoryItemLookUpEdit())
        End Sub

        Public Shadows ReadOnly Property Properties As Repository.RepositoryItemLookUpEdit
            Get
                Return CType(MyBase.Properties, Repository.RepositoryItemLookUpEdit)
            End Get
        End Property
    End Class
End Namespace
