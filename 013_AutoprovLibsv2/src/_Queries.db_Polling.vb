' Serves client polling. GetActivePollsCounts counts recent poll requests per active, unexpired
' scheme, and GetPollCounters lists the stored poll counts. PollMessages keeps each message in two
' rows linked by MessageEditorGUID: a poll-message row that says who sees it (scheme, group or
' account level), and a message-editor row with the text and window layout. SendMessage writes
' both rows and passes the existing keys back to SaveRow when a message for the same target
' exists, and GetLastMessage follows the newest poll-message row to its editor row. Date literals
' are formatted for the engine that SQL2.GetDbType reports.
Imports Microsoft.VisualBasic
Imports System.Data

Partial Public Class Queries2
    Public Class Polling
        Private Shared pDB_pollCounter As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_PollCounter)

        ''' <summary>
        ''' Get Polling timer for Active Schemes
        ''' </summary>
        Public Shared Function GetActivePollsCounts(ByVal licPollTimer As Integer) As System.Data.DataTable

            Dim _dbTypeSQL2 As HelpersObnorelPublic.SQL2.dbTypes = HelpersObnorelPublic.SQL2.GetDbType

            Dim db_Schemes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_Schemes)
            Dim fields As String = "GUID, pollTimer"

            Dim _where As New System.Text.StringBuilder()
            _where.Append("Active=1 AND Deleted=0")
            _where.Append(" AND (")
            ' The validity test is built per engine because each takes date literals differently:
            ' quoted for MySQL, hash-delimited for Access, unquoted for SQLite. A scheme passes
            ' when ValidUntil equals the fixed placeholder date or is today or later.
            If _dbTypeSQL2 = HelpersObnorelPublic.SQL2.dbTypes.mySQL Then
                _where.AppendFormat(" ValidUntil='{0}' OR ValidUntil>='{1}'", HelpersObnorelPublic.Common.MySqlDate(New Date(1899, 12, 31)), HelpersObnorelPublic.Common.MySqlDate(Today))
            ElseIf _dbTypeSQL2 = HelpersObnorelPublic.SQL2.dbTypes.Access Then
                _where.AppendFormat(" ValidUntil=#{0}# OR ValidUntil>=#{1}#", HelpersObnorelPublic.Common.OleDbDate(New Date(1899, 12, 31)), HelpersObnorelPublic.Common.OleDbDate(Today))
            ElseIf _dbTypeSQL2 = HelpersObnorelPublic.SQL2.dbTypes.sqlite Then
                _where.AppendFormat(" ValidUntil={0} OR ValidUntil>={1}", HelpersObnorelPublic.Common.SQLiteDate(New Date(1899, 12, 31)), HelpersObnorelPublic.Common.SQLiteDate(Today))
            End If
            _where.Append(")")

            Dim _dtActiveSchemeTimer As System.Data.DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_Schemes, fields, , , _where.ToString)

            ' _added starts at -1 and counts appended scheme clauses. The first clause therefore
            ' opens with "(" and later ones with " OR (", and a value of -1 after the loop means
            ' no active scheme was found.
            Dim _added As Integer = -1
            Dim _sql As New System.Text.StringBuilder
            _sql.Append("SELECT SchemeGUID, COUNT(*) AS ActivePolls FROM ninja_poll_requests")
            _sql.Append(" WHERE (")

            For Each _Row As System.Data.DataRow In _dtActiveSchemeTimer.Rows
                Dim _poll As Integer = CInt(_Row("PollTimer"))

                ' A scheme PollTimer of 0 falls back to licPollTimer.
                If _poll = 0 Then _poll = licPollTimer

                Dim _now As Date = Date.Now
                ' The window reaches back the poll interval plus 5 seconds, so a client polling on
                ' schedule still falls inside it. Example: PollTimer 60 evaluated at 12:00:00
                ' counts requests with PollDate after 11:58:55.
                Dim _dateFrom As Date = _now.AddSeconds(-_poll - 5)

                _added += 1
                _sql.Append(IIf(_added = 0, "(", " OR ("))
                _sql.AppendFormat("SchemeGUID='{0}' AND ", Replace(_Row("GUID").ToString, "'", "''"))

                If _dbTypeSQL2 = HelpersObnorelPublic.SQL2.dbTypes.mySQL Then
                    _sql.AppendFormat(" PollDate>'{0}'", HelpersObnorelPublic.Common.MySqlDate(_dateFrom, True))
                ElseIf _dbTypeSQL2 = HelpersObnorelPublic.SQL2.dbTypes.Access Then
                    _sql.AppendFormat(" PollDate>#{0}#", HelpersObnorelPublic.Common.OleDbDate(_dateFrom, True))
                ElseIf _dbTypeSQL2 = HelpersObnorelPublic.SQL2.dbTypes.sqlite Then
                    _sql.AppendFormat(" PollDate>{0}", HelpersObnorelPublic.Common.SQLiteDate(_dateFrom))
                End If

                _sql.Append(")")
            Next

            ' With no active schemes, the WHERE would otherwise hold empty parentheses; the LICID
            ' condition keeps the statement well-formed. Grouping yields one row per scheme with
            ' its ActivePolls count, and schemes with no recent requests are absent.
            If _added = -1 Then _sql.Append("LICID=''")

            _sql.Append(")")

            _sql.Append(" GROUP BY SchemeGUID")
            Dim _dtCounts As System.Data.DataTable = HelpersObnorelPublic.SQL2.GetDataTable(_sql)

            Return _dtCounts
        End Function

        ''' <summary>
        ''' e.g for SQL update scout (count of clients within an certain time)
        ''' </summary>
        Public Shared Function GetPollCounters() As System.Data.DataTable
            Dim fields As String = "SchemeGUID, PollCount, CreatedDate"
            Dim where As String = ""
            ' The where clause is empty, so all counter rows come back, sorted on CreatedDate.
            Dim _counters As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(pDB_pollCounter, fields, "CreatedDate", 1, where)

            Return _counters
        End Function

    End Class

    Public Class PollMessages
        Public Shared Function SendMessage(ByVal schemeGUID As String, ByVal groupGUID As String, ByVal accountGUID As String,
                                    ByVal messageLevel As AutoprovConsts.Intern.MessageLevel, ByVal MessageDateLimit As Date, ByVal Message As String,
                                    ByVal Width As Integer, ByVal Height As Integer, ByVal Modal As Integer, ByVal FadeInMS As Integer,
                                    ByVal FormBorder As Integer, ByVal Position As AutoprovConsts.Intern.MessagePosition, ByVal TopMost As Integer) As Boolean
            Dim success As Boolean = False

            Dim pDB_PollMessages As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_PollMessages)
            Dim wherePollMessage As String = ""

            ' Picks the target row for this level: the scheme level needs blank group and account,
            ' the group level needs a blank account, and the account level matches the account
            ' alone. A level outside these three leaves the condition empty.
            Select Case messageLevel
                Case AutoprovConsts.Intern.MessageLevel.Scheme
                    wherePollMessage = String.Format(" SchemeGUID='{0}' AND GroupGUID='' AND AccountGUID=''", Replace(schemeGUID, "'", "''"))
                Case AutoprovConsts.Intern.MessageLevel.Group
                    wherePollMessage = String.Format(" GroupGUID='{0}' AND AccountGUID=''", Replace(groupGUID, "'", "''"))
                Case AutoprovConsts.Intern.MessageLevel.Account
                    wherePollMessage = String.Format(" AccountGUID='{0}'", Replace(accountGUID, "'", "''"))
            End Select

            ' The new GUIDs are used only when no poll message exists yet for this target.
            ' Otherwise the stored GUID and MessageEditorGUID are taken over, so both SaveRow
            ' calls address the existing pair.
            Dim pollMessageGUID As String = HelpersObnorelPublic.Common.NewGUID
            Dim messageEditorGUID As String = HelpersObnorelPublic.Common.NewGUID

            Dim _pollMessage As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(pDB_PollMessages, wherePollMessage, True)
            If Not _pollMessage Is Nothing Then
                pollMessageGUID = _pollMessage("GUID")
                messageEditorGUID = _pollMessage("MessageEditorGUID")
            End If

            Dim fieldPollMessage As New ArrayList
            fieldPollMessage.Add(New HelpersObnorelPublic.SQL2.FieldValue("MessageEditorGUID", messageEditorGUID))
            fieldPollMessage.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldPollMessage.Add(New HelpersObnorelPublic.SQL2.FieldValue("GroupGUID", groupGUID))
            fieldPollMessage.Add(New HelpersObnorelPublic.SQL2.FieldValue("AccountGUID", accountGUID))
            ' A fresh random 6-character PollMessageID is written on every send, so the id changes
            ' even when the row is reused.
            fieldPollMessage.Add(New HelpersObnorelPublic.SQL2.FieldValue("PollMessageID", HelpersObnorelPublic.Common.GetRandomString(6))) ' mark message type (see class Scheme BlinkingMessageType in newer versions)
            fieldPollMessage.Add(New HelpersObnorelPublic.SQL2.FieldValue("MessageLevel", CInt(messageLevel)))
            fieldPollMessage.Add(New HelpersObnorelPublic.SQL2.FieldValue("MessageDateLimit", MessageDateLimit))
            fieldPollMessage.Add(New HelpersObnorelPublic.SQL2.FieldValue("CreatedDate", Date.Now))
            ' The result of this save is not checked; the method's return value reflects only
            ' SaveMessage.
            HelpersObnorelPublic.SQL2.SaveRow(pDB_PollMessages, fieldPollMessage, "GUID", pollMessageGUID)

            If SaveMessage(messageEditorGUID, Message, Width, Height, Modal, FadeInMS, FormBorder, Position, TopMost) Then success = True

            Return success
        End Function
        ''' <summary>
        ''' Writes a message's text and window settings into the message editor table under the
        ''' given GUID, which links the row to its poll-message row. Position is stored as its
        ''' integer value.
        ''' </summary>
        Private Shared Function SaveMessage(ByVal MessageEditorGUID As String, ByVal Message As String, ByVal Width As Integer, ByVal Height As Integer, ByVal Modal As Integer,
                                    ByVal FadeInMS As Integer, ByVal FormBorder As Integer, ByVal Position As AutoprovConsts.Intern.MessagePosition, ByVal TopMost As Integer) As Boolean
            Dim fieldMessageEditor As New ArrayList
            fieldMessageEditor.Add(New HelpersObnorelPublic.SQL2.FieldValue("Message", Message))
            fieldMessageEditor.Add(New HelpersObnorelPublic.SQL2.FieldValue("Width", Width))
            fieldMessageEditor.Add(New HelpersObnorelPublic.SQL2.FieldValue("Height", Height))
            fieldMessageEditor.Add(New HelpersObnorelPublic.SQL2.FieldValue("Modal", Modal))
            fieldMessageEditor.Add(New HelpersObnorelPublic.SQL2.FieldValue("FadeInMS", FadeInMS))
            fieldMessageEditor.Add(New HelpersObnorelPublic.SQL2.FieldValue("FormBorder", FormBorder))
            fieldMessageEditor.Add(New HelpersObnorelPublic.SQL2.FieldValue("Position", CInt(Position)))
            fieldMessageEditor.Add(New HelpersObnorelPublic.SQL2.FieldValue("TopMost", TopMost))
            Return HelpersObnorelPublic.SQL2.SaveRow(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_MessageEditor), fieldMessageEditor, "GUID", MessageEditorGUID)
        End Function

        ''' <summary>
        ''' Uses the same level rules as SendMessage. ORDER BY is appended to the condition so that
        ''' the first returned row, the newest by CreatedDate, supplies MessageEditorGUID.
        ''' </summary>
        Public Shared Function GetLastMessage(ByVal messageLevel As AutoprovConsts.Intern.MessageLevel, ByVal schemeGUID As String, ByVal groupGUID As String, ByVal accountGUID As String) As DataRow

            Dim wherePollMessage As New System.Text.StringBuilder

            If messageLevel = AutoprovConsts.Intern.MessageLevel.Scheme Then
                wherePollMessage.AppendFormat("SchemeGUID='{0}' AND GroupGUID='' AND AccountGUID=''", Replace(schemeGUID, "'", "''"))
            ElseIf messageLevel = AutoprovConsts.Intern.MessageLevel.Group Then
                wherePollMessage.AppendFormat("GroupGUID='{0}' AND AccountGUID=''", Replace(groupGUID, "'", "''"))
            ElseIf messageLevel = AutoprovConsts.Intern.MessageLevel.Account Then
                wherePollMessage.AppendFormat("AccountGUID='{0}'", Replace(accountGUID, "'", "''"))
            End If
            wherePollMessage.Append(" ORDER BY CreatedDate DESC")

            Dim _message As DataRow

            Dim pDB_PollMessages As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_PollMessages)
            Dim messsageEditorGUID As String = HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(pDB_PollMessages, "MessageEditorGUID", wherePollMessage.ToString, GetType(String))

            Dim _messageEditor As DataRow = Nothing

            ' Returns the message editor row, not the poll-message row. When no poll message
            ' matches, the editor GUID is empty and Nothing is returned.
            If messsageEditorGUID > "" Then
                Dim pDB_MessageEditor As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_MessageEditor)
                _messageEditor = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(pDB_MessageEditor, messsageEditorGUID, "GUID")
            End If

            _message = _messageEditor

            Return _message
        End Function
    End Class
End Class
