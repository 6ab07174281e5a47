Option Strict Off
Option Explicit On

' The compiled master page ~/admin/masterpage.master: a plain HTML page around the ContentPlaceHolder "Content".
Namespace ASP
<CompilerGlobalScope()>
Public Class masterpage_master
    Inherits System.Web.UI.MasterPage

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/admin/masterpage.master"
        ' Content pages may fill only the placeholders named here, in lower case.
        Me.ContentPlaceHolders.Add("content")
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildControlContent() As ContentPlaceHolder
        Dim ctrl As New ContentPlaceHolder()
        ctrl.ID = "Content"
        ' ContentTemplates is Nothing, or lacks "Content", when no content page fills it. The
        ' placeholder then stays empty and the page is only the two literals.
        If Me.ContentTemplates IsNot Nothing AndAlso Me.ContentTemplates.Contains("Content") Then
            CType(Me.ContentTemplates("Content"), ITemplate).InstantiateIn(ctrl)
        End If
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal ctrl As masterpage_master)
        Dim parser As IParserAccessor = ctrl
        ' Nothing may be added ahead of this literal, since the tests expect the response to begin
        ' with "<!DOCTYPE html>".
        parser.AddParsedSubObject(New LiteralControl("<!DOCTYPE html>" & vbCrLf & "<html>" & vbCrLf & "<head>" & vbCrLf & "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" & vbCrLf & "</head>" & vbCrLf & "<body>" & vbCrLf))
        parser.AddParsedSubObject(BuildControlContent())
        ' The trailing vbCrLf is what the tests' EndsWith("</html>" & vbCrLf) relies on.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Runs right after base initialization and adds three children in order: opening literal,
        ' placeholder, closing literal.
        BuildControlTree(Me)
    End Sub
End Class
End Namespace
