Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

''' <summary>The change tracker on a real, shown form (under Xvfb).</summary>
Public Class KayitDegisiklikTakibiTests
    Implements IDisposable

    ''' <summary>The host program's form; Tus hands a key to the form as a key press would.</summary>
    Private Class Pencere
        Inherits Form

        ''' <summary>
        ''' OnKeyDown raises the form's KeyDown event directly, so tests can send keys without a
        ''' keyboard or focus.
        ''' </summary>
        Public Sub Tus(olay As KeyEventArgs)
            OnKeyDown(olay)
        End Sub
    End Class

    ''' <summary>
    ''' Each fact gets a new instance, so the form, the controls and the tracker are rebuilt for
    ''' every test and disposed in Dispose.
    ''' </summary>
    Private ReadOnly form As New Pencere
    Private ReadOnly metin As New TextBox
    Private ReadOnly secim As New CheckBox
    Private ReadOnly editor As New BaseEdit
    Private ReadOnly diger As New TextBox
    Private ReadOnly grid As New GridControl
    Private ReadOnly gorunum As New GridView
    Private ReadOnly kolon As New GridColumn
    Private ReadOnly tablo As New DataTable
    Private ReadOnly takip As KayitDegisiklikTakibi

    Public Sub New()
        tablo.Columns.Add("AD")
        tablo.Rows.Add("ilk")
        gorunum.Columns.Add(kolon)
        grid.MainView = gorunum
        form.Controls.AddRange({metin, secim, editor, diger, grid})
        ' The tracker is attached before the form loads, and the values set in Load are the
        ' starting point: the first assertions expect Bekle to be false.
        takip = New KayitDegisiklikTakibi(form)
        AddHandler form.Load, Sub()
                                  metin.Text = "A"
                                  editor.EditValue = 5
                                  grid.DataSource = tablo
                              End Sub
        ' Show raises Load, and DoEvents pumps the pending messages so the handlers have run
        ' before any test starts.
        form.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Simulates typing: the control gets focus first, because the tests expect values set while
    ''' another control has focus to count as no change.
    ''' </summary>
    Private Sub Yaz(kontrol As Control, deger As Object)
        kontrol.Focus()
        ' Lets the focus change be processed before the value changes.
        Application.DoEvents()
        If TypeOf kontrol Is BaseEdit Then
            CType(kontrol, BaseEdit).EditValue = deger
        ElseIf TypeOf kontrol Is CheckBox Then
            ' The Object argument is converted to Boolean implicitly, which needs Option Strict
            ' Off.
            CType(kontrol, CheckBox).Checked = deger
        Else
            kontrol.Text = deger
        End If
    End Sub

    <Fact>
    Public Sub TypedChanges_SetBekle_AndTypingBackClearsIt()
        Assert.False(takip.Bekle)
        ' The tracker compares against the starting values, so typing "A" back clears Bekle again.
        Yaz(metin, "AB")
        Assert.True(takip.Bekle)
        Yaz(metin, "A")
        Assert.False(takip.Bekle)
        Yaz(secim, True)
        Assert.True(takip.Bekle)
        ' Unchecking restores the checkbox, so the Bekle asserted after this comes only from the
        ' editor.
        Yaz(secim, False)
        Yaz(editor, 6)
        Assert.True(takip.Bekle)
    End Sub

    <Fact>
    Public Sub ValuesSetFromCode_Disabled_ReadOnly_OrWhileStopped_AreNoChanges()
        ' Focus is moved away first, so the next two assignments count as code, not typing.
        diger.Focus()
        Application.DoEvents()
        metin.Text = "kod"
        editor.EditValue = 7
        Assert.False(takip.Bekle)
        ' A read-only editor, a read-only textbox and a disabled checkbox all ignore even focused
        ' input.
        editor.Properties.ReadOnly = True
        Yaz(editor, 8)
        metin.ReadOnly = True
        Yaz(metin, "salt")
        metin.ReadOnly = False
        secim.Enabled = False
        Yaz(secim, True)
        Assert.False(takip.Bekle)
        ' TakibiDurdur returns a disposable and can be nested; nothing done inside, even setting
        ' Bekle to True, is still true once the outer block ends.
        Using takip.TakibiDurdur()
            Using takip.TakibiDurdur()
                Yaz(metin, "dis")
            End Using
            Yaz(metin, "ic")
            takip.Bekle = True
        End Using
        Assert.False(takip.Bekle)
        Yaz(metin, "sonra")
        Assert.True(takip.Bekle)
    End Sub

    <Fact>
    Public Sub Clearing_MakesCurrentValuesTheStartingPoint()
        Yaz(metin, "B")
        ' The current "B" becomes the starting value, so typing the original "A" now counts as a
        ' change.
        takip.DegisiklikleriTemizle()
        Assert.False(takip.Bekle)
        Yaz(metin, "A")
        Assert.True(takip.Bekle)
        ' Bekle can also be set directly in either direction.
        takip.Bekle = False
        Assert.False(takip.Bekle)
        takip.Bekle = True
        Assert.True(takip.Bekle)
        takip.Bekle = False

        Yaz(metin, "C")
        Yaz(diger, "D")
        ' Only metin's current value becomes its new starting point: diger still differs from its
        ' own, so Bekle stays true.
        takip.AlanlariTemizle(metin)
        Assert.True(takip.Bekle)
        Yaz(diger, "")
        Assert.False(takip.Bekle)
        Yaz(metin, "A")
        Assert.True(takip.Bekle)
    End Sub

    <Fact>
    Public Sub GridSourceEdits_CountWhenTheViewAndAColumnAreEditable()
        ' An edit to the bound table counts even though no control was typed into.
        tablo.Rows(0)("AD") = "degisti"
        Assert.True(takip.Bekle)
        takip.Bekle = False
        ' Accepting the table's changes does not set Bekle.
        tablo.AcceptChanges()
        Assert.False(takip.Bekle)
        ' Adding a row does not count while the column cannot be edited, deleting does not count
        ' while the view cannot be edited, and Clear counts once both are editable.
        kolon.OptionsColumn.AllowEdit = False
        tablo.Rows.Add("yeni")
        Assert.False(takip.Bekle)
        kolon.OptionsColumn.AllowEdit = True
        gorunum.OptionsBehavior.Editable = False
        tablo.Rows(0).Delete()
        Assert.False(takip.Bekle)
        gorunum.OptionsBehavior.Editable = True
        tablo.Clear()
        Assert.True(takip.Bekle)
    End Sub

    <Fact>
    Public Sub GridSources_AreWatchedThroughWrappers_AndAReplacedSourceIsDropped()
        Dim ikinci As New DataTable
        ikinci.Columns.Add("AD")
        ' The new source is a BindingSource over a DataView; the tracker reaches the underlying
        ' table, and the replaced table is no longer watched.
        grid.DataSource = New BindingSource With {.DataSource = ikinci.DefaultView}
        tablo.Rows.Add("eski tablo")
        Assert.False(takip.Bekle)
        ikinci.Rows.Add("x")
        Assert.True(takip.Bekle)
        takip.Bekle = False

        Dim liste As New BindingList(Of String)
        ' A BindingList is watched as well, and the table from the previous source is dropped.
        grid.DataSource = liste
        ikinci.Rows.Add("y")
        Assert.False(takip.Bekle)
        liste.Add("z")
        Assert.True(takip.Bekle)
    End Sub

    <Fact>
    Public Sub Escape_ClosesTheForm_UnlessAlreadyHandled_OrEndingAnEditOrPopup()
        Dim baska As New Pencere
        ' This form's own KeyDown handler marks Escape as handled, so the tracker must leave the
        ' form open.
        AddHandler baska.KeyDown, Sub(s, olay) olay.Handled = True
        Dim baskaTakip As New KayitDegisiklikTakibi(baska)
        baska.Show()
        baska.Tus(New KeyEventArgs(Keys.Escape))
        Assert.True(baska.Visible)
        baska.Dispose()

        ' Key preview hands the form Escape first: a cell edit or an open popup takes it.
        gorunum.ShowEditor()
        ' While a cell editor is open, Escape ends the edit and the form stays open.
        form.Tus(New KeyEventArgs(Keys.Escape))
        Assert.True(form.Visible)
        gorunum.HideEditor()
        Dim liste As New LookUpEdit
        form.Controls.Add(liste)
        ' An open popup likewise takes Escape first.
        liste.ShowPopup()
        form.Tus(New KeyEventArgs(Keys.Escape))
        Assert.True(form.Visible)
        liste.ClosePopup()
        ' With no editor or popup open, Escape closes the form, and closing a shown modeless form
        ' disposes it.
        form.Tus(New KeyEventArgs(Keys.Escape))
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub Closing_WithNoChanges_AsksNothing()
        Dim soruldu = 0
        ' Counts how often the question is asked; with nothing changed it must not be asked at
        ' all.
        takip.KapatmaSorusu = Function()
                                  soruldu += 1
                                  Return False
                              End Function
        form.Close()
        Assert.Equal(0, soruldu)
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub Closing_StaysOpenWhenTheAnswerIsNo_OrAskingFails()
        Dim cevap = False
        ' A "no" answer keeps the form open, and so does a question that throws; only True lets it
        ' close.
        takip.KapatmaSorusu = Function() cevap
        Yaz(metin, "degisti")
        form.Close()
        Assert.True(form.Visible)
        takip.KapatmaSorusu = Function()
                                  Throw New InvalidOperationException()
                              End Function
        form.Close()
        Assert.True(form.Visible)
        takip.KapatmaSorusu = Function() True
        form.Close()
        Assert.True(form.IsDisposed)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposes the form, and its controls with it, after each fact.
        form.Dispose()
    End Sub
End Class
