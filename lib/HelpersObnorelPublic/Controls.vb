' The maker's general helper library (HelpersObnorelPublic): reading and setting web controls.
Imports System.Web.UI.WebControls

Namespace HelpersObnorelPublic

    Public Class Controls

        ''' <summary>1 when the box is checked, else 0.</summary>
        Public Shared Function GetCheckBoxValue(box As CheckBox) As Integer
            Return If(box.Checked, 1, 0)
        End Function

        ''' <summary>Selects the item whose value is the given value (an enum by its number); none when no item has it.</summary>
        Public Shared Sub SetSelectedItem(list As DropDownList, value As Object)
            Dim text As String
            If TypeOf value Is [Enum] Then
                text = Convert.ToInt64(value).ToString
            Else
                text = Convert.ToString(value)
            End If
            list.ClearSelection()
            Dim item As ListItem = list.Items.FindByValue(text)
            If item IsNot Nothing Then item.Selected = True
        End Sub

    End Class

End Namespace
