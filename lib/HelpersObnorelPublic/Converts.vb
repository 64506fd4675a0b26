' The maker's general helper library (HelpersObnorelPublic): conversions.
Namespace HelpersObnorelPublic

    Public Class Converts

        ''' <summary>A table of the enum's members with the columns "value" and "name"; sorted by name when asked.</summary>
        Public Shared Function EnumToDataTable(enumType As Type, sortByName As Boolean) As DataTable
            Dim dt As New DataTable(enumType.Name)
            dt.Columns.Add("value", GetType(Integer))
            dt.Columns.Add("name", GetType(String))
            For Each e As Structures.Enumm In EnumToGeneric(enumType, sortByName)
                dt.Rows.Add(e.Value, e.Name)
            Next
            Return dt
        End Function

        Public Shared Function EnumToGeneric(enumType As Type, sortByName As Boolean) As List(Of Structures.Enumm)
            Dim list As New List(Of Structures.Enumm)
            ' Members that share a value (aliases) are listed once.
            For Each name In [Enum].GetNames(enumType)
                Dim value As Integer = Convert.ToInt32([Enum].Parse(enumType, name))
                If Not list.Exists(Function(e) e.Value = value) Then list.Add(New Structures.Enumm With {.Name = name, .Value = value})
            Next
            If sortByName Then list.Sort(Function(a, b) String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase))
            Return list
        End Function

        Public Class Exceptions
            ''' <summary>The exception and its inner exceptions as text.</summary>
            Public Shared Function Exception2String(ex As Exception) As String
                Dim sb As New System.Text.StringBuilder
                Do While ex IsNot Nothing
                    sb.AppendLine(ex.GetType.FullName & ": " & ex.Message)
                    sb.AppendLine(ex.StackTrace)
                    ex = ex.InnerException
                Loop
                Return sb.ToString
            End Function
        End Class

    End Class

End Namespace
