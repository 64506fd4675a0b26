' Stand-in for Telerik UI for ASP.NET AJAX's RadDatePicker, RadMonthYearPicker and RadCalendar. The pickers
' show the browser's date/month input and post the chosen date as yyyy-MM-dd in a field named after the
' control (UniqueID); SelectedDate is read back from it. The calendar draws a month on the client
' ($find(id).selectDates/set_autoPostBack, OnDateClick); a day click with AutoPostBack on posts back and
' raises SelectionChanged.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class DateInputSettings
    ''' <summary>
    ''' DateFormat and DisplayDateFormat are ignored in this stub. The browser's date or month input
    ''' shows the date in its own format. Telerik's picker formats the text of its input with these
    ''' settings.
    ''' </summary>
    Public Property DateFormat As String = "d"
    Public Property DisplayDateFormat As String = "d"
    Public Property MinDate As Date = New Date(1980, 1, 1)
    Public Property Enabled As Boolean = True
End Class

''' <summary>Common part of the two pickers: the posted yyyy-MM-dd value and the rendering.</summary>
Public MustInherit Class RadPickerBase
    Inherits RadWebControl

    Private ReadOnly _dateInput As New DateInputSettings
    ''' <summary>"date" or "month".</summary>
    Private ReadOnly _inputType As String
    ''' <summary>Format of the input's value, min and max.</summary>
    Private ReadOnly _inputFormat As String

    Protected Sub New(inputType As String, inputFormat As String)
        MyBase.New(HtmlTextWriterTag.Div)
        _inputType = inputType
        _inputFormat = inputFormat
    End Sub

    Public ReadOnly Property DateInput As DateInputSettings
        Get
            Return _dateInput
        End Get
    End Property

    Public Property RegisterWithScriptManager As Boolean
    Public Property Skin As String = "Default"

    Public Property SelectedDate As Date?
        Get
            Return CType(ViewState("SelectedDate"), Date?)
        End Get
        Set(value As Date?)
            ViewState("SelectedDate") = value
        End Set
    End Property

    Private Function ToInputValue(d As Date) As String
        Return d.ToString(_inputFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' This always returns False, so a posted change of date raises no event in this stub.
    ''' Telerik's picker raises SelectedDateChanged when the posted date differs from the old one.
    ''' </summary>
    Protected Overrides Function LoadPostedValue(posted As String) As Boolean
        Dim d As Date
        If posted.Trim() = "" Then
            SelectedDate = Nothing
        ElseIf Date.TryParseExact(posted.Trim(), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
            SelectedDate = d
        End If
        Return False
    End Function

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, ("RadPicker RadPicker_" & Skin & " " & CssClass).Trim())
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "inline-block")
        If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString())
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        Dim hiddenId As String = ClientID & "_value"
        Dim iso As String = If(SelectedDate.HasValue, SelectedDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "")
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "RadInput")
        writer.RenderBeginTag(HtmlTextWriterTag.Span)
        writer.AddAttribute(HtmlTextWriterAttribute.Type, _inputType)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_dateInput")
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "riTextBox")
        writer.AddAttribute(HtmlTextWriterAttribute.Value, If(SelectedDate.HasValue, ToInputValue(SelectedDate.Value), ""))
        writer.AddAttribute("min", ToInputValue(_dateInput.MinDate))
        If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, "100%")
        If Not IsEnabled Then writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
        writer.AddAttribute("onchange", "var v=this.value; document.getElementById('" & hiddenId & "').value = (v.length==7 ? v + '-01' : v);")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
        writer.RenderEndTag()
        writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
        writer.AddAttribute(HtmlTextWriterAttribute.Id, hiddenId)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        writer.AddAttribute(HtmlTextWriterAttribute.Value, iso)
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
    End Sub
End Class

Public Class RadDatePicker
    Inherits RadPickerBase
    Public Sub New()
        MyBase.New("date", "yyyy-MM-dd")
    End Sub
End Class

''' <summary>Chooses a month; the date posted is the first day of it.</summary>
Public Class RadMonthYearPicker
    Inherits RadPickerBase
    Public Sub New()
        MyBase.New("month", "yyyy-MM")
    End Sub
End Class

''' <summary>A date of the calendar's selection.</summary>
Public Class RadDate
    Public Sub New(d As Date)
        Me.Date = d
    End Sub
    Public ReadOnly Property [Date] As Date
End Class

Public Class RadDateCollection
    Inherits Collection(Of RadDate)
End Class

Public Class CalendarClientEvents
    Public Property OnDateClick As String = ""
End Class

Namespace Calendar
    Public Class SelectedDatesEventArgs
        Inherits EventArgs
        Public Sub New(selectedDates As RadDateCollection)
            Me.SelectedDates = selectedDates
        End Sub
        Public ReadOnly Property SelectedDates As RadDateCollection
    End Class
End Namespace

Public Class RadCalendar
    Inherits WebControl
    Implements IPostBackEventHandler

    Private ReadOnly _selectedDates As New RadDateCollection
    Private ReadOnly _clientEvents As New CalendarClientEvents

    Public Event SelectionChanged As EventHandler(Of Calendar.SelectedDatesEventArgs)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public Property AutoPostBack As Boolean
    Public Property EnableMultiSelect As Boolean = True
    Public Property RenderMode As RenderMode = RenderMode.Classic
    Public Property Skin As String = "Default"

    Public ReadOnly Property ClientEvents As CalendarClientEvents
        Get
            Return _clientEvents
        End Get
    End Property

    Public Property SelectedDate As Date
        Get
            Return If(_selectedDates.Count > 0, _selectedDates(0).Date, Date.MinValue)
        End Get
        Set(value As Date)
            _selectedDates.Clear()
            _selectedDates.Add(New RadDate(value))
        End Set
    End Property

    ''' <summary>"d:yyyy-M-d" from a day click.</summary>
    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        ' A day click replaces the whole selection with the one clicked date in this stub, even
        ' though EnableMultiSelect defaults to True. With multi-select on, Telerik's calendar adds
        ' the clicked date to SelectedDates or removes it.
        If eventArgument Is Nothing OrElse Not eventArgument.StartsWith("d:") Then Return
        Dim d As Date
        If Not Date.TryParseExact(eventArgument.Substring(2), "yyyy-M-d", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return
        SelectedDate = d
        RaiseEvent SelectionChanged(Me, New Calendar.SelectedDatesEventArgs(_selectedDates))
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Dim shown As Date = If(_selectedDates.Count > 0, SelectedDate, Date.Today)
        Dim cfg As New Dictionary(Of String, Object) From {
            {"id", ClientID}, {"uniqueId", UniqueID}, {"autoPostBack", AutoPostBack}, {"onDateClick", _clientEvents.OnDateClick},
            {"view", New Integer() {shown.Year, shown.Month}},
            {"selected", If(_selectedDates.Count > 0, New Integer() {shown.Year, shown.Month, shown.Day}, Nothing)}}
        ClientScripts.RegisterComponent(Me, "TelerikStandIn.calendar(" & ClientScripts.Js(cfg) & ");")
    End Sub

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, ("RadCalendar RadCalendar_" & Skin & " " & CssClass).Trim())
    End Sub
End Class
