Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Master page that writes the HTML shell around the page content. Script tags are added only
    ''' when no `export` parameter is present.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class masterpage_master
        Inherits System.Web.UI.MasterPage

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Admin/masterpage.master"
            ' Registers the placeholder name (lower case) that content pages can fill.
            Me.ContentPlaceHolders.Add("content")
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlContent() As ContentPlaceHolder
            ' The placeholder is always created. If no page supplied a `Content` template, it
            ' renders empty.
            Dim __ctrl As New ContentPlaceHolder()
            __ctrl.ID = "Content"
            If Me.ContentTemplates IsNot Nothing AndAlso Me.ContentTemplates.Contains("Content") Then
                Me.InstantiateInContentPlaceHolder(__ctrl, CType(Me.ContentTemplates("Content"), ITemplate))
            End If
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As masterpage_master)
            Dim parser As IParserAccessor = __ctrl
            ' The head opens here and is closed only by a later literal, so the optional script
            ' tags end up inside `<head>`.
            parser.AddParsedSubObject(New LiteralControl("<!DOCTYPE html>" & vbCrLf & "<html>" & vbCrLf & "<head>" & vbCrLf & vbTab & "<title>Travel System Centralized</title>" & vbCrLf & vbTab & "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" & vbCrLf & vbTab & "<style type=""text/css"">.ewTableHighlightRow td { background-color: #ffffcc; }</style>" & vbCrLf))
            ' Exports (export=...) get no scripts
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(Me.Request.QueryString("export")) Then
                parser.AddParsedSubObject(New LiteralControl(vbTab & "<script type=""text/javascript"" src=""ckeditor/ckeditor.js""></script>" & vbCrLf & vbTab & "<script type=""text/javascript"" src=""ew.js""></script>" & vbCrLf))
            End If
            parser.AddParsedSubObject(New LiteralControl("</head>" & vbCrLf & "<body>" & vbCrLf))
            ' The content sits between the body tags, after the head literals have been added.
            parser.AddParsedSubObject(__BuildControlContent())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The tree is built once per request, right after the base initialisation.
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
