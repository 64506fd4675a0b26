' The application's helper library (HelpersAutoprov): the editor's application settings, as web.config's
' appSettings hold them (software folder, page title, the page sizes of the lists).
Imports System.Configuration

Namespace HelpersAutoprov

    Public Class Config

        Private Shared ReadOnly Fields() As String = {"DEFAULT_SOFTWARE_FOLDER_PATH", "DEFAULT_PAGE_TITLE", "DEFAULT_COUNT_ACCOUNTS", "DEFAULT_COUNT_AGENTS",
                                                      "DEFAULT_COUNT_ALL_LOGS", "DEFAULT_COUNT_GROUPS", "DEFAULT_COUNT_LOGS", "DEFAULT_COUNT_SCHEMES"}

        Private Shared Function Setting(name As String) As String
            Dim value As String = ConfigurationManager.AppSettings(name)
            If name = "DEFAULT_SOFTWARE_FOLDER_PATH" AndAlso String.IsNullOrEmpty(value) Then value = ConfigurationManager.AppSettings("APP_DATA_FOLDER")
            Return If(value, "")
        End Function

        Private Shared Function Count(name As String) As Integer
            Dim n As Integer
            Integer.TryParse(Setting(name), n)
            Return n
        End Function

        ''' <summary>Reads the settings; False when no software folder is configured.</summary>
        Public Shared Function GetAppConfiguration(ByRef softwareFolderPath As String, ByRef pageTitle As String, ByRef countAccounts As Integer, ByRef countAgents As Integer,
                                                   ByRef countAllLogs As Integer, ByRef countGroups As Integer, ByRef countLogs As Integer, ByRef countSchemes As Integer) As Boolean
            softwareFolderPath = Setting(Fields(0))
            pageTitle = Setting(Fields(1))
            countAccounts = Count(Fields(2))
            countAgents = Count(Fields(3))
            countAllLogs = Count(Fields(4))
            countGroups = Count(Fields(5))
            countLogs = Count(Fields(6))
            countSchemes = Count(Fields(7))
            Return softwareFolderPath > ""
        End Function

        ''' <summary>The settings as a data set with the table "field" (id, value, type, Columns) for the configuration page.</summary>
        Public Shared Sub ReadAppConfiguration(ByRef ds As DataSet)
            ds = New DataSet
            Dim dt As DataTable = ds.Tables.Add("field")
            dt.Columns.Add("id") : dt.Columns.Add("value") : dt.Columns.Add("type") : dt.Columns.Add("Columns", GetType(Integer))
            For Each name In Fields
                dt.Rows.Add(name.ToLower, Setting(name), "TextBox", If(name.StartsWith("DEFAULT_COUNT"), 5, 40))
            Next
        End Sub

    End Class

End Namespace
