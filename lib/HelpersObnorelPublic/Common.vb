' The maker's general helper library (HelpersObnorelPublic): common string, date and GUID helpers.
Imports System.Globalization

Namespace HelpersObnorelPublic

    Public Module Common

        ''' <summary>
        ''' Picks the alphabet Base64Decode expects: Standard uses '+' and '/', while Html5 uses '-'
        ''' and '_', which Base64Decode maps back before decoding.
        ''' </summary>
        Public Enum Base64Coding
            Standard = 0
            Html5 = 1
        End Enum

        ''' <summary>
        ''' One generator serves the whole module and is locked in GetRandomString, because Random
        ''' is not thread-safe; instances created per call in quick succession could share a
        ''' time-based seed.
        ''' </summary>
        Private ReadOnly _random As New Random()

        ''' <summary>Joins the items with the separator; each item is wrapped in prefix and suffix.</summary>
        Public Function ArrayToString(items As IEnumerable, separator As String, Optional prefix As String = "", Optional suffix As String = "") As String
            ' The separator goes before an item once anything has been written, so items 1 and 2
            ' with separator ", " and prefix and suffix "'" give "'1', '2'". Nothing items are
            ' written as empty text.
            Dim sb As New Text.StringBuilder
            If items Is Nothing Then Return ""
            For Each item In items
                If sb.Length > 0 Then sb.Append(separator)
                sb.Append(prefix).Append(Convert.ToString(item, CultureInfo.InvariantCulture)).Append(suffix)
            Next
            Return sb.ToString
        End Function

        ''' <summary>Splits the text at the separator into an ArrayList of the given type; empty parts are left out.</summary>
        Public Function StringToArrayList(text As String, separator As String, itemType As Type) As ArrayList
            Dim al As New ArrayList
            If String.IsNullOrEmpty(text) Then Return al
            ' Empty parts are dropped before trimming, and each kept part is converted with
            ' invariant culture, so "1;2;;3" with ";" and Integer gives 1, 2, 3. A part that does
            ' not convert throws.
            For Each part In text.Split(New String() {separator}, StringSplitOptions.RemoveEmptyEntries)
                al.Add(Convert.ChangeType(part.Trim, itemType, CultureInfo.InvariantCulture))
            Next
            Return al
        End Function

        ''' <summary>
        ''' Appends 32-character GUIDs without hyphens until the text is long enough, then cuts it:
        ''' length 40 takes two GUIDs and keeps 40 characters, and length 0 gives an empty string.
        ''' </summary>
        Public Function NewGUID(Optional length As Integer = 32) As String
            Dim s As String = ""
            Do While s.Length < length
                s &= Guid.NewGuid.ToString("N")
            Loop
            Return s.Substring(0, length)
        End Function

        ''' <summary>A GUID in the registry form {XXXXXXXX-XXXX-XXXX-XXXX-XXXXXXXXXXXX}.</summary>
        Public Function NewGUID_Registry() As String
            Return Guid.NewGuid.ToString("B").ToUpperInvariant
        End Function

        ''' <summary>
        ''' Numbers uses all ten digits, Letters leaves out I, O and lower-case l, and All also
        ''' leaves out 0 and 1. A length of zero or less gives an empty string.
        ''' </summary>
        Public Function GetRandomString(length As Integer, Optional randomType As Enums.RamdomType = Enums.RamdomType.All) As String
            Dim chars As String
            Select Case randomType
                Case Enums.RamdomType.Numbers : chars = "0123456789"
                Case Enums.RamdomType.Letters : chars = "ABCDEFGHJKLMNPQRSTUVWXYZabcdefghijkmnopqrstuvwxyz"
                Case Else : chars = "ABCDEFGHJKLMNPQRSTUVWXYZabcdefghijkmnopqrstuvwxyz23456789"
            End Select
            Dim sb As New Text.StringBuilder
            SyncLock _random
                For i As Integer = 1 To length
                    sb.Append(chars(_random.Next(chars.Length)))
                Next
            End SyncLock
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Year-first text without quotes; invariant culture keeps ':' and '-' as written whatever
        ''' the server's culture.
        ''' </summary>
        Public Function MySqlDate(value As Date, Optional withTime As Boolean = True) As String
            Return value.ToString(If(withTime, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd"), CultureInfo.InvariantCulture)
        End Function

        Public Function OleDbDate(value As Date, Optional withTime As Boolean = True) As String
            Return value.ToString(If(withTime, "MM/dd/yyyy HH:mm:ss", "MM/dd/yyyy"), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A quoted SQLite date literal.</summary>
        Public Function SQLiteDate(value As Date) As String
            Return "'" & value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        Public Function FormatDate(value As Date, withTime As Boolean) As String
            Return value.ToString(If(withTime, "dd.MM.yyyy HH:mm", "dd.MM.yyyy"), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Tries the year-first and dotted day-first forms on the trimmed text, then a general
        ''' invariant parse, and falls back to 31 Dec 1899. "5.3.2024" gives 5 March 2024;
        ''' "03/05/2024" reaches the general parse and gives 5 March 2024 by the invariant
        ''' month-first order.
        ''' </summary>
        Public Function StringToDate(text As String) As Date
            Dim d As Date
            Dim formats() As String = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "d.M.yyyy HH:mm:ss", "d.M.yyyy HH:mm", "d.M.yyyy"}
            If Date.TryParseExact(Trim(text), formats, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            If Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            Return New Date(1899, 12, 31)
        End Function

        ''' <summary>Reads a number written with a comma or a point as decimal separator.</summary>
        Public Function StringToDouble(text As String) As Double
            ' Every comma becomes a point, so "1,5" gives 1.5, but "1.234,5" becomes "1.234.5" and
            ' fails. Unreadable or empty text gives 0.
            Dim d As Double
            If Double.TryParse(Replace(Trim(text), ",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            Return 0
        End Function

        Public Function StringsEqual(a As String, b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' False when either is Nothing; an empty part is found in any text.
        ''' </summary>
        Public Function StringsContains(text As String, part As String) As Boolean
            Return text IsNot Nothing AndAlso part IsNot Nothing AndAlso text.IndexOf(part, StringComparison.OrdinalIgnoreCase) >= 0
        End Function

        ''' <summary>DBNull or Nothing becomes the empty value of the type.</summary>
        Public Function NotNullValue(value As Object, valueType As Type) As Object
            ' A value type gets its default (0 for Integer, Date.MinValue for Date), String gets
            ' "", and other reference types stay Nothing.
            If value Is Nothing OrElse IsDBNull(value) Then
                If valueType Is GetType(String) Then Return ""
                If valueType.IsValueType Then Return Activator.CreateInstance(valueType)
                Return Nothing
            End If
            Return value
        End Function

        ''' <summary>A size in bytes as text (B, KB, MB, GB).</summary>
        Public Function GetFileSize(bytes As Double, withUnit As Boolean) As String
            ' Divides by 1024 while the value is at least 1024, up to TB: 1536 gives "1.5 KB",
            ' 1023 gives "1023 B" without decimals, and larger values stay in TB.
            Dim units() As String = {"B", "KB", "MB", "GB", "TB"}
            Dim i As Integer = 0
            Do While bytes >= 1024 AndAlso i < units.Length - 1
                bytes /= 1024 : i += 1
            Loop
            Dim s As String = bytes.ToString(If(i = 0, "0", "0.##"), CultureInfo.InvariantCulture)
            Return If(withUnit, s & " " & units(i), s)
        End Function

        ''' <summary>Decodes Base64 text; the Html5 form uses '-' and '_' for '+' and '/'.</summary>
        Public Function Base64Decode(text As String, Optional coding As Base64Coding = Base64Coding.Standard) As String
            If String.IsNullOrEmpty(text) Then Return ""
            If coding = Base64Coding.Html5 Then text = text.Replace("-"c, "+"c).Replace("_"c, "/"c)
            ' The Html5 form may drop the '=' padding, so it is restored to a multiple of four:
            ' six characters get two. Invalid Base64 throws from FromBase64String, and the bytes
            ' are read as UTF-8.
            Do While text.Length Mod 4 <> 0
                text &= "="
            Loop
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(text))
        End Function

        ''' <summary>An identifier of this machine's processor, as far as the system tells it.</summary>
        Public ReadOnly Property GetCPUID As String
            Get
                ' Reads the Linux /proc/cpuinfo and returns the text after the colon of the first
                ' "model name" or "Serial" line. A missing file or any read error falls through to
                ' the PROCESSOR_IDENTIFIER environment variable, which can be Nothing.
                Try
                    For Each line In IO.File.ReadAllLines("/proc/cpuinfo")
                        If line.StartsWith("model name") OrElse line.StartsWith("Serial") Then Return Trim(Mid(line, InStr(line, ":") + 1))
                    Next
                Catch ex As Exception
                End Try
                Return Environment.GetEnvironmentVariable("PROCESSOR_IDENTIFIER")
            End Get
        End Property

        ''' <summary>The version of the running web application's assembly.</summary>
        Public Class AssemblyVersion
            Public Major, Minor, Build, Revision As Integer
            Public AssemblyDate As Date

            ''' <summary>
            ''' Inside a request it takes the assembly of the base type of the running application
            ''' instance's class; otherwise it uses this library's assembly. AssemblyDate is the
            ''' file's last write time in local time.
            ''' </summary>
            Public Sub New()
                Dim asm As Reflection.Assembly = Nothing
                If Web.HttpContext.Current IsNot Nothing AndAlso Web.HttpContext.Current.ApplicationInstance IsNot Nothing Then
                    asm = Web.HttpContext.Current.ApplicationInstance.GetType.BaseType.Assembly
                End If
                If asm Is Nothing Then asm = Reflection.Assembly.GetExecutingAssembly
                Dim v As Version = asm.GetName.Version
                Major = v.Major : Minor = v.Minor : Build = v.Build : Revision = v.Revision
                AssemblyDate = IO.File.GetLastWriteTime(asm.Location)
            End Sub
        End Class

    End Module

End Namespace
