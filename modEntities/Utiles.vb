Imports System.ComponentModel

''' <summary>
''' Text of the differences between two objects over the named properties, read by reflection:
''' "Title: before → now" per changed value; with no previous object, "Title: now" per value.
''' </summary>
Public Class ClsDiffObject
    ''' <summary>
    ''' _titulos(i) is the title of _propiedades(i); a missing title falls back to the property
    ''' name.
    ''' </summary>
    Private ReadOnly _propiedades, _titulos As List(Of String)
    Private ReadOnly _actual, _anterior As Object
    Private ReadOnly _mostrarSinCambios, _ignorarMayusculas As Boolean
    Private ReadOnly _separador As String

    Public Sub New(propiedades As List(Of String), titulos As List(Of String), actual As Object, anterior As Object, mostrarSinCambios As Boolean, separador As String, ignorarMayusculas As Boolean)
        _propiedades = propiedades
        _titulos = titulos
        _actual = actual
        _anterior = anterior
        _mostrarSinCambios = mostrarSinCambios
        _separador = separador
        _ignorarMayusculas = ignorarMayusculas
    End Sub

    Public ReadOnly Property logDetalle As String
        Get
            Dim lineas As New List(Of String)
            For i = 0 To _propiedades.Count - 1
                ' Both values are read as strings, so the comparison below is textual.
                Dim ahora = ClsTabla.ValorPropiedad(_actual, _propiedades(i))
                Dim antes = ClsTabla.ValorPropiedad(_anterior, _propiedades(i))
                ' When mostrarSinCambios is False, equal values are skipped. ignorarMayusculas
                ' makes "abc" and "ABC" count as equal.
                If Not _mostrarSinCambios AndAlso String.Equals(ahora, antes, If(_ignorarMayusculas, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)) Then Continue For
                ' Underscores become spaces: nro_documento with no title prints "nro documento".
                Dim titulo = If(i < _titulos.Count, _titulos(i), _propiedades(i)).Replace("_", " ")
                ' With no previous object only the current value is shown, as in "Nombre: B";
                ' otherwise "Nombre: A → B".
                lineas.Add(titulo & ": " & If(_anterior Is Nothing, ahora, antes & " → " & ahora))
            Next
            Return String.Join(_separador, lineas)
        End Get
    End Property
End Class

''' <summary>A binding list for grids that sorts by the clicked column.</summary>
Public Class SortList(Of T) : Inherits BindingList(Of T)
    Private _prop As PropertyDescriptor
    Private _dir As ListSortDirection
    Private _ordenada As Boolean

    Public Sub New(lst As IEnumerable(Of T))
        ' The items are copied into a new List, which later sorting reorders in place.
        MyBase.New(lst.ToList)
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean = True

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return _ordenada
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return _prop
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return _dir
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
        ' Items is the List built in the constructor, so this cast holds and sorting in place
        ' keeps the same list object.
        Dim lst = CType(Items, List(Of T))
        ' OrderBy is stable. Descending reverses the ascending result, so equal values end up in
        ' reverse of their original order.
        Dim ordenados = lst.OrderBy(Function(x) prop.GetValue(x), Comparer(Of Object).Create(AddressOf Comparar)).ToList
        If direction = ListSortDirection.Descending Then ordenados.Reverse()
        lst.Clear()
        lst.AddRange(ordenados)
        _prop = prop
        _dir = direction
        _ordenada = True
        ' A Reset change tells a bound grid to redraw every row.
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides Sub RemoveSortCore()
        ' Only the flag is cleared; the items keep their sorted order.
        _ordenada = False
    End Sub

    Private Shared Function Comparar(a As Object, b As Object) As Integer
        ' Nothing sorts before any value: Nothing against 5 gives 0 - 1 = -1, and two Nothings
        ' give 0.
        If a Is Nothing OrElse b Is Nothing Then Return If(a Is Nothing, 0, 1) - If(b Is Nothing, 0, 1)
        ' Values of different types, or values that are not IComparable, count as equal, so they
        ' keep their relative order.
        Return If(TypeOf a Is IComparable AndAlso a.GetType Is b.GetType, CType(a, IComparable).CompareTo(b), 0)
    End Function
End Class
