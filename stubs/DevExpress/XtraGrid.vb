' Stand-in for the DevExpress WinForms grid (commercial, not served by any registry), built on
' System.Windows.Forms with the members that LanlaTro calls only.
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraGrid

    Public Class GridControl
        Inherits Control

        ''' <summary>The row handle of the auto-filter row.</summary>
        Public Const AutoFilterRowHandle As Integer = Integer.MinValue + 1

        Private _dataSource As Object
        Private _mainView As Views.Base.BaseView

        Public Sub New()
            ViewCollection = New ViewRepositoryCollection(Me)
        End Sub

        Public Event DataSourceChanged As EventHandler
        Public Event ViewRegistered As EventHandler(Of Views.Base.ViewOperationEventArgs)

        Public ReadOnly Property ViewCollection As ViewRepositoryCollection

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                If value Is _dataSource Then Return
                _dataSource = value
                RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Setting a view also registers it in ViewCollection.</summary>
        Public Property MainView As Views.Base.BaseView
            Get
                Return _mainView
            End Get
            Set(value As Views.Base.BaseView)
                _mainView = value
                If value IsNot Nothing AndAlso Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
            End Set
        End Property

        Friend Sub GorunumKaydedildi(gorunum As Views.Base.BaseView)
            RaiseEvent ViewRegistered(Me, New Views.Base.ViewOperationEventArgs(gorunum))
        End Sub

        Public Class ViewRepositoryCollection
            Inherits Collection(Of Views.Base.BaseView)

            Private ReadOnly sahip As GridControl

            Friend Sub New(sahip As GridControl)
                Me.sahip = sahip
            End Sub

            Protected Overrides Sub InsertItem(index As Integer, item As Views.Base.BaseView)
                MyBase.InsertItem(index, item)
                item.GridControl = sahip
                sahip.GorunumKaydedildi(item)
            End Sub
        End Class
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    ''' <summary>A view of the grid; ShowEditor opens a cell editor and HideEditor cancels it.</summary>
    Public Class BaseView
        Public Property GridControl As GridControl
        Public ReadOnly Property IsEditing As Boolean

        ''' <summary>
        ''' IsEditing becomes true unconditionally. DevExpress opens an editor only when a cell is
        ''' focused and the view and column allow editing.
        ''' </summary>
        Public Sub ShowEditor()
            _IsEditing = True
        End Sub

        Public Sub HideEditor()
            _IsEditing = False
        End Sub
    End Class

    Public Class ViewOperationEventArgs
        Inherits EventArgs

        Public Sub New(view As BaseView)
            Me.View = view
        End Sub

        Public ReadOnly Property View As BaseView
    End Class

    Public Class CellValueChangedEventArgs
        Inherits EventArgs

        Public Sub New(rowHandle As Integer, column As Columns.GridColumn)
            Me.RowHandle = rowHandle
            Me.Column = column
        End Sub

        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As Columns.GridColumn
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Class GridView
        Inherits Base.BaseView

        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property Columns As New Collection(Of Columns.GridColumn)

        ''' <summary>
        ''' No code in this stub raises these two events. In DevExpress the view raises them when a
        ''' cell value is edited.
        ''' </summary>
        Public Event CellValueChanging As EventHandler(Of Base.CellValueChangedEventArgs)
        Public Event CellValueChanged As EventHandler(Of Base.CellValueChangedEventArgs)

        Public Class GridOptionsBehavior
            Public Property Editable As Boolean = True
        End Class
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class GridColumn
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
    End Class
End Namespace
