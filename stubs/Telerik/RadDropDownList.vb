' Stand-in for Telerik UI for WinForms (assembly Telerik.WinControls.UI), not Telerik's code:
' RadDropDownList and RadCheckedDropDownList with their items, element and suggest helper, built on
' a ComboBox and a CheckedListBox. They list, select and check the items of their DataSource.
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    Public Enum SuggestMode
        StartsWith
        Contains
    End Enum

    Public Class RadListDataItem
        Public Property Text As String
        Public Property Value As Object
        Public Property DataBoundItem As Object
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class RadCheckedListDataItem
        Inherits RadListDataItem
        Friend Owner As RadCheckedDropDownList
        Friend _checked As Boolean
        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
                Owner?.MarcarEnVista(Me)
            End Set
        End Property
    End Class

    Public Class RadDropDownListElement
        Friend Sub New(owner As RadDropDownList)
            Me.Owner = owner
            AutoCompleteSuggest = New AutoCompleteSuggestHelper(Me)
        End Sub
        Public ReadOnly Property Owner As RadDropDownList
        Public Property AutoCompleteSuggest As AutoCompleteSuggestHelper
    End Class

    ''' <summary>Tells which items suggest the text typed (Filter): those starting with it; DefaultFilter may be overridden.</summary>
    Public Class AutoCompleteSuggestHelper
        Public Sub New(owner As RadDropDownListElement)
            Me.Owner = owner
        End Sub
        Public ReadOnly Property Owner As RadDropDownListElement
        Public Property SuggestMode As SuggestMode = SuggestMode.StartsWith
        Public Property Filter As String = ""
        ''' <summary>
        ''' SuggestMode is never read here: the match is always StartsWith, ignoring case, even when
        ''' SuggestMode is Contains, whereas Telerik's helper matches anywhere in the text in that
        ''' mode.
        ''' </summary>
        Protected Overridable Function DefaultFilter(item As RadListDataItem) As Boolean
            Return If(item.Text, "").StartsWith(Filter, StringComparison.CurrentCultureIgnoreCase)
        End Function
        Public Function Sugerencias(texto As String) As List(Of RadListDataItem)
            Filter = texto
            Return Owner.Owner.Items.Where(AddressOf DefaultFilter).ToList
        End Function
    End Class

    Public Class RadDropDownList
        Inherits UserControl
        Implements ISupportInitialize

        Protected vista As ListControl
        Protected mostrando As Boolean
        Private _ds As Object, _display As String = "", _value As String = ""
        Private _sel As RadListDataItem

        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            DropDownListElement = New RadDropDownListElement(Me)
            vista = CrearVista()
            vista.Dock = DockStyle.Fill
            Controls.Add(vista)
        End Sub

        Protected Overridable Function CrearVista() As ListControl
            Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown}
            AddHandler cb.SelectedIndexChanged, Sub() If Not mostrando AndAlso cb.SelectedIndex >= 0 Then SelectedItem = cb.SelectedItem
            AddHandler cb.TextUpdate, Sub() Sugerir(cb)
            AddHandler cb.Leave, Sub() Confirmar(cb)
            Return cb
        End Function

        ' While typing, the drop-down holds only the items the suggest helper accepts.
        Private Sub Sugerir(cb As ComboBox)
            If AutoCompleteMode = AutoCompleteMode.None OrElse DropDownListElement.AutoCompleteSuggest Is Nothing Then Return
            Dim t = cb.Text
            Dim lst = DropDownListElement.AutoCompleteSuggest.Sugerencias(t)
            Mostrar(lst)
            cb.Text = t
            cb.SelectionStart = t.Length
        End Sub

        ' On leaving, a typed text chooses the first suggestion; the whole list comes back.
        Private Sub Confirmar(cb As ComboBox)
            If cb.Text <> "" AndAlso cb.Items.Count > 0 AndAlso (_sel Is Nothing OrElse cb.Text <> _sel.Text) Then SelectedItem = cb.Items(0)
            Mostrar(Items)
        End Sub

        Protected Overridable Sub Mostrar(lst As IEnumerable(Of RadListDataItem))
            mostrando = True
            VistaItems.Clear()
            For Each it In lst.ToList
                VistaItems.Add(it)
            Next
            vista.SelectedIndex = Posicion(_sel)
            mostrando = False
        End Sub

        Private Function VistaItems() As IList
            Return CType(vista, Object).Items
        End Function

        Private Function Posicion(it As RadListDataItem) As Integer
            Return If(it Is Nothing, -1, VistaItems.IndexOf(it))
        End Function

        Protected Overridable Function NuevoItem() As RadListDataItem
            Return New RadListDataItem
        End Function

        Private Sub Enlazar()
            Items.Clear()
            If _ds IsNot Nothing Then
                For Each o In CType(_ds, IEnumerable)
                    Dim it = NuevoItem()
                    it.DataBoundItem = o
                    it.Text = Convert.ToString(If(_display = "", o, CallByName(o, _display, CallType.Get)))
                    it.Value = If(_value = "", o, CallByName(o, _value, CallType.Get))
                    Items.Add(it)
                Next
            End If
            _sel = Nothing
            Mostrar(Items)
            SelectedItem = Items.FirstOrDefault
        End Sub

        Protected Sub AvisarCambio()
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Sub

        <Browsable(False)> Public ReadOnly Property DropDownListElement As RadDropDownListElement
        <Browsable(False)> Public ReadOnly Property Items As New List(Of RadListDataItem)
        Public Property AutoCompleteMode As AutoCompleteMode = AutoCompleteMode.None

        <Browsable(False)> Public Property DataSource As Object
            Get
                Return _ds
            End Get
            Set(value As Object)
                _ds = value
                Enlazar()
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return _display
            End Get
            Set(value As String)
                _display = If(value, "")
                Enlazar()
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return _value
            End Get
            Set(value As String)
                _value = If(value, "")
                Enlazar()
            End Set
        End Property

        <Browsable(False)> Public Property SelectedItem As RadListDataItem
            Get
                Return _sel
            End Get
            Set(value As RadListDataItem)
                If value Is _sel Then Return
                _sel = value
                mostrando = True
                vista.SelectedIndex = Posicion(value)
                mostrando = False
                AvisarCambio()
            End Set
        End Property

        <Browsable(False)> Public Property SelectedIndex As Integer
            Get
                Return Items.IndexOf(_sel)
            End Get
            Set(value As Integer)
                SelectedItem = If(value >= 0 AndAlso value < Items.Count, Items(value), Nothing)
            End Set
        End Property

        ''' <summary>The ValueMember of the selected item; set, it selects the item whose value reads the same (or none).</summary>
        <Browsable(False)> Public Property SelectedValue As Object
            Get
                Return _sel?.Value
            End Get
            Set(value As Object)
                SelectedItem = Items.Find(Function(x) Convert.ToString(x.Value) = Convert.ToString(value))
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A list of check boxes over the DataSource; checking an item raises SelectedIndexChanged.</summary>
    Public Class RadCheckedDropDownList
        Inherits RadDropDownList

        Private tecleado As String = "", ultimaTecla As Date

        Protected Overrides Function CrearVista() As ListControl
            Dim lb As New CheckedListBox With {.CheckOnClick = True, .IntegralHeight = False}
            AddHandler lb.SelectedIndexChanged, Sub() If Not mostrando AndAlso lb.SelectedIndex >= 0 Then SelectedItem = lb.SelectedItem
            AddHandler lb.ItemCheck, Sub(s, e)
                                         DirectCast(lb.Items(e.Index), RadCheckedListDataItem)._checked = (e.NewValue = CheckState.Checked)
                                         If Not mostrando Then AvisarCambio()
                                     End Sub
            ' Typed letters (a pause starts anew) select the first item the suggest helper accepts.
            AddHandler lb.KeyPress, Sub(s, e)
                                        If AutoCompleteMode = AutoCompleteMode.None OrElse Char.IsControl(e.KeyChar) Then Return
                                        If (Date.Now - ultimaTecla).TotalSeconds > 1 Then tecleado = ""
                                        tecleado &= e.KeyChar
                                        ultimaTecla = Date.Now
                                        Dim it = DropDownListElement.AutoCompleteSuggest?.Sugerencias(tecleado).FirstOrDefault
                                        If it IsNot Nothing Then SelectedItem = it
                                        e.Handled = True
                                    End Sub
            Return lb
        End Function

        Protected Overrides Function NuevoItem() As RadListDataItem
            Return New RadCheckedListDataItem With {.Owner = Me}
        End Function

        Protected Overrides Sub Mostrar(lst As IEnumerable(Of RadListDataItem))
            MyBase.Mostrar(lst)
            mostrando = True
            For Each it As RadCheckedListDataItem In lst
                MarcarEnVista(it)
            Next
            mostrando = False
        End Sub

        Friend Sub MarcarEnVista(it As RadCheckedListDataItem)
            Dim lb = DirectCast(vista, CheckedListBox), i = lb.Items.IndexOf(it)
            If i >= 0 AndAlso lb.GetItemChecked(i) <> it.Checked Then lb.SetItemChecked(i, it.Checked)
        End Sub

        <Browsable(False)> Public Shadows ReadOnly Property Items As List(Of RadCheckedListDataItem)
            Get
                ' Each read builds a new list, so adding to or removing from it leaves the control
                ' unchanged, unlike Telerik, whose Items is the control's own live collection.
                Return MyBase.Items.Cast(Of RadCheckedListDataItem).ToList
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property CheckedItems As List(Of RadCheckedListDataItem)
            Get
                Return Items.FindAll(Function(x) x.Checked)
            End Get
        End Property
    End Class

End Namespace
