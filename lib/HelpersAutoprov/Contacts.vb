' The application's helper library (HelpersAutoprov): the phone book of a scheme — its XML export
' (the phone client's format: Group > ContactItem > BuddyInfo, as contacts.aspx imports it back).
Imports System.Xml

Namespace HelpersAutoprov

    Public Class Contacts

        ''' <summary>
        ''' XML writes every row of the group table as a Group, in the table's row order, and nests
        ''' under it the contact rows whose GroupGUID equals that group's GUID; a group without
        ''' contacts is still written, as an empty element.
        ''' </summary>
        Public Class Export

            Private Shared ReadOnly ItemAttributes As String() = {"FirstName", "LastName", "Company", "Position", "EMail", "WebSite", "Street",
                "Zip", "City", "Country", "Phone1", "Phone2", "Phone3", "Phone4", "Remark", "SDI"}

            ''' <summary>
            ''' The groups of table dmGroups (GUID, ExternGUID, Designation, Expanded) with their contacts of table dmContacts (by
            ''' GroupGUID) as UTF-8 XML: &lt;Contacts&gt;&lt;Group ID Designation Expanded&gt;&lt;ContactItem ID FirstName … SDI&gt;
            ''' &lt;BuddyInfo Entity AccountSlot IsPresenceActive IsPresenceRelevant/&gt;. IDs are the ExternGUIDs; a column the
            ''' table lacks is written empty.
            ''' </summary>
            Public Shared Function XML(ds As DataSet, dmGroups As String, dmContacts As String) As Byte()
                ' Both named tables must be in the data set: an unknown name gives Nothing, and
                ' the first use of it fails.
                Dim contacts As DataTable = ds.Tables(dmContacts)
                Using ms As New IO.MemoryStream
                    ' UTF8Encoding(False) writes no byte-order mark, so the bytes begin with the
                    ' XML declaration.
                    Using w As XmlWriter = XmlWriter.Create(ms, New XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)})
                        w.WriteStartElement("Contacts")
                        For Each g As DataRow In ds.Tables(dmGroups).Rows
                            w.WriteStartElement("Group")
                            w.WriteAttributeString("ID", Value(g, "ExternGUID"))
                            w.WriteAttributeString("Designation", Value(g, "Designation"))
                            w.WriteAttributeString("Expanded", XmlConvert.ToString(IsSet(g, "Expanded")))
                            ' The GUID goes into a DataTable.Select filter, so each quote is
                            ' doubled: a GUID a'b gives GroupGUID='a''b'.
                            For Each c As DataRow In contacts.Select(String.Format("GroupGUID='{0}'", Value(g, "GUID").Replace("'", "''")))
                                w.WriteStartElement("ContactItem")
                                w.WriteAttributeString("ID", Value(c, "ExternGUID"))
                                For Each name In ItemAttributes
                                    w.WriteAttributeString(name, Value(c, name))
                                Next
                                w.WriteStartElement("BuddyInfo")
                                w.WriteAttributeString("Entity", Value(c, "Entity"))
                                ' EntityAlias and IsBLFActive have no source column and are always
                                ' written with fixed values.
                                w.WriteAttributeString("EntityAlias", "")
                                w.WriteAttributeString("AccountSlot", Value(c, "AccountSlot"))
                                w.WriteAttributeString("IsPresenceActive", XmlConvert.ToString(IsSet(c, "IsPresenceRelevant")))
                                w.WriteAttributeString("IsBLFActive", "false")
                                ' IsPresenceRelevant is written as 1 or 0, while Expanded and
                                ' IsPresenceActive use XmlConvert's true or false.
                                w.WriteAttributeString("IsPresenceRelevant", If(IsSet(c, "IsPresenceRelevant"), "1", "0"))
                                w.WriteEndElement()
                                w.WriteEndElement()
                            Next
                            w.WriteEndElement()
                        Next
                        w.WriteEndElement()
                    End Using
                    ' ToArray runs after the inner Using has disposed the writer, which flushes
                    ' its buffered output into the stream; read before that, the bytes could be
                    ' cut short.
                    Return ms.ToArray
                End Using
            End Function

            Private Shared Function Value(row As DataRow, column As String) As String
                ' A missing column and a database null both give an empty string, so the writer
                ' never receives Nothing.
                If Not row.Table.Columns.Contains(column) OrElse IsDBNull(row(column)) Then Return ""
                Return Convert.ToString(row(column), Globalization.CultureInfo.InvariantCulture)
            End Function

            Private Shared Function IsSet(row As DataRow, column As String) As Boolean
                Dim v As String = Value(row, column)
                Dim n As Double
                ' A number counts as set when it is not 0 ("1" and "-1" are set); any other text
                ' is set only when it reads True, so an empty value is not set.
                If Double.TryParse(v, n) Then Return n <> 0
                Return String.Equals(v, "True", StringComparison.OrdinalIgnoreCase)
            End Function

        End Class

    End Class

End Namespace
