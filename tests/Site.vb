' Helpers of the tests: they put rows into the site's database and go through the page over HTTP
' as the site serves it (run.sh test sets SITE_URL and SITE_ROOT).
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Site
    Friend ReadOnly SiteUrl As New Uri(If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/"))
    Friend ReadOnly LogFile As String = IO.Path.Combine(If(Environment.GetEnvironmentVariable("SITE_ROOT"), "../../../../src"), "App_Data", "ErrorLog.txt")
    Private Const ConnectionString As String = "Host=127.0.0.1;Port=5432;Database=insurance;Username=insurance;Password=insurance"

    ''' <summary>Runs SQL whose values are @p0, @p1, …; returns the first column of the first row.</summary>
    Friend Function Sql(ByVal text As String, ParamArray values() As Object) As Object
        Using con As New NpgsqlConnection(ConnectionString)
            con.Open()
            Using cmd As New NpgsqlCommand(text, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Adds a patient with the address lines given and a receipt with the columns given; returns the print URL.</summary>
    Friend Function AddReceipt(ByVal receipt As Dictionary(Of String, Object), ParamArray address() As String) As String
        Dim key As String = Guid.NewGuid().ToString("N").Substring(0, 12)
        ReDim Preserve address(3)
        Sql("INSERT INTO patient VALUES (@p0, 'Ravi Kumar', 42, 'M', @p1, @p2, @p3, @p4)", "P" & key, address(0), address(1), address(2), address(3))
        Dim names As String = String.Join("", receipt.Keys.Select(Function(k) ", " & k))
        Dim values As String = String.Join("", receipt.Keys.Select(Function(k, i) ", @p" & (i + 3)))
        Dim slno As Object = Sql("INSERT INTO receipt (rcc_billno, rcc_no, ptno" & names & ") VALUES (@p0, @p1, @p2" & values & ") RETURNING rcn_slno",
                                 New Object() {"B" & key, "R" & key, "P" & key}.Concat(receipt.Values).ToArray())
        Return "CashCollectionPrint.aspx?rpcslno=" & slno.ToString() & "&custname=Star+Health&billno=B" & key & "&counter=C1"
    End Function

    Friend Function NewClient() As HttpClient
        Return New HttpClient(New HttpClientHandler With {.CookieContainer = New Net.CookieContainer()}) With {.BaseAddress = SiteUrl}
    End Function

    ''' <summary>Signs in through the sign-in stand-in, which goes back to returnUrl where one is given; returns the page it answers with.</summary>
    Friend Function SignIn(ByVal client As HttpClient, Optional ByVal returnUrl As String = "") As String
        Dim page As String = "SignIn.aspx" & If(returnUrl = "", "", "?ReturnUrl=" & Uri.EscapeDataString("/" & returnUrl))
        Return PostBack(client, page, client.GetStringAsync(page).Result,
                        New Dictionary(Of String, String) From {{"txtUserName", "asha"}, {"txtCounter", "C7"}, {"btSignIn", "Sign in"}})
    End Function

    ''' <summary>Posts the page's form back as the browser does: its own fields and view state, with those given.</summary>
    Friend Function PostBack(ByVal client As HttpClient, ByVal url As String, ByVal html As String, ByVal fields As Dictionary(Of String, String)) As String
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(html, "<input[^>]*>")
            Dim name As Match = Regex.Match(input.Value, "name=""([^""]*)""")
            Dim value As Match = Regex.Match(input.Value, "value=""([^""]*)""")
            If name.Success AndAlso Not Regex.IsMatch(input.Value, "type=""(submit|button)""") Then
                form(name.Groups(1).Value) = Net.WebUtility.HtmlDecode(value.Groups(1).Value)
            End If
        Next
        For Each field In fields
            form(field.Key) = field.Value
        Next
        Dim action As String = Net.WebUtility.HtmlDecode(Regex.Match(html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Dim response = client.PostAsync(New Uri(New Uri(SiteUrl, url), action), New FormUrlEncodedContent(form)).Result
        Return response.EnsureSuccessStatusCode().Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>What the page put into PrintAreaDiv, with what follows it in the form.</summary>
    Friend Function PrintArea(ByVal html As String) As String
        Dim start As Integer = html.IndexOf("<div id=""PrintAreaDiv"">")
        Assert.True(start >= 0, "no print area in: " & html)
        Return html.Substring(start + "<div id=""PrintAreaDiv"">".Length)
    End Function

    Friend Function LogLength() As Long
        Return If(IO.File.Exists(LogFile), New IO.FileInfo(LogFile).Length, 0)
    End Function
End Module
