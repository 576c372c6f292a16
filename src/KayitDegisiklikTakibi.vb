' Tracks unsaved edits on a form and asks before it closes while any are pending. When the form is
' first shown, the class walks the control tree and hooks editors, text boxes, check boxes and
' grids. It records each field's starting value and marks the field dirty when a focused, enabled,
' writable edit moves it away from that value. A grid is marked dirty on editable cell edits or on
' changes to its bound table or list. Bekle reports the pending state, FormClosing uses it to
' decide whether to prompt, and TakibiDurdur suspends tracking until the returned scope is
' disposed.
Imports System.ComponentModel
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports ObredexCommon
Imports ObredexCommon.Obredex.Editors

Public NotInheritable Class KayitDegisiklikTakibi
    Private ReadOnly anaForm As Form
    ''' <summary>
    ''' Every control already visited, so re-entry through ControlAdded or an overlapping walk hooks
    ''' each control only once.
    ''' </summary>
    Private ReadOnly baglananKontroller As New HashSet(Of Control)
    Private ReadOnly gorunumler As New HashSet(Of GridView)
    Private ReadOnly degisenAlanlar As New HashSet(Of Control)
    ''' <summary>
    ''' Baseline values per tracked field; comparing against these lets an edit that is undone clear
    ''' the field's dirty mark again.
    ''' </summary>
    Private ReadOnly ilkDegerler As New Dictionary(Of Control, Object)
    Private ReadOnly degisenListeler As New HashSet(Of GridView)
    ''' <summary>
    ''' One unsubscribe action per grid for its current data source, so a replaced or disposed
    ''' source stops reporting changes.
    ''' </summary>
    Private ReadOnly kaynakAbonelikleri As New Dictionary(Of GridControl, Action)
    ''' <summary>
    ''' Stays False until the first Shown has bound and snapshotted everything, so values loaded
    ''' during Load never count as edits.
    ''' </summary>
    Private hazir As Boolean
    Private elleDegistirildi As Boolean
    ''' <summary>
    ''' Nesting depth of TakibiDurdur scopes; tracking resumes only when every scope has been
    ''' disposed and this is back to zero.
    ''' </summary>
    Private takibiDurdurmaSayisi As Integer

    ''' <summary>
    ''' When set, it replaces the standard close prompt; returning True lets the form close and
    ''' False keeps it open.
    ''' </summary>
    Public Property KapatmaSorusu As Func(Of Boolean)

    Public Sub New(pencere As Form)
        anaForm = pencere
        AddHandler pencere.Shown, AddressOf FormGosterildi
        AddHandler pencere.FormClosing, AddressOf FormKapatiliyor
        AddHandler pencere.KeyDown, AddressOf FormTusBasildi
        ' Key preview routes Escape to FormTusBasildi before the focused control sees it.
        AddHandler pencere.Load, Sub() pencere.KeyPreview = True
        AddHandler pencere.Disposed, AddressOf KaynakAbonelikleriniKaldir
    End Sub

    Public Property Bekle() As Boolean
        Get
            Return elleDegistirildi OrElse degisenAlanlar.Count > 0 OrElse degisenListeler.Count > 0
        End Get
        Set(value As Boolean)
            ' True only marks a manual change when tracking is live; False discards all pending
            ' changes and takes current values as the new baseline.
            If value Then
                If hazir AndAlso takibiDurdurmaSayisi = 0 Then
                    elleDegistirildi = True
                End If
            Else
                DegisiklikleriTemizle()
            End If
        End Set
    End Property

    Public Sub DegisiklikleriTemizle()
        elleDegistirildi = False
        degisenAlanlar.Clear()
        degisenListeler.Clear()

        ' Re-snapshot every bound field, so after a save the values now on screen count as
        ' unchanged.
        For Each kontrol In baglananKontroller
            IlkDegeriHatirla(kontrol)
        Next
    End Sub

    ''' <summary>
    ''' Resets only the given fields; controls of other kinds are removed from the dirty set but get
    ''' no baseline.
    ''' </summary>
    Public Sub AlanlariTemizle(ParamArray kontroller() As Control)
        For Each kontrol In kontroller
            degisenAlanlar.Remove(kontrol)
            IlkDegeriHatirla(kontrol)
        Next
    End Sub

    ''' <summary>
    ''' Each call deepens the suspension by one, and disposing the returned scope undoes exactly
    ''' that one level.
    ''' </summary>
    Public Function TakibiDurdur() As IDisposable
        takibiDurdurmaSayisi += 1
        Return New TakibiDevamEttirmeKapsami(Me)
    End Function

    Private Sub FormGosterildi(gonderen As Object, olay As EventArgs)
        ' Binding before the snapshot and setting hazir last means the baseline reflects the
        ' values as they are once the form is visible.
        KontroluBagla(anaForm)
        DegisiklikleriTemizle()
        hazir = True
    End Sub

    Private Sub KontroluBagla(kontrol As Control)
        Dim ust As Control = kontrol.Parent

        ' Controls inside an editor or grid are their internal parts; returning here keeps them
        ' from being tracked apart from the composite that owns them.
        While ust IsNot Nothing AndAlso ust IsNot anaForm
            If TypeOf ust Is BaseEdit OrElse TypeOf ust Is GridControl Then Return
            ust = ust.Parent
        End While

        If Not baglananKontroller.Add(kontrol) Then
            Return
        End If

        ' Controls added later are bound the same way, including whole subtrees.
        AddHandler kontrol.ControlAdded, Sub(gonderen As Object, olay As ControlEventArgs)
                                             KontroluBagla(olay.Control)
                                         End Sub

        Dim listeKontrolu = TryCast(kontrol, GridControl)
        Dim duzenlenebilirKontrol = TryCast(kontrol, BaseEdit)
        ' A grid's child controls are not walked; its views and data source are watched instead,
        ' including views registered later.
        If listeKontrolu IsNot Nothing Then
            For Each gorunum As BaseView In listeKontrolu.ViewCollection
                ListeGorunumunuBagla(TryCast(gorunum, GridView))
            Next

            AddHandler listeKontrolu.ViewRegistered, Sub(gonderen As Object, olay As ViewOperationEventArgs)
                                                         ListeGorunumunuBagla(TryCast(olay.View, GridView))
                                                     End Sub
            VeriKaynaginiIzle(listeKontrolu)
            AddHandler listeKontrolu.DataSourceChanged, Sub() VeriKaynaginiIzle(listeKontrolu)
            Return
        End If

        ' An editor's children are likewise skipped once the editor itself is hooked.
        If duzenlenebilirKontrol IsNot Nothing Then
            IlkDegeriHatirla(duzenlenebilirKontrol)
            AddHandler duzenlenebilirKontrol.EditValueChanged, AddressOf AlanDegisti
            Return
        End If

        If TypeOf kontrol Is TextBoxBase Then
            IlkDegeriHatirla(kontrol)
            AddHandler kontrol.TextChanged, AddressOf AlanDegisti
        ElseIf TypeOf kontrol Is CheckBox Then
            IlkDegeriHatirla(kontrol)
            AddHandler CType(kontrol, CheckBox).CheckedChanged, AddressOf AlanDegisti
        End If

        ' Plain containers recurse, so fields nested in panels or tab pages are reached.
        For Each altKontrol As Control In kontrol.Controls
            KontroluBagla(altKontrol)
        Next
    End Sub

    Private Sub VeriKaynaginiIzle(listeKontrolu As GridControl)
        ' The previous source's handlers are removed first, so swapping DataSource never leaves
        ' two subscriptions reporting for the same grid.
        If kaynakAbonelikleri.ContainsKey(listeKontrolu) Then
            kaynakAbonelikleri(listeKontrolu).Invoke()
            kaynakAbonelikleri.Remove(listeKontrolu)
        End If

        Dim kaynak As Object = listeKontrolu.DataSource
        ' Marks the grid's main view dirty only if it is an editable GridView with at least one
        ' column that allows editing and is not read-only.
        Dim kaynakDegisti As Action = Sub()
                                          If Not hazir OrElse takibiDurdurmaSayisi > 0 Then
                                              Return
                                          End If

                                          Dim gorunum = TryCast(listeKontrolu.MainView, GridView)
                                          If gorunum Is Nothing OrElse Not gorunum.OptionsBehavior.Editable Then
                                              Return
                                          End If

                                          For Each kolon As DevExpress.XtraGrid.Columns.GridColumn In gorunum.Columns
                                              If kolon.OptionsColumn.AllowEdit AndAlso Not kolon.ReadOnly Then
                                                  degisenListeler.Add(gorunum)
                                                  Exit For
                                              End If
                                          Next
                                      End Sub

        ' Unwraps to the underlying store; a BindingSource over a DataView ends up at its
        ' DataTable.
        If TypeOf kaynak Is BindingSource Then
            kaynak = CType(kaynak, BindingSource).List
        End If

        If TypeOf kaynak Is DataView Then
            kaynak = CType(kaynak, DataView).Table
        End If

        If TypeOf kaynak Is DataTable Then
            Dim tablo = CType(kaynak, DataTable)
            Dim satirDegisti As DataRowChangeEventHandler = Sub(gonderen As Object, olay As DataRowChangeEventArgs)
                                                                ' Commit is excluded so accepting changes after a
                                                                ' save does not mark the grid dirty again.
                                                                If olay.Action <> DataRowAction.Commit Then
                                                                    kaynakDegisti()
                                                                End If
                                                            End Sub
            Dim tabloTemizlendi As DataTableClearEventHandler = Sub() kaynakDegisti()

            AddHandler tablo.RowChanged, satirDegisti
            AddHandler tablo.RowDeleted, satirDegisti
            AddHandler tablo.TableCleared, tabloTemizlendi
            kaynakAbonelikleri(listeKontrolu) = Sub()
                                                    RemoveHandler tablo.RowChanged, satirDegisti
                                                    RemoveHandler tablo.RowDeleted, satirDegisti
                                                    RemoveHandler tablo.TableCleared, tabloTemizlendi
                                                End Sub
            Return
        End If

        ' Other binding lists report only added, deleted or changed items; resets and moves are
        ' ignored, and a source of any other type gets no subscription.
        If TypeOf kaynak Is IBindingList Then
            Dim liste = CType(kaynak, IBindingList)
            Dim listeDegisti As ListChangedEventHandler = Sub(gonderen As Object, olay As ListChangedEventArgs)
                                                              If olay.ListChangedType = ListChangedType.ItemAdded OrElse olay.ListChangedType = ListChangedType.ItemDeleted OrElse olay.ListChangedType = ListChangedType.ItemChanged Then
                                                                  kaynakDegisti()
                                                              End If
                                                          End Sub
            AddHandler liste.ListChanged, listeDegisti
            kaynakAbonelikleri(listeKontrolu) = Sub()
                                                    RemoveHandler liste.ListChanged, listeDegisti
                                                End Sub
        End If
    End Sub

    Private Sub ListeGorunumunuBagla(gorunum As GridView)
        If gorunum Is Nothing OrElse Not gorunumler.Add(gorunum) Then
            Return
        End If

        ' Fires while a cell is being edited, so the grid is dirty even before the edit is posted;
        ' auto-filter row input is ignored.
        AddHandler gorunum.CellValueChanging, Sub(gonderen As Object, olay As CellValueChangedEventArgs)
                                                  If hazir AndAlso takibiDurdurmaSayisi <= 0 AndAlso gorunum.OptionsBehavior.Editable AndAlso olay.RowHandle <> GridControl.AutoFilterRowHandle AndAlso Not olay.Column.ReadOnly AndAlso olay.Column.OptionsColumn.AllowEdit Then
                                                      degisenListeler.Add(gorunum)
                                                  End If
                                              End Sub

        ' Unlike the handler above, this also requires the grid to hold focus, so values set from
        ' code while the user is elsewhere are not counted.
        AddHandler gorunum.CellValueChanged, Sub(gonderen As Object, olay As CellValueChangedEventArgs)
                                                 If hazir AndAlso takibiDurdurmaSayisi = 0 AndAlso gorunum.GridControl.ContainsFocus AndAlso gorunum.OptionsBehavior.Editable AndAlso olay.RowHandle <> GridControl.AutoFilterRowHandle AndAlso Not olay.Column.ReadOnly AndAlso olay.Column.OptionsColumn.AllowEdit Then
                                                     degisenListeler.Add(gorunum)
                                                 End If
                                             End Sub
    End Sub

    ''' <summary>
    ''' Editors give EditValue, check boxes a Boolean, and anything else its Text; these are the
    ''' values compared against the baseline.
    ''' </summary>
    Private Function AlanDegeriniGetir(kontrol As Control) As Object
        If TypeOf kontrol Is BaseEdit Then
            Return CType(kontrol, BaseEdit).EditValue
        End If

        If TypeOf kontrol Is CheckBox Then
            Return CType(kontrol, CheckBox).Checked
        End If

        Return kontrol.Text
    End Function

    Private Sub IlkDegeriHatirla(kontrol As Control)
        If TypeOf kontrol Is BaseEdit OrElse TypeOf kontrol Is TextBoxBase OrElse TypeOf kontrol Is CheckBox Then
            ilkDegerler(kontrol) = AlanDegeriniGetir(kontrol)
        End If
    End Sub

    Private Sub AlanDegisti(gonderen As Object, olay As EventArgs)
        Dim kontrol = CType(gonderen, Control)
        ' Requiring focus and an enabled control filters out values set from code, which usually
        ' happen while the field is not focused.
        If Not hazir OrElse takibiDurdurmaSayisi > 0 OrElse Not kontrol.ContainsFocus OrElse Not kontrol.Enabled Then
            Return
        End If

        Dim duzenlenebilirKontrol As BaseEdit = TryCast(kontrol, BaseEdit)
        ' And binds tighter than OrElse here, so this reads as a read-only editor or a read-only
        ' text box.
        If duzenlenebilirKontrol IsNot Nothing AndAlso duzenlenebilirKontrol.Properties.ReadOnly OrElse TypeOf kontrol Is TextBoxBase AndAlso CType(kontrol, TextBoxBase).ReadOnly Then
            Return
        End If

        ' Typing "a" and deleting it again makes the value equal the baseline and removes the
        ' mark; a control with no baseline is always marked.
        If ilkDegerler.ContainsKey(kontrol) AndAlso Object.Equals(ilkDegerler(kontrol), AlanDegeriniGetir(kontrol)) Then
            degisenAlanlar.Remove(kontrol)
        Else
            degisenAlanlar.Add(kontrol)
        End If
    End Sub

    Private Sub FormTusBasildi(gonderen As Object, olay As KeyEventArgs)
        ' Escape that another KeyDown handler has already handled does not close the form. Key
        ' preview brings Escape here before the focused control, so while a grid cell is being
        ' edited or an editor's popup is open, it is left to cancel that edit or close the popup.
        If olay.KeyCode = Keys.Escape AndAlso Not olay.Handled AndAlso Not gorunumler.Any(Function(g) g.IsEditing) AndAlso Not baglananKontroller.OfType(Of PopupBaseEdit)().Any(Function(e) e.IsPopupOpen) Then
            olay.Handled = True
            olay.SuppressKeyPress = True
            anaForm.Close()
        End If
    End Sub

    Private Sub FormKapatiliyor(gonderen As Object, olay As FormClosingEventArgs)
        ' Nothing to ask when another handler already cancelled the close or no change is pending.
        If olay.Cancel OrElse Not Bekle Then
            Return
        End If

        Try
            If KapatmaSorusu IsNot Nothing Then
                olay.Cancel = Not KapatmaSorusu.Invoke()
                Return
            End If

            Dim mesajlar As New Messages(ObredexCommon.Islemler.ApplicationName)
            ' Only an OK answer lets the close proceed.
            olay.Cancel = mesajlar.Sor(mesajlar.AskCloseSave, True) <> DialogResult.OK
        Catch
            ' Any failure while asking keeps the form open rather than losing edits.
            olay.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs on Disposed, so tables and lists that outlive the form stop calling into this tracker.
    ''' </summary>
    Private Sub KaynakAbonelikleriniKaldir(gonderen As Object, olay As EventArgs)
        For Each abonelik In kaynakAbonelikleri.Values
            abonelik.Invoke()
        Next

        kaynakAbonelikleri.Clear()
    End Sub

    ''' <summary>
    ''' Disposable token returned by TakibiDurdur; disposing it lifts one level of suspension.
    ''' </summary>
    Private Class TakibiDevamEttirmeKapsami
        Implements IDisposable

        Private takip As KayitDegisiklikTakibi

        Public Sub New(deger As KayitDegisiklikTakibi)
            takip = deger
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Clearing the reference makes a second Dispose a no-op, so the counter is never
            ' decremented twice by one scope.
            If takip Is Nothing Then
                Return
            End If

            takip.takibiDurdurmaSayisi -= 1
            takip = Nothing
        End Sub
    End Class
End Class
