Namespace HelpersObnorelTelerik

    ''' <summary>The maker's styles for the grid and combo box controls.</summary>
    Public Class Style

        ''' <summary>
        ''' Every rule in this class's sheet is scoped under .RadGrid, so it styles only markup that
        ''' a grid renders and leaves the rest of the page alone.
        ''' </summary>
        Public Class RadGrid

            ''' <summary>The application's grid look (header, rows, command row, pager, edit rows, groups, detail tables).</summary>
            Public Shared Sub SetStyle_Autoprov()
                ' The sheet is registered under the fixed key "RadGrid_Autoprov". Both master and
                ' detail tables collapse their borders. Detail tables also get their own margin
                ' and border, which sets them apart from the master rows they are nested in. Edit
                ' rows and edit forms share one background colour, which marks rows being edited.
                PageResources.RegisterStyle("RadGrid_Autoprov", "
.RadGrid { font: 12px/1.4 Arial, Helvetica, sans-serif; color: #222; }
.RadGrid table.rgMasterTable, .RadGrid table.rgDetailTable { border-collapse: collapse; }
.RadGrid table.rgDetailTable { margin: 2px 0 6px 0; border: 1px solid #d5dde5; }
.RadGrid .rgHeader { background: #e8eef4; border-bottom: 1px solid #b8c4d0; padding: 4px 6px; text-align: left; font-weight: bold; white-space: nowrap; }
.RadGrid .rgHeader a { color: #222; text-decoration: none; }
.RadGrid .rgRow td, .RadGrid .rgAltRow td, .RadGrid .rgEditRow td { padding: 3px 6px; border-bottom: 1px solid #e2e6ea; vertical-align: middle; }
.RadGrid .rgAltRow { background: #f7f9fb; }
.RadGrid .rgSelectedRow { background: #dbe8f5; }
.RadGrid .rgEditRow, .RadGrid .rgEditForm td { background: #fffbe6; }
.RadGrid .rgEditForm td { padding: 6px; border-bottom: 1px solid #e2e6ea; }
.RadGrid .rgCommandRow td, .RadGrid .rgPager td { padding: 4px 6px; background: #f0f3f6; border-bottom: 1px solid #d5dde5; }
.RadGrid .rgCommandRow img, .RadGrid .rgCommandRow a, .RadGrid .rgCommandRow input { vertical-align: middle; }
.RadGrid .rgPager a, .RadGrid .rgPager span { margin-right: 4px; }
.RadGrid .rgCurrentPage { font-weight: bold; }
.RadGrid .rgDisabled { color: #aaa; }
.RadGrid .rgInfoPart { float: right; color: #666; }
.RadGrid .rgGroupHeader td { background: #eef2f6; font-weight: bold; padding: 4px 6px; }
.RadGrid .rgNestedViewCell { padding: 2px 0 6px 0; }
.RadGrid .rgExpandCol { width: 16px; text-align: center; }
.RadGrid .rgExpandCol a { text-decoration: none; font-weight: bold; }
.RadGrid .rgNoRecords td { padding: 6px; color: #777; }
.RadGrid .rgRowDeleted td { color: #999; }
")
            End Sub

        End Class

        ''' <summary>
        ''' The combo box selectors are built from SkinFolder at the moment SetStyle_HomeCockpit
        ''' runs. Any change to SkinFolder must therefore come before that call.
        ''' </summary>
        Public Class ComboBox

            ''' <summary>Skin name the combo boxes use (class RadComboBox_&lt;SkinFolder&gt;).</summary>
            Public Shared Property SkinFolder As String = "Default"

            ''' <summary>The combo box look of the application's pages.</summary>
            Public Shared Sub SetStyle_HomeCockpit()
                ' An empty or Nothing SkinFolder falls back to "Default". This keeps the selectors
                ' from turning into ".RadComboBox_ select".
                Dim skin As String = If(String.IsNullOrEmpty(SkinFolder), "Default", SkinFolder)
                ' String.Format puts the skin into {0}, which is why every literal CSS brace is
                ' doubled as {{ or }}. With SkinFolder "Blue", the first rule reads
                ' ".RadComboBox_Blue select { … }". The registration key does not include the skin
                ' name.
                PageResources.RegisterStyle("RadComboBox_HomeCockpit", String.Format("
.RadComboBox_{0} select {{ font: 12px Arial, Helvetica, sans-serif; padding: 2px 4px; border: 1px solid #a9b4bf; border-radius: 3px; background: #fff; }}
.RadComboBox_{0} .rcbLabel {{ font: 12px Arial, Helvetica, sans-serif; margin-right: 4px; }}
", skin))
            End Sub

        End Class

    End Class

End Namespace
