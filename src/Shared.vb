Namespace AspNetMaker9_Travel_System_Centralized

    ' Functions and classes shared by the pages of the admin site.
    Public Module SharedFunctions

        ' True when a value is Nothing, DBNull or blank text.
        Public Function ew_Empty(ByVal value As Object) As Boolean
            Return Trim(Convert.ToString(value)) = ""
        End Function

        ' The first row that a query returns (its one parameter is @value), or Nothing. The connection
        ' string "Travel" is set in web.config.
        Public Function ew_LoadRow(ByVal sql As String, ByVal value As Object) As DataRow
            Using conn As New MySqlConnection(ConfigurationManager.ConnectionStrings("Travel").ConnectionString), cmd As New MySqlCommand(sql, conn)
                cmd.Parameters.AddWithValue("@value", value)
                Dim table As New DataTable()
                Call New MySqlDataAdapter(cmd).Fill(table)
                Return If(table.Rows.Count > 0, table.Rows(0), Nothing)
            End Using
        End Function

    End Module

    ' The phrases of the site's language file, App_Data/english.xml: UI text, table and field captions.
    Public Class cLanguage
        Private Doc As New XmlDocument()

        Public Sub New()
            Doc.Load(HttpContext.Current.Server.MapPath("~/App_Data/english.xml"))
        End Sub

        Public Function Phrase(ByVal id As String) As String
            Return CType(Doc.SelectSingleNode("//phrase[@id='" & id & "']"), XmlElement)?.GetAttribute("value")
        End Function
    End Class

    ' A field of a table as a page shows it.
    Public Class cField
        Public FldName As String ' the column
        Public FldCaption As String
        Public Visible As Boolean = True
        Public CellAttributes As String = ""
        Public ViewAttributes As String = ""
        Public ViewValue As String = ""

        Public Sub New(ByVal name As String, ByVal caption As String)
            FldName = name
            FldCaption = caption
        End Sub

        ' Sets the value as shown from a database value: dates formatted, anything else as safe HTML text.
        Public Sub SetViewValue(ByVal value As Object)
            ViewValue = If(TypeOf value Is Date, Format(value, "dd MMM yyyy HH:mm"), HttpUtility.HtmlEncode(Convert.ToString(value)))
        End Sub
    End Class

    ' What the user of the admin site may do on a table, as granted in the TablePermissions table.
    Public Class cSecurity
        Public CanAdd, CanEdit, CanDelete As Boolean

        Public Sub New(ByVal tableName As String)
            Dim row As DataRow = ew_LoadRow("SELECT CanAdd, CanEdit, CanDelete FROM TablePermissions WHERE TableName = @value", tableName)
            If row IsNot Nothing Then
                CanAdd = CBool(row("CanAdd"))
                CanEdit = CBool(row("CanEdit"))
                CanDelete = CBool(row("CanDelete"))
            End If
        End Sub
    End Class

    ' An option (a link) of a page, such as an export option.
    Public Class cListOption
        Public Visible As Boolean = True
        Public Body As String
    End Class

    ' A page's list of options.
    Public Class cListOptions
        Inherits List(Of cListOption)

        ' Writes the named part ("body") of each visible option.
        Public Sub Render(ByVal part As String)
            For Each opt As cListOption In Me
                If opt.Visible Then HttpContext.Current.Response.Write(CallByName(opt, part, CallType.Get))
            Next
        End Sub
    End Class

End Namespace
