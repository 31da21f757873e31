Imports Telerik.WinControls.UI

''' <summary>Suggest helper of the Telerik-style drop-downs: in Contains mode an item is suggested when
''' every word typed appears in its text, in any order and ignoring case.</summary>
Public Class CustomAutoCompleteSuggestHelper
    Inherits AutoCompleteSuggestHelper

    Public Sub New(owner As RadDropDownListElement)
        MyBase.New(owner)
    End Sub

    Protected Overrides Function DefaultFilter(item As RadListDataItem) As Boolean
        If SuggestMode = SuggestMode.Contains Then Return ContienePalabras(item.Text, Filter)
        Return MyBase.DefaultFilter(item)
    End Function
End Class
