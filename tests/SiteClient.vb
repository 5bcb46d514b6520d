Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

'Posts the started site's forms as a browser does (every field of the form, the clicked control added), and reads its database.
Public Class SiteClient
    ''' <summary>
    ''' SITE_URL overrides the local default. It must end in "/", because Open appends the page path
    ''' directly.
    ''' </summary>
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/")
    Public Const ConnectionString As String = "Host=127.0.0.1;Port=5432;Database=hk;Username=hk;Password=hk"

    ''' <summary>
    ''' The cookie container keeps the session and sign-in across the requests of one SiteClient, so
    ''' separate instances act as separate users.
    ''' </summary>
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    ''' <summary>
    ''' Post sends the form back to the page that was last opened or redirected to.
    ''' </summary>
    Private url As String
    Public Property Html As String

    Public Function Open(ByVal path As String) As String
        url = BaseUrl & path
        ' .Result blocks on the request, and GetStringAsync throws on a non-success status.
        Html = client.GetStringAsync(url).Result
        Return Html
    End Function

    'Posts the page's form back with the given name/value pairs changed (Nothing leaves a field out, as an unticked box).
    Public Function Post(ByVal ParamArray changes() As String) As String
        ' Starting from what the current Html would post sends ViewState and the hidden fields
        ' back unchanged.
        Dim form As Dictionary(Of String, String) = Fields()
        ' The arguments are read two at a time: changes(i) is a field name and changes(i + 1) is
        ' its value.
        For i As Integer = 0 To changes.Length - 1 Step 2
            If changes(i + 1) Is Nothing Then form.Remove(changes(i)) Else form(changes(i)) = changes(i + 1)
        Next
        Dim response As HttpResponseMessage = client.PostAsync(url, New FormUrlEncodedContent(form)).Result
        ' After redirects, RequestMessage holds the final address, so the next Post goes to the
        ' page actually shown, such as the page reached after signing in.
        url = response.RequestMessage.RequestUri.ToString()
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    'Clicks an image button (Transfer, Exchange) of the grid's row of that date and employee.
    Public Function ClickRow(ByVal dutyDate As Date, ByVal empCode As String, ByVal button As String) As String
        Dim name As String = RowPrefix(dutyDate, empCode) & button
        ' An image button posts only its click coordinates, as name.x and name.y. Fields leaves
        ' image inputs out, so this call adds them back.
        Return Post(name & ".x", "5", name & ".y", "5")
    End Function

    Public Function RowPrefix(ByVal dutyDate As Date, ByVal empCode As String) As String
        Dim form As Dictionary(Of String, String) = Fields()
        For Each key As String In form.Keys
            ' A key such as "gv$ctl02$hdnDpDate" yields the row prefix "gv$ctl02$". The same
            ' prefix names that row's hdnEmpId and its buttons.
            If key.EndsWith("$hdnDpDate") AndAlso form(key) = Day(dutyDate) Then
                Dim prefix As String = key.Substring(0, key.Length - "hdnDpDate".Length)
                ' Several rows can share a date, so the employee code picks the row; the first
                ' match is returned.
                If form(prefix & "hdnEmpId") = empCode Then Return prefix
            End If
        Next
        ' Throwing makes a missing row fail the test at the lookup, instead of producing a field
        ' name that matches nothing.
        Throw New Exception("No row of " & Day(dutyDate) & " for " & empCode)
    End Function

    'The values that a browser would post: inputs (ticked boxes only, no buttons) and the selected option of each select.
    Public Function Fields() As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim name As String = Attr(tag.Value, "name"), type As String = If(Attr(tag.Value, "type"), "text").ToLower
            ' A browser posts only the button that was clicked, so all button-like inputs are
            ' dropped here.
            If name Is Nothing OrElse {"button", "submit", "image"}.Contains(type) Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Attr(tag.Value, "checked") Is Nothing Then Continue For
            ' A ticked box with no value posts "on", as browsers do; other inputs with no value
            ' post "".
            form(name) = If(Attr(tag.Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each sel As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim opts As MatchCollection = Regex.Matches(sel.Groups(2).Value, "<option\b[^>]*>")
            ' With no option marked selected, the first option is posted, as a browser does for a
            ' single select.
            Dim picked As Match = opts.FirstOrDefault(Function(o) Attr(o.Value, "selected") IsNot Nothing)
            ' Selects with no options are left out of the form.
            If opts.Count > 0 Then form(Attr(sel.Groups(1).Value, "name")) = Attr(If(picked, opts(0)).Value, "value")
        Next
        Return form
    End Function

    'The option values of the select of that name.
    Public Function Options(ByVal selectName As String) As List(Of String)
        ' If no select has that name, the failed match's Groups(1) is empty, and the result is an
        ' empty list.
        Dim sel As Match = Regex.Match(Html, "<select\b[^>]*name=""" & Regex.Escape(selectName) & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        Return (From opt As Match In Regex.Matches(sel.Groups(1).Value, "<option\b[^>]*>") Select Attr(opt.Value, "value")).ToList()
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' The leading \s stops "name" matching inside an attribute such as "data-name". Only one
        ' of the two quote groups is filled, so concatenating them gives the matched value, which
        ' is then HTML-decoded.
        Dim m As Match = Regex.Match(tag, "\s" & name & "\s*=\s*(?:""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value & m.Groups(2).Value), Nothing)
    End Function

    Public Shared Function Day(ByVal dutyDate As Date) As String
        ' This is the same dd/MM/yyyy text that the grid's hdnDpDate fields hold, so RowPrefix can
        ' compare the strings directly.
        Return dutyDate.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    'Loads db/schema.sql and db/sample.sql again, so that each test starts on the sample data.
    Public Shared Sub ResetDatabase()
        Dim dir As New DirectoryInfo(AppContext.BaseDirectory)
        ' Walks up from the test binaries' folder until it reaches the folder that holds
        ' db/schema.sql.
        Do Until File.Exists(Path.Combine(dir.FullName, "db", "schema.sql"))
            dir = dir.Parent
        Loop
        ' Both scripts run as one command, with the schema first, so the tables exist before the
        ' sample rows load.
        Execute(File.ReadAllText(Path.Combine(dir.FullName, "db", "schema.sql")) & File.ReadAllText(Path.Combine(dir.FullName, "db", "sample.sql")))
    End Sub

    Public Shared Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        ' Command opens the connection, and the Using block closes it after the statement.
        Using con As New NpgsqlConnection(ConnectionString), cmd As NpgsqlCommand = Command(con, sql, values)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    'The first column of the rows that the query gives, joined by ",".
    Public Shared Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As String
        Dim found As New List(Of String)
        Using con As New NpgsqlConnection(ConnectionString), reader As NpgsqlDataReader = Command(con, sql, values).ExecuteReader()
            While reader.Read()
                ' A NULL value gives "", so a NULL cell and an empty result both read as "".
                found.Add(reader(0).ToString())
            End While
        End Using
        Return String.Join(",", found)
    End Function

    Private Shared Function Command(ByVal con As NpgsqlConnection, ByVal sql As String, ByVal values() As Object) As NpgsqlCommand
        con.Open()
        Dim cmd As New NpgsqlCommand(sql, con)
        For i As Integer = 0 To values.Length - 1
            ' The parameter names follow DataAccess's p0, p1, ... scheme, so test SQL uses the
            ' same placeholders as the BLL.
            cmd.Parameters.AddWithValue("p" & i, values(i))
        Next
        Return cmd
    End Function
End Class
