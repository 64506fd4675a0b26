' The maker's general helper library (HelpersObnorelPublic): the editor's UI strings.
' The strings live in Resources/HelpersObnorelPublic.Strings.resx (English); other languages fall back
' to English. A key that is missing gives the key itself.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace HelpersObnorelPublic

    Public Class Resources

        ''' <summary>Strings shared by all pages; the key is "general_" and the name.</summary>
        Public Enum GeneralStrings
            ok
            cancel
            ConfirmOK
            ConfirmCancel
            dialogOK
            dialogCancel
            Save
            SaveAndClose
            saving
            saved_record_ok
            saved_record_nok
            Please_wait_Saving_selected_data___
            Data_received_successfully
            Data_UNSUCCESSFULY_received
            g11_AcceptAndClose
            g12_Cancel
        End Enum

        ''' <summary>String numbers of the messages page (editor_builder_phone_params_messages).</summary>
        Public Enum TR
            gridMain = 1
            pageTitle = 2
            messageCheckInputTop = 6
            messageEmptyType = 7
            messageWrongLCID = 8
            messageEmptyID = 9
            messageEmptyXML = 10
            lblActivated = 11
            lblMessageType = 12
            lblLCID = 13
            lblMessageID = 14
            lblMessageXML = 15
            lblTranslations = 16
        End Enum

        Private Const StringsName As String = "HelpersObnorelPublic.Strings"
        Private Shared ReadOnly _managers As New Dictionary(Of Integer, Global.System.Resources.ResourceManager)

        ''' <summary>A resource manager that reads the strings in the culture of one LCID.</summary>
        Private Class LanguageResourceManager
            Inherits Global.System.Resources.ResourceManager

            Private ReadOnly _culture As CultureInfo

            Public Sub New(lcid As Integer)
                MyBase.New(StringsName, GetType(Resources).Assembly)
                Try
                    _culture = New CultureInfo(lcid)
                Catch ex As ArgumentException
                    _culture = CultureInfo.InvariantCulture
                End Try
            End Sub

            Public Overrides Function GetString(name As String) As String
                Return MyBase.GetString(name, _culture)
            End Function
        End Class

        ''' <summary>The strings of one language, by LCID (1031 German, 1033 English).</summary>
        Public Shared Function GetResourceManager(lcid As Integer) As Global.System.Resources.ResourceManager
            SyncLock _managers
                If Not _managers.ContainsKey(lcid) Then _managers(lcid) = New LanguageResourceManager(lcid)
                Return _managers(lcid)
            End SyncLock
        End Function

        ''' <summary>String number <paramref name="index"/> of a page: key "page_index" (or "page_section_index").</summary>
        Public Shared Function GetString(rm As Global.System.Resources.ResourceManager, page As String, section As String, index As Integer, htmlEncode As Boolean) As String
            Return Lookup(rm, BuildKey(page, section, CStr(index)), htmlEncode)
        End Function

        ''' <summary>Sets the control's text from the key "page_controlID" (images and image buttons: alternate text and tooltip).</summary>
        Public Shared Sub GetControlString(rm As Global.System.Resources.ResourceManager, page As String, section As String, htmlEncode As Boolean, ctrl As Control)
            SetControlText(ctrl, Lookup(rm, BuildKey(page, section, ctrl.ID), htmlEncode))
        End Sub

        ''' <summary>A shared string; "{0}" in it is replaced by <paramref name="replaceValue"/>. Sets the control's text when one is given.</summary>
        Public Shared Function GetGeneralString(rm As Global.System.Resources.ResourceManager, id As GeneralStrings, replaceValue As String, htmlEncode As Boolean, Optional ctrl As Control = Nothing) As String
            Dim text As String = Fill(Lookup(rm, "general_" & id.ToString, False), replaceValue)
            If htmlEncode Then text = HttpUtility.HtmlEncode(text)
            If ctrl IsNot Nothing Then SetControlText(ctrl, text)
            Return text
        End Function

        ''' <summary>The texts of a grid's commands and messages, built with the grid's item name (string 1 of the page).</summary>
        Public Shared Sub SetGridStrings(rm As Global.System.Resources.ResourceManager, itemName As String, ByRef addNew As String,
                                         Optional ByRef edit As String = "", Optional ByRef duplicate As String = "",
                                         Optional ByRef aDuplicate As String = "", Optional ByRef delete As String = "",
                                         Optional ByRef aDelete As String = "", Optional ByRef restore As String = "",
                                         Optional ByRef remove As String = "", Optional ByRef aRemove As String = "",
                                         Optional ByRef setActivated As String = "", Optional ByRef setDeactivated As String = "",
                                         Optional ByRef aDataSaved As String = "", Optional ByRef noRecords As String = "")
            addNew = Fill(Lookup(rm, "grid_addNew", False), itemName)
            edit = Fill(Lookup(rm, "grid_edit", False), itemName)
            duplicate = Fill(Lookup(rm, "grid_duplicate", False), itemName)
            aDuplicate = Fill(Lookup(rm, "grid_aDuplicate", False), itemName)
            delete = Fill(Lookup(rm, "grid_delete", False), itemName)
            aDelete = Fill(Lookup(rm, "grid_aDelete", False), itemName)
            restore = Fill(Lookup(rm, "grid_restore", False), itemName)
            remove = Fill(Lookup(rm, "grid_remove", False), itemName)
            aRemove = Fill(Lookup(rm, "grid_aRemove", False), itemName)
            setActivated = Fill(Lookup(rm, "grid_setActivated", False), itemName)
            setDeactivated = Fill(Lookup(rm, "grid_setDeactivated", False), itemName)
            aDataSaved = Fill(Lookup(rm, "grid_aDataSaved", False), itemName)
            noRecords = Fill(Lookup(rm, "grid_noRecords", False), itemName)
        End Sub

        Private Shared Function BuildKey(page As String, section As String, name As String) As String
            If String.IsNullOrEmpty(section) Then Return page & "_" & name
            Return page & "_" & section & "_" & name
        End Function

        Private Shared Function Lookup(rm As Global.System.Resources.ResourceManager, key As String, htmlEncode As Boolean) As String
            Dim text As String = Nothing
            If rm IsNot Nothing Then text = rm.GetString(key)
            If text Is Nothing Then text = key
            If htmlEncode Then text = HttpUtility.HtmlEncode(text)
            Return text
        End Function

        ''' <summary>Puts the value in place of "{0}"; with an empty value the doubled space left behind is dropped.</summary>
        Private Shared Function Fill(text As String, value As String) As String
            text = text.Replace("{0}", If(value, ""))
            Do While text.Contains("  ")
                text = text.Replace("  ", " ")
            Loop
            Return text.Trim
        End Function

        Private Shared Sub SetControlText(ctrl As Control, text As String)
            If TypeOf ctrl Is Image Then
                DirectCast(ctrl, Image).AlternateText = text
                DirectCast(ctrl, Image).ToolTip = text
            ElseIf TypeOf ctrl Is CheckBox Then
                DirectCast(ctrl, CheckBox).Text = text
            ElseIf TypeOf ctrl Is IButtonControl Then
                DirectCast(ctrl, IButtonControl).Text = text
            ElseIf TypeOf ctrl Is ITextControl Then
                DirectCast(ctrl, ITextControl).Text = text
            ElseIf TypeOf ctrl Is HtmlContainerControl Then
                DirectCast(ctrl, HtmlContainerControl).InnerHtml = text
            End If
        End Sub

    End Class

End Namespace
