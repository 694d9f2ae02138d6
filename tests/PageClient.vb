Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports Npgsql

''' <summary>
''' The served page as a browser sees it: the last answer's HTML and the form fields that a
''' postback sends, which a test changes before it posts.
''' </summary>
Public Class PageClient
    Public Const Url As String = "http://127.0.0.1:8080/PF/EmployeeRights.aspx"
    Private Shared ReadOnly Client As New HttpClient()
    Public Shared ReadOnly Root As String = FindRoot()

    Public Html As String
    Public Fields As New Dictionary(Of String, String)

    Public Shared Function Open() As PageClient
        Dim page As New PageClient()
        page.Load(Client.GetAsync(Url).Result)
        Return page
    End Function

    ''' <summary>Posts the form back as __doPostBack(target) does and reads the answer.</summary>
    Public Function Post(target As String) As PageClient
        Fields("__EVENTTARGET") = target
        Fields("__EVENTARGUMENT") = ""
        Load(Client.PostAsync(Url, New FormUrlEncodedContent(Fields)).Result)
        Return Me
    End Function

    ''' <summary>Picks an option of a list as a user does; the list posts back.</summary>
    Public Function Choose(list As String, value As String) As PageClient
        Fields(list) = value
        Return Post(list)
    End Function

    Private Sub Load(response As HttpResponseMessage)
        Html = response.Content.ReadAsStringAsync().Result
        If response.StatusCode <> HttpStatusCode.OK Then Throw New Exception(response.StatusCode & ": " & Html)
        Fields.Clear()
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim type As String = Attribute(input.Value, "type"), name As String = Attribute(input.Value, "name")
            If name Is Nothing OrElse type = "submit" OrElse type = "button" Then Continue For
            If type <> "checkbox" Then
                Fields(name) = If(Attribute(input.Value, "value"), "")
            ElseIf input.Value.Contains("checked=""checked""") Then
                Fields(name) = "on"
            End If
        Next
        For Each list As Match In Regex.Matches(Html, "<select\b[^>]*>.*?</select>", RegexOptions.Singleline)
            Dim chosen = Options(Attribute(list.Value, "name"))
            Fields(Attribute(list.Value, "name")) = chosen.Find(Function(o) o.Selected).Value
        Next
    End Sub

    ''' <summary>The options of a list: value, text and whether it is selected (else the first is).</summary>
    Public Function Options(list As String) As List(Of (Value As String, Text As String, Selected As Boolean))
        Dim body As String = Regex.Match(Html, "<select name=""" & Regex.Escape(list) & """.*?</select>", RegexOptions.Singleline).Value
        Dim result As New List(Of (Value As String, Text As String, Selected As Boolean))
        For Each opt As Match In Regex.Matches(body, "<option([^>]*)>([^<]*)</option>")
            result.Add((Attribute(opt.Groups(1).Value, "value"), WebUtility.HtmlDecode(opt.Groups(2).Value), opt.Groups(1).Value.Contains("selected")))
        Next
        If result.Count > 0 AndAlso Not result.Exists(Function(o) o.Selected) Then result(0) = (result(0).Value, result(0).Text, True)
        Return result
    End Function

    ''' <summary>The data rows of a grid: their text, the name of their box and whether it is ticked.</summary>
    Public Function Rows(grid As String) As List(Of (Text As String, Box As String, Checked As Boolean))
        Dim table As String = Regex.Match(Html, "<table[^>]*id=""" & grid & """.*?</table>", RegexOptions.Singleline).Value
        Dim result As New List(Of (Text As String, Box As String, Checked As Boolean))
        For Each row As Match In Regex.Matches(table, "<tr>.*?</tr>", RegexOptions.Singleline)
            If row.Value.Contains("<th") Then Continue For
            Dim box As String = Regex.Match(row.Value, "<input[^>]*>").Value
            Dim text As String = Regex.Replace(WebUtility.HtmlDecode(Regex.Replace(row.Value, "<[^>]*>", " ")), "\s+", " ").Trim()
            result.Add((text, Attribute(box, "name"), box.Contains("checked=""checked""")))
        Next
        Return result
    End Function

    ''' <summary>Ticks or unticks the box of the grid row whose text is given.</summary>
    Public Sub Tick(grid As String, text As String, Optional ticked As Boolean = True)
        Dim box As String = Rows(grid).Find(Function(r) r.Text = text).Box
        If ticked Then Fields(box) = "on" Else Fields.Remove(box)
    End Sub

    Public Function Shows(kind As String, message As String) As Boolean
        Return Html.Contains("ShowError('" & kind & "','" & message & "')")
    End Function

    Private Shared Function Attribute(tag As String, name As String) As String
        Dim found As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), Nothing)
    End Function

    ''' <summary>Runs SQL with values @p0, @p1, ... on the page's database that src/web.config names; returns the first column.</summary>
    Public Shared Function Sql(text As String, ParamArray values() As Object) As List(Of String)
        Dim connection As String = XDocument.Load(IO.Path.Combine(Root, "src", "web.config")).Descendants("add").First(Function(a) a.@name = "CAS").@connectionString
        Dim result As New List(Of String)
        Using db As New NpgsqlConnection(connection)
            db.Open()
            Dim command As New NpgsqlCommand(text, db)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            Using reader = command.ExecuteReader()
                Do
                    While reader.Read()
                        result.Add(reader.GetValue(0).ToString())
                    End While
                Loop While reader.NextResult()
            End Using
        End Using
        Return result
    End Function

    Private Shared Function FindRoot() As String
        Dim folder As String = AppContext.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(folder, "src", "web.config"))
            folder = IO.Path.GetDirectoryName(folder.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        Return folder
    End Function
End Class
