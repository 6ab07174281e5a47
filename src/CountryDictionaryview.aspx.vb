' Renders a read-only detail view of one country dictionary record inside the admin master page,
' by wrapping the code-behind page class of the same name. The constructor builds the shared
' string resource and file dependency list once, and FrameworkInitialize then attaches them and
' builds the control tree. The tree holds one content template whose rendering is handed to
' RenderContent, which writes the whole body straight to the HtmlTextWriter. RenderContent reads
' the record, permissions and export state from the base page's CountryDictionary and
' CountryDictionary_view objects, so those must be loaded before rendering begins.
Option Strict Off
Option Explicit On
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports AspNetMaker9_Travel_System_Centralized
Namespace ASP
''' <summary>
''' Page class served for the virtual path set in the constructor; all page logic and data come from
''' the inherited base class.
''' </summary>
<CompilerGlobalScope()>
Public Class CountryDictionaryview
    Inherits Global.CountryDictionaryview

    ''' <summary>
    ''' Set by the first constructor call and read by every later one, so the resource and
    ''' dependency setup below runs once per application domain.
    ''' </summary>
    Private Shared initialized As Boolean
    ''' <summary>
    ''' Shared string resource that the WriteUTF8ResourceString calls in RenderContent read from, by
    ''' offset and length.
    ''' </summary>
    Private Shared stringResource As Object
    ''' <summary>
    ''' Built once from the dependency paths and attached to each instance in FrameworkInitialize.
    ''' </summary>
    Private Shared wrappedFileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' Assigned on every construction, outside the one-time block, because each page instance
        ' needs its own path.
        Me.AppRelativeVirtualPath = "~/admin/CountryDictionaryview.aspx"
        If Not initialized Then
            stringResource = Me.ReadStringResource()
            ' VB array bounds are inclusive, so (5) gives six slots, indexes 0 to 5, one for each
            ' path below.
            Dim dependencies(5) As String
            dependencies(0) = "~/admin/CountryDictionaryview.aspx"
            dependencies(1) = "~/admin/ewmenu.ascx"
            dependencies(2) = "~/admin/ewmenu.ascx.vb"
            dependencies(3) = "~/admin/masterpage.master"
            dependencies(4) = "~/admin/masterpage.master.vb"
            dependencies(5) = "~/admin/CountryDictionaryview.aspx.vb"
            wrappedFileDependencies = Me.GetWrappedFileDependencies(dependencies)
            initialized = True
        End If
        ' Applied per instance rather than once. ScriptTimeout is measured in seconds.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildControlContent(ByVal ctrl As Control)
        ' Swaps the content control's normal child rendering for RenderContent, so the
        ' placeholder's markup is written directly rather than by child controls.
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderContent))
    End Sub

    ''' <summary>
    ''' Writes the body in a fixed order: client script, title with export options, action links,
    ''' header and message, field grid, footer, then startup script.
    ''' </summary>
    Private Sub RenderContent(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        writer.Write(vbCrLf)
        ' An empty Export value means a normal browser view. During an export, the client script,
        ' the navigation links and the startup script are all left out.
        If ew_Empty(CountryDictionary.Export) Then
            ' Writes a span of the shared string resource (offset 24362, length 586). The
            ' validation flag line is placed between this span and the next one.
            Me.WriteUTF8ResourceString(writer, 24362, 586, True)
            writer.Write(vbCrLf & "CountryDictionary_view.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(writer, 24948, 354, True)
        End If
        writer.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        writer.Write(Language.Phrase("View"))
        writer.Write("&nbsp;")
        writer.Write(Language.Phrase("TblTypeVIEW"))
        writer.Write(CountryDictionary.TableCaption)
        writer.Write(vbCrLf & "&nbsp;&nbsp;")
        ' The export options are rendered between the table caption and the closing paragraph tag
        ' of the title.
        CountryDictionary_view.ExportOptions.Render("body")
        writer.Write(vbCrLf & "</p>" & vbCrLf)
        If ew_Empty(CountryDictionary.Export) Then
            ' When not exporting, the back-to-list link is always written. The add, edit and
            ' delete links each depend on their own Security permission. For example, a user with
            ' only CanEdit gets the back link and the edit link.
            writer.Write(vbCrLf & "<p class=""aspnetmaker"">" & vbCrLf & "<a href=""")
            writer.Write(CountryDictionary_view.ListUrl)
            writer.Write(""">")
            writer.Write(Language.Phrase("BackToList"))
            writer.Write("</a>&nbsp;" & vbCrLf)
            If Security.CanAdd Then
                writer.Write(vbCrLf & "<a href=""")
                writer.Write(CountryDictionary_view.AddUrl)
                writer.Write(""">")
                writer.Write(Language.Phrase("ViewPageAddLink"))
                writer.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanEdit Then
                writer.Write(vbCrLf & "<a href=""")
                writer.Write(CountryDictionary_view.EditUrl)
                writer.Write(""">")
                writer.Write(Language.Phrase("ViewPageEditLink"))
                writer.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanDelete Then
                writer.Write(vbCrLf & "<a href=""")
                writer.Write(CountryDictionary_view.DeleteUrl)
                writer.Write(""">")
                writer.Write(Language.Phrase("ViewPageDeleteLink"))
                writer.Write("</a>&nbsp;" & vbCrLf)
            End If
        End If
        ' This closing tag sits outside the export check, so it is written in both modes.
        writer.Write(vbCrLf & "</p>" & vbCrLf)
        ' The page header and any pending message come before the grid, so they appear above the
        ' record.
        CountryDictionary_view.ShowPageHeader()
        CountryDictionary_view.ShowMessage()
        ' Opens the outer grid table and the inner ewTable. Each visible field below adds one
        ' two-cell row to the inner table.
        writer.Write(vbCrLf & "<p />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable"">" & vbCrLf)
        ' Each field block follows the same pattern. It runs only if the field's Visible flag is
        ' set, uses row id r_<field> with the shared RowAttributes, puts the caption in the header
        ' cell, and puts ViewValue in a div that carries the field's view attributes. If only
        ' zName and Summary are visible, the table has exactly two rows.
        If CountryDictionary.DictionaryID.Visible Then ' DictionaryID
            writer.Write(vbCrLf & vbTab & "<tr id=""r_DictionaryID""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.DictionaryID.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.DictionaryID.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.DictionaryID.ViewAttributes)
            writer.Write(">")
            ' ViewValue is written as it stands, with no encoding at this point.
            writer.Write(CountryDictionary.DictionaryID.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CountryDictionary.CountryID.Visible Then ' CountryID
            writer.Write(vbCrLf & vbTab & "<tr id=""r_CountryID""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.CountryID.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.CountryID.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.CountryID.ViewAttributes)
            writer.Write(">")
            writer.Write(CountryDictionary.CountryID.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The field keeps the name zName as it stands, and its row id is r_zName.
        If CountryDictionary.zName.Visible Then ' zName
            writer.Write(vbCrLf & vbTab & "<tr id=""r_zName""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.zName.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.zName.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.zName.ViewAttributes)
            writer.Write(">")
            writer.Write(CountryDictionary.zName.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CountryDictionary.Summary.Visible Then ' Summary
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Summary""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.Summary.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.Summary.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.Summary.ViewAttributes)
            writer.Write(">")
            writer.Write(CountryDictionary.Summary.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CountryDictionary.Details.Visible Then ' Details
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Details""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.Details.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.Details.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.Details.ViewAttributes)
            writer.Write(">")
            writer.Write(CountryDictionary.Details.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CountryDictionary.LanguageID.Visible Then ' LanguageID
            writer.Write(vbCrLf & vbTab & "<tr id=""r_LanguageID""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.LanguageID.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.LanguageID.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.LanguageID.ViewAttributes)
            writer.Write(">")
            writer.Write(CountryDictionary.LanguageID.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The four blocks from here to the end follow the same pattern, in the order UserID_Add,
        ' Date_Add, UserID_Edit, Date_Edit. Reordering the blocks reorders the rows.
        If CountryDictionary.UserID_Add.Visible Then ' UserID_Add
            writer.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Add""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.UserID_Add.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.UserID_Add.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.UserID_Add.ViewAttributes)
            writer.Write(">")
            writer.Write(CountryDictionary.UserID_Add.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CountryDictionary.Date_Add.Visible Then ' Date_Add
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Date_Add""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.Date_Add.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.Date_Add.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.Date_Add.ViewAttributes)
            writer.Write(">")
            writer.Write(CountryDictionary.Date_Add.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CountryDictionary.UserID_Edit.Visible Then ' UserID_Edit
            writer.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Edit""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.UserID_Edit.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.UserID_Edit.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.UserID_Edit.ViewAttributes)
            writer.Write(">")
            writer.Write(CountryDictionary.UserID_Edit.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CountryDictionary.Date_Edit.Visible Then ' Date_Edit
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Date_Edit""")
            writer.Write(CountryDictionary.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(CountryDictionary.Date_Edit.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(CountryDictionary.Date_Edit.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(CountryDictionary.Date_Edit.ViewAttributes)
            writer.Write(">")
            writer.Write(CountryDictionary.Date_Edit.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Closes the inner table, the panel div and the outer grid table in reverse order of
        ' opening, so the nesting stays balanced however many rows were written.
        writer.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf)
        ' The footer comes after the grid, mirroring the header placement above it.
        CountryDictionary_view.ShowPageFooter()
        ' The startup script block is skipped for exports, in line with the other client-side
        ' output.
        If ew_Empty(CountryDictionary.Export) Then
            writer.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal ctrl As CountryDictionaryview)
        ' Code page 65001 is UTF-8, which matches the UTF-8 resource writes in RenderContent.
        ctrl.CodePage = 65001
        ' Resolved relative to the page, so the body is placed inside the master page's layout.
        ctrl.MasterPageFile = "masterpage.master"
        ' Culture is set up before the content template is registered, so any culture-dependent
        ' output uses the request's culture.
        Me.InitializeCulture()
        ' The name "Content" ties this template to the master page placeholder with that ID. If
        ' the name changes without a matching placeholder, the body is not placed.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContent)))
        Dim parser As IParserAccessor = ctrl
        ' Adds a lone line break as a literal child of the page itself.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The base setup runs first. The resource pointer is then set before BuildControlTree,
        ' because RenderContent reads that resource when it writes its resource spans.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(stringResource, 0)
        BuildControlTree(Me)
        ' Attaches the shared dependency list built in the constructor to this instance.
        Me.AddWrappedFileDependencies(wrappedFileDependencies)
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns a fixed value for this page type.
        Return -1110849984
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Passes the request straight to the base page, which runs the page lifecycle that ends in
        ' RenderContent.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
