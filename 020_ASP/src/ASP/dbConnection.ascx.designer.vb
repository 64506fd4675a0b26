Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class editor_system_dbconnection_ascx
    Inherits Global.editor_system_dbConnection

    Private Shared __initialized As Boolean
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/editor/system/dbConnection.ascx"
        If Not __initialized Then
            __initialized = True
        End If
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControlhid_dbType() As HiddenField
        Dim ctrl As New HiddenField()
        hid_dbType = ctrl
        ctrl.ID = "hid_dbType"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 126, 50, False})
        Return ctrl
    End Function

    Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
        Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            Return helperType.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    Private Sub __PageInspector_SetTraceData(parameters As Object())
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 176, 2, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhid_saveDone() As HiddenField
        Dim ctrl As New HiddenField()
        hid_saveDone = ctrl
        ctrl.ID = "hid_saveDone"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 178, 52, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "        " & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 230, 12, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_serverDesc() As Label
        Dim ctrl As New Label()
        lbl_serverDesc = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_serverDesc"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 360, 48, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_serverDesc()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 356, 57, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlval_serverDesc() As Label
        Dim ctrl As New Label()
        val_serverDesc = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "val_serverDesc"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 453, 48, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As Label = __BuildControlval_serverDesc()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 423, 83, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control7()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control8()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control6(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 342, 175, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_serverID() As Label
        Dim ctrl As New Label()
        lbl_serverID = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_serverID"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 541, 46, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_serverID()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 537, 55, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlval_serverID() As Label
        Dim ctrl As New Label()
        val_serverID = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "val_serverID"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 632, 46, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As Label = __BuildControlval_serverID()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 602, 81, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control10(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control11()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control12()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control10(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 523, 171, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_serverURL() As Label
        Dim ctrl As New Label()
        lbl_serverURL = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_serverURL"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 718, 47, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_serverURL()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 714, 56, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlval_serverURL() As Label
        Dim ctrl As New Label()
        val_serverURL = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "val_serverURL"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 810, 47, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As Label = __BuildControlval_serverURL()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 780, 82, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control15()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control16()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control14(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 700, 173, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(rows As HtmlTableRowCollection)
        Dim row1 As HtmlTableRow = __BuildControl__control5()
        rows.Add(row1)
        Dim row2 As HtmlTableRow = __BuildControl__control9()
        rows.Add(row2)
        Dim row3 As HtmlTableRow = __BuildControl__control13()
        rows.Add(row3)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControltbl_server() As HtmlTable
        Dim table As New HtmlTable()
        tbl_server = table
        table.CellPadding = 0
        table.CellSpacing = 0
        table.ID = "tbl_server"
        CType(table, IAttributeAccessor).SetAttribute("style", "margin:10px 0px")
        __BuildControl__control4(table.Rows)
        Me.__PageInspector_SetTraceData(New Object() {table, Nothing, 242, 641, False})
        Return table
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "        " & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 883, 12, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_dbType() As Label
        Dim ctrl As New Label()
        lbl_dbType = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_dbType"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1009, 44, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_dbType()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1005, 53, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldd_dbType() As DropDownList
        Dim ctrl As New DropDownList()
        dd_dbType = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "dd_dbType"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1098, 50, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As DropDownList = __BuildControldd_dbType()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1068, 85, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control21()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control22()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control20(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 991, 173, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(rows As HtmlTableRowCollection)
        Dim row1 As HtmlTableRow = __BuildControl__control19()
        rows.Add(row1)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControltbl_db() As HtmlTable
        Dim table As New HtmlTable()
        tbl_db = table
        table.CellPadding = 0
        table.CellSpacing = 0
        table.ID = "tbl_db"
        CType(table, IAttributeAccessor).SetAttribute("style", "margin:10px 0px")
        __BuildControl__control18(table.Rows)
        Me.__PageInspector_SetTraceData(New Object() {table, Nothing, 895, 279, False})
        Return table
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1174, 4, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_mysql_host() As Label
        Dim ctrl As New Label()
        lbl_mysql_host = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_mysql_host"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1271, 48, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_mysql_host()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1267, 57, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_mysql_host() As TextBox
        Dim ctrl As New TextBox()
        tBox_mysql_host = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "tBox_mysql_host"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1364, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As TextBox = __BuildControltBox_mysql_host()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1334, 86, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control26(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control27()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control28()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control26(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 1253, 178, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_mysql_port() As Label
        Dim ctrl As New Label()
        lbl_mysql_port = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_mysql_port"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1455, 48, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_mysql_port()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1451, 57, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_mysql_port() As TextBox
        Dim ctrl As New TextBox()
        tBox_mysql_port = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "tBox_mysql_port"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1548, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control32() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As TextBox = __BuildControltBox_mysql_port()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1518, 86, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control30(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control31()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control32()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control30(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 1437, 178, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_mysql_database() As Label
        Dim ctrl As New Label()
        lbl_mysql_database = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_mysql_database"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1639, 52, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_mysql_database()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1635, 61, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_mysql_database() As TextBox
        Dim ctrl As New TextBox()
        tBox_mysql_database = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "tBox_mysql_database"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1736, 55, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control36() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As TextBox = __BuildControltBox_mysql_database()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1706, 90, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control34(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control35()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control36()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control34(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 1621, 186, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_mysql_user() As Label
        Dim ctrl As New Label()
        lbl_mysql_user = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_mysql_user"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1831, 48, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control39() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_mysql_user()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1827, 57, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_mysql_user() As TextBox
        Dim ctrl As New TextBox()
        tBox_mysql_user = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "tBox_mysql_user"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1924, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As TextBox = __BuildControltBox_mysql_user()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1894, 86, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control38(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control39()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control40()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control38(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 1813, 178, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_mysql_password() As Label
        Dim ctrl As New Label()
        lbl_mysql_password = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_mysql_password"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2015, 52, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_mysql_password()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 2011, 61, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_mysql_password() As TextBox
        Dim ctrl As New TextBox()
        tBox_mysql_password = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "tBox_mysql_password"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2112, 55, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control44() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As TextBox = __BuildControltBox_mysql_password()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 2082, 90, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control42(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control43()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control44()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control41() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control42(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 1997, 186, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_mysql_timeout() As Label
        Dim ctrl As New Label()
        lbl_mysql_timeout = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_mysql_timeout"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2207, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control47() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_mysql_timeout()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 2203, 60, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_mysql_timeout() As TextBox
        Dim ctrl As New TextBox()
        tBox_mysql_timeout = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "tBox_mysql_timeout"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2303, 54, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control48() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As TextBox = __BuildControltBox_mysql_timeout()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 2273, 89, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control46(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control47()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control48()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control45() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control46(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 2189, 184, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_mysql_check() As Label
        Dim ctrl As New Label()
        lbl_mysql_check = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_mysql_check"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2397, 49, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control51() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_mysql_check()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 2393, 58, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control53() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2492, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtn_mysql_check() As ImageButton
        Dim ctrl As New ImageButton()
        btn_mysql_check = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "btn_mysql_check"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2629, 55, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control57() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As ImageButton = __BuildControlbtn_mysql_check()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 2625, 64, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlimg_mysql_state() As Image
        Dim ctrl As New Image()
        img_mysql_state = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "img_mysql_state"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2742, 49, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control58() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left: 20px")
        Dim child As Image = __BuildControlimg_mysql_state()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 2711, 85, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_mysql_state() As Label
        Dim ctrl As New Label()
        lbl_mysql_state = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_mysql_state"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2849, 49, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control59() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left: 20px")
        Dim child As Label = __BuildControllbl_mysql_state()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 2818, 85, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control56(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control57()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control58()
        cells.Add(second)
        Dim third As HtmlTableCell = __BuildControl__control59()
        cells.Add(third)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control55() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control56(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 2599, 327, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control54(rows As HtmlTableRowCollection)
        Dim row1 As HtmlTableRow = __BuildControl__control55()
        rows.Add(row1)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControltbl_myqsl_check() As HtmlTable
        Dim table As New HtmlTable()
        tbl_myqsl_check = table
        table.CellPadding = 0
        table.CellSpacing = 0
        table.ID = "tbl_myqsl_check"
        __BuildControl__control54(table.Rows)
        Me.__PageInspector_SetTraceData(New Object() {table, Nothing, 2506, 442, False})
        Return table
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control60() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2948, 10, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control52() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left: 20px")
        Dim leadingLiteral As LiteralControl = __BuildControl__control53()
        Dim checkTable As HtmlTable
        Dim trailingLiteral As LiteralControl
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(leadingLiteral)
        checkTable = __BuildControltbl_myqsl_check()
        parser.AddParsedSubObject(checkTable)
        trailingLiteral = __BuildControl__control60()
        parser.AddParsedSubObject(trailingLiteral)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 2461, 502, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control50(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control51()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control52()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control49() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control50(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 2379, 595, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(rows As HtmlTableRowCollection)
        Dim row1 As HtmlTableRow = __BuildControl__control25()
        rows.Add(row1)
        Dim row2 As HtmlTableRow = __BuildControl__control29()
        rows.Add(row2)
        Dim row3 As HtmlTableRow = __BuildControl__control33()
        rows.Add(row3)
        Dim row4 As HtmlTableRow = __BuildControl__control37()
        rows.Add(row4)
        Dim row5 As HtmlTableRow = __BuildControl__control41()
        rows.Add(row5)
        Dim row6 As HtmlTableRow = __BuildControl__control45()
        rows.Add(row6)
        Dim row7 As HtmlTableRow = __BuildControl__control49()
        rows.Add(row7)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControltbl_mysql() As HtmlTable
        Dim table As New HtmlTable()
        tbl_mysql = table
        table.CellPadding = 0
        table.CellSpacing = 0
        table.ID = "tbl_mysql"
        __BuildControl__control24(table.Rows)
        Me.__PageInspector_SetTraceData(New Object() {table, Nothing, 1178, 1806, False})
        Return table
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control61() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2984, 4, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_oledb_path() As Label
        Dim ctrl As New Label()
        lbl_oledb_path = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_oledb_path"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3081, 48, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control65() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_oledb_path()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 3077, 57, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_oledb_path() As TextBox
        Dim ctrl As New TextBox()
        tBox_oledb_path = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "tBox_oledb_path"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3174, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control66() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As TextBox = __BuildControltBox_oledb_path()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 3144, 86, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control64(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control65()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control66()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control63() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control64(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 3063, 178, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control62(rows As HtmlTableRowCollection)
        Dim row1 As HtmlTableRow = __BuildControl__control63()
        rows.Add(row1)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControltbl_oledb() As HtmlTable
        Dim table As New HtmlTable()
        tbl_oledb = table
        table.CellPadding = 0
        table.CellSpacing = 0
        table.ID = "tbl_oledb"
        __BuildControl__control62(table.Rows)
        Me.__PageInspector_SetTraceData(New Object() {table, Nothing, 2988, 263, False})
        Return table
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control67() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3251, 4, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_sqlite_path() As Label
        Dim ctrl As New Label()
        lbl_sqlite_path = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lbl_sqlite_path"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3349, 49, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control71() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim child As Label = __BuildControllbl_sqlite_path()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 3345, 58, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_sqlite_path() As TextBox
        Dim ctrl As New TextBox()
        tBox_sqlite_path = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "tBox_sqlite_path"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3443, 52, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control72() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        CType(cell, IAttributeAccessor).SetAttribute("style", "padding-left:20px")
        Dim child As TextBox = __BuildControltBox_sqlite_path()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 3413, 87, False})
        Return cell
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control70(cells As HtmlTableCellCollection)
        Dim first As HtmlTableCell = __BuildControl__control71()
        cells.Add(first)
        Dim second As HtmlTableCell = __BuildControl__control72()
        cells.Add(second)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control69() As HtmlTableRow
        Dim row As New HtmlTableRow()
        __BuildControl__control70(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 3331, 180, False})
        Return row
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control68(rows As HtmlTableRowCollection)
        Dim row1 As HtmlTableRow = __BuildControl__control69()
        rows.Add(row1)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControltbl_sqlite() As HtmlTable
        Dim table As New HtmlTable()
        tbl_sqlite = table
        table.CellPadding = 0
        table.CellSpacing = 0
        table.ID = "tbl_sqlite"
        __BuildControl__control68(table.Rows)
        Me.__PageInspector_SetTraceData(New Object() {table, Nothing, 3255, 266, False})
        Return table
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(owner As editor_system_dbconnection_ascx)
        Dim dbTypeField As HiddenField = __BuildControlhid_dbType()
        Dim parser As IParserAccessor = owner
        parser.AddParsedSubObject(dbTypeField)
        Dim literal1 As LiteralControl = __BuildControl__control2()
        parser.AddParsedSubObject(literal1)
        Dim saveDoneField As HiddenField = __BuildControlhid_saveDone()
        parser.AddParsedSubObject(saveDoneField)
        Dim literal2 As LiteralControl = __BuildControl__control3()
        parser.AddParsedSubObject(literal2)
        Dim serverTable As HtmlTable = __BuildControltbl_server()
        parser.AddParsedSubObject(serverTable)
        Dim literal3 As LiteralControl = __BuildControl__control17()
        parser.AddParsedSubObject(literal3)
        Dim dbTable As HtmlTable = __BuildControltbl_db()
        parser.AddParsedSubObject(dbTable)
        Dim literal4 As LiteralControl = __BuildControl__control23()
        parser.AddParsedSubObject(literal4)
        Dim mysqlTable As HtmlTable = __BuildControltbl_mysql()
        parser.AddParsedSubObject(mysqlTable)
        Dim literal5 As LiteralControl = __BuildControl__control61()
        parser.AddParsedSubObject(literal5)
        Dim oledbTable As HtmlTable = __BuildControltbl_oledb()
        parser.AddParsedSubObject(oledbTable)
        Dim literal6 As LiteralControl = __BuildControl__control67()
        parser.AddParsedSubObject(literal6)
        Dim sqliteTable As HtmlTable = __BuildControltbl_sqlite()
        parser.AddParsedSubObject(sqliteTable)
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
