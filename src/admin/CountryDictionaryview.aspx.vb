' The code-behind of ~/admin/CountryDictionaryview.aspx, which shows one record of the CountryDictionary view.
Public Class CountryDictionaryview
    Inherits System.Web.UI.Page

    Public Language As cLanguage
    Public Security As cSecurity
    Public CountryDictionary As cCountryDictionary
    Public CountryDictionary_view As cCountryDictionary_view

    ' Sets up the page's objects for this request and loads the record.
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Language = New cLanguage()
        ' When TablePermissions has no "CountryDictionary" row, CanAdd, CanEdit and CanDelete all
        ' stay False.
        Security = New cSecurity("CountryDictionary")
        CountryDictionary = New cCountryDictionary(Language)
        CountryDictionary_view = New cCountryDictionary_view(Me)
        MyBase.OnLoad(e)
    End Sub

    ' The view page: the record's key and links, the export options and the page's messages.
    Public Class cCountryDictionary_view
        Private Page As CountryDictionaryview
        Private Message As String = ""
        Public ExportOptions As New cListOptions()
        Public ListUrl As String = "CountryDictionarylist.aspx"
        Public AddUrl As String = "CountryDictionaryadd.aspx"
        Public EditUrl, DeleteUrl As String

        Public Sub New(ByVal page As CountryDictionaryview)
            Me.Page = page
            Dim table As cCountryDictionary = page.CountryDictionary
            table.Export = Convert.ToString(page.Request.QueryString("export"))
            Dim key As String = page.Request.QueryString("DictionaryID")
            ' The key is URL-encoded once here and shared by the edit, delete and export links.
            ' For example, DictionaryID=1 gives "?DictionaryID=1".
            Dim keyUrl As String = "?DictionaryID=" & HttpUtility.UrlEncode(key)
            EditUrl = "CountryDictionaryedit.aspx" & keyUrl
            DeleteUrl = "CountryDictionarydelete.aspx" & keyUrl
            For Each name As String In {"Print", "Excel", "Word"}
                ' Each option is visible only while Export is empty. During an export, Render
                ' writes none of them, so exported output has no export= links. Example body:
                ' "CountryDictionaryview.aspx?DictionaryID=1&amp;export=print", where &amp; is the
                ' HTML-escaped ampersand.
                ExportOptions.Add(New cListOption With {.Visible = ew_Empty(table.Export),
                    .Body = "<a href=""CountryDictionaryview.aspx" & keyUrl & "&amp;export=" & LCase(name) & """>" & page.Language.Phrase("ExportTo" & name) & "</a>&nbsp;&nbsp;"})
            Next
            ' ew_Empty is tested first, so a blank or missing key never reaches the query. In both
            ' that case and an unknown key, the fields keep an empty ViewValue and the NoRecord
            ' phrase becomes the message.
            If ew_Empty(key) OrElse Not table.LoadRow(key) Then Message = page.Language.Phrase("NoRecord")
            ' The match is exact and case-sensitive, and only "excel" and "word" change the
            ' response headers. "print" renders as ordinary HTML with Export set.
            Select Case table.Export
                Case "excel" : Download("application/vnd.ms-excel", ".xls")
                Case "word" : Download("application/vnd.ms-word", ".doc")
            End Select
        End Sub

        ' Sends the page as a file named after the table.
        Private Sub Download(ByVal contentType As String, ByVal extension As String)
            Page.Response.ContentType = contentType
            ' Example: "excel" gives "attachment; filename=CountryDictionary.xls", with the file
            ' name unquoted.
            Page.Response.AddHeader("Content-Disposition", "attachment; filename=" & Page.CountryDictionary.TableVar & extension)
        End Sub

        Public Sub ShowPageHeader()
            WriteParagraph(Page.Language.Phrase("PageHeader"), "ewPageHeader")
        End Sub

        Public Sub ShowPageFooter()
            WriteParagraph(Page.Language.Phrase("PageFooter"), "ewPageFooter")
        End Sub

        Public Sub ShowMessage()
            WriteParagraph(Message, "ewMessage")
        End Sub

        ' Writes a paragraph of text, only when the text is not empty.
        Private Sub WriteParagraph(ByVal text As String, ByVal cssClass As String)
            ' A header or footer phrase that is blank in the language file produces no paragraph
            ' at all.
            If Not ew_Empty(text) Then Page.Response.Write("<p class=""" & cssClass & """>" & text & "</p>" & vbCrLf)
        End Sub
    End Class

End Class
