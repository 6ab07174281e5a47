' Requests the page of the running site (./site.sh start) over HTTP, as a browser does.
Public Class PageTests
    Private Const PageUrl As String = "http://127.0.0.1:8080/admin/CountryDictionaryview.aspx"
    ''' <summary>
    ''' Goes four directory levels up from the test output to src, where the running site's
    ''' web.config and App_Data live; some tests edit those files.
    ''' </summary>
    Private Shared ReadOnly Site As String = Path.Combine(AppContext.BaseDirectory, "../../../../src")
    Private Shared ReadOnly Client As New HttpClient()

    Private Shared Function GetPage(ByVal query As String) As String
        ' GetStringAsync throws on a non-success status code, so a server error fails the test at
        ' this call. .Result blocks until the response arrives.
        Return Client.GetStringAsync(PageUrl & query).Result
    End Function

    <Fact>
    Public Sub ShowsTheRecordInsideTheMasterPage()
        Dim html As String = GetPage("?DictionaryID=1")
        Assert.StartsWith("<!DOCTYPE html>", html)
        Assert.Contains("View&nbsp;VIEW: Country Dictionary", html)
        Assert.Contains("<td class=""ewTableHeader"">Name</td>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "<div>France</div>", html)
        ' Checks that SetViewValue HTML-encodes "&", "<" and ">".
        Assert.Contains("<div>Wine &amp; &lt;cheese&gt;</div>", html)
        ' Checks the date format "dd MMM yyyy HH:mm".
        Assert.Contains("<div>05 Mar 2024 14:30</div>", html)
        Assert.DoesNotContain("ewMessage", html)
        Assert.EndsWith("</html>" & vbCrLf, html)
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("?DictionaryID=")>
    <InlineData("?DictionaryID=99")>
    Public Sub MissingOrUnknownKeyShowsTheMessageAndNoValues(ByVal query As String)
        Dim html As String = GetPage(query)
        ' Covers no key and a blank key, which both stop at ew_Empty, and key 99, for which
        ' LoadRow returns False. Each case shows NoRecord and an empty Name cell.
        Assert.Contains("<p class=""ewMessage"">No records found</p>", html)
        Assert.Contains("<td class=""ewTableHeader"">Name</td>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "<div></div>", html)
    End Sub

    <Fact>
    Public Sub LinksShowOnlyWithTheirPermission()
        ' Assumes the permission row starts all False, so only the list link appears.
        Dim html As String = GetPage("?DictionaryID=1")
        Assert.Contains("<a href=""CountryDictionarylist.aspx"">Back to List</a>", html)
        Assert.DoesNotContain("CountryDictionaryadd.aspx", html)
        Assert.DoesNotContain("CountryDictionarydelete.aspx", html)
        ' Grants add and delete but not edit. Finally resets all three to False so other tests see
        ' the default.
        SetPermissions(True, False, True)
        Try
            html = GetPage("?DictionaryID=1")
            Assert.Contains("<a href=""CountryDictionaryadd.aspx"">Add</a>", html)
            Assert.Contains("<a href=""CountryDictionarydelete.aspx?DictionaryID=1"">Delete</a>", html)
            Assert.DoesNotContain("CountryDictionaryedit.aspx", html)
        Finally
            SetPermissions(False, False, False)
        End Try
    End Sub

    Private Shared Sub SetPermissions(ByVal canAdd As Boolean, ByVal canEdit As Boolean, ByVal canDelete As Boolean)
        ' Takes the connection string from the first <add> element in web.config.
        Dim config As String = XElement.Load(Path.Combine(Site, "web.config")).Descendants("add").First().@connectionString
        Using conn As New MySqlConnection(config), cmd As New MySqlCommand("UPDATE TablePermissions SET CanAdd = @add, CanEdit = @edit, CanDelete = @delete WHERE TableName = 'CountryDictionary'", conn)
            cmd.Parameters.AddWithValue("@add", canAdd)
            cmd.Parameters.AddWithValue("@edit", canEdit)
            cmd.Parameters.AddWithValue("@delete", canDelete)
            conn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub ExportsTheRecord()
        Dim html As String = GetPage("?DictionaryID=1")
        For Each export As String In {"print", "excel", "word"}
            Assert.Contains("<a href=""CountryDictionaryview.aspx?DictionaryID=1&amp;export=" & export & """>", html)
        Next
        ' With export=print the page stays HTML, but Export is set, so the export options are
        ' hidden and no "export=" text appears.
        Dim print As String = GetPage("?DictionaryID=1&export=print")
        Assert.Contains("<div>France</div>", print)
        Assert.DoesNotContain("<script", print)
        Assert.DoesNotContain("Back to List", print)
        Assert.DoesNotContain("export=", print)
        ' GetAsync is used instead of GetStringAsync so the headers set by Download can be read;
        ' the body is still the page's HTML.
        Dim excel As HttpResponseMessage = Client.GetAsync(PageUrl & "?DictionaryID=1&export=excel").Result
        Assert.Equal("application/vnd.ms-excel", excel.Content.Headers.ContentType.MediaType)
        Assert.Equal("attachment; filename=CountryDictionary.xls", excel.Content.Headers.ContentDisposition.ToString())
        Assert.Contains("<div>France</div>", excel.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub ClientScriptSetsValidateRequiredBetweenTheResourceBlocks()
        Dim text As Byte() = File.ReadAllBytes(Path.Combine(Site, "../resource/CountryDictionaryview.txt"))
        Assert.Equal(940, text.Length)
        ' The 940-byte file is split at byte 586 (586 + 354 = 940). The page must contain the
        ' first part, CRLF, the ValidateRequired line, CRLF, then the remaining 354 bytes.
        Assert.Contains(Encoding.UTF8.GetString(text, 0, 586) & vbCrLf & "CountryDictionary_view.ValidateRequired = true; // uses JavaScript validation" & vbCrLf & Encoding.UTF8.GetString(text, 586, 354), GetPage("?DictionaryID=1"))
    End Sub

    <Fact>
    Public Sub PageHeaderAndFooterShowOnlyWhenSet()
        Dim languageFile As String = Path.Combine(Site, "App_Data/english.xml")
        ' Kept so Finally can restore the shipped file. The test relies on PageFooter being empty
        ' in it.
        Dim shipped As String = File.ReadAllText(languageFile)
        ' "ewPage" matches both ewPageHeader and ewPageFooter, so neither paragraph may appear
        ' while both phrases are blank.
        Assert.DoesNotContain("ewPage", GetPage("?DictionaryID=1"))
        ' cLanguage loads the file on every request, so the new footer shows on the next GetPage.
        File.WriteAllText(languageFile, shipped.Replace("id=""PageFooter"" value=""""", "id=""PageFooter"" value=""Travel admin"""))
        Try
            Dim html As String = GetPage("?DictionaryID=1")
            Assert.Contains("<p class=""ewPageFooter"">Travel admin</p>", html)
            Assert.DoesNotContain("ewPageHeader", html)
        Finally
            File.WriteAllText(languageFile, shipped)
        End Try
    End Sub
End Class
