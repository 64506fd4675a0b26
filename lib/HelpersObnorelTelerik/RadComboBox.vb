Namespace HelpersObnorelTelerik

    ''' <summary>The maker's combo box helpers.</summary>
    Public Class RadComboBox

        ''' <summary>Selects the item whose value is the given value (an enum value by its number); nothing changes when there is none.</summary>
        Public Shared Sub SetSelectedItemList(combo As Telerik.Web.UI.RadComboBox, value As Object)
            Dim text As String = If(TypeOf value Is [Enum], Convert.ToInt64(value).ToString(), Convert.ToString(value))
            Dim item As Telerik.Web.UI.RadComboBoxItem = combo.FindItemByValue(text)
            If item Is Nothing Then Return
            combo.SelectedIndex = combo.Items.IndexOf(item)
        End Sub

    End Class

End Namespace
