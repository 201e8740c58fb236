Imports System.Web
Imports System.Web.UI

Namespace ASP

    ''' <summary>
    ''' Page class that writes the login form into the master page's content area. It inherits its
    ''' state, including `login.Username` and `login.ShowMessage`, from `Global.login`.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class login_aspx
        Inherits Global.login

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' Relative paths such as `MasterPageFile` resolve against this virtual path, so
            ' `masterpage.master` means `~/Admin/masterpage.master`.
            Me.AppRelativeVirtualPath = "~/Admin/login.aspx"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            ' The content area gets no child controls; all of its markup is written by
            ' `__RenderContent` when the placeholder renders.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the title, then the messages, then the form, in that order. Because the form tag
        ''' has no action, the form posts back to the same URL.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf & "<p class=""ewTitle"">")
            __w.Write(Language.Phrase("Login"))
            __w.Write("</p>" & vbCrLf)
            ' Runs after the title has been written to `__w` and before any form markup.
            login.ShowMessage()
            __w.Write(vbCrLf & "<form name=""flogin"" id=""flogin"" method=""post"">" & vbCrLf &
                "<table class=""ewTable"">" & vbCrLf &
                vbTab & "<tr><td><label for=""username"">")
            __w.Write(Language.Phrase("Username"))
            __w.Write("</label></td><td><input type=""text"" name=""username"" id=""username"" size=""20"" value=""")
            ' The username is HTML-encoded because it sits inside a double-quoted attribute: `a"b`
            ' becomes `a&quot;b`.
            __w.Write(ew_HtmlEncode(login.Username))
            __w.Write(""" /></td></tr>" & vbCrLf & vbTab & "<tr><td><label for=""password"">")
            __w.Write(Language.Phrase("Password"))
            ' The password input has no value attribute, so a posted password is never written
            ' back into the page.
            __w.Write("</label></td><td><input type=""password"" name=""password"" id=""password"" size=""20"" /></td></tr>" & vbCrLf &
                vbTab & "<tr><td>&nbsp;</td><td><label><input type=""checkbox"" name=""rememberme"" id=""rememberme"" value=""a"" />")
            __w.Write(Language.Phrase("RememberMe"))
            __w.Write("</label></td></tr>" & vbCrLf & "</table>" & vbCrLf & "<p /><input type=""submit"" name=""btnLogin"" id=""btnLogin"" value=""")
            ' `ew_BtnCaption` pads only short captions. `Login` has 5 characters, so it is left as
            ' it is.
            __w.Write(ew_BtnCaption(Language.Phrase("Login")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As login_aspx)
            ' 65001 is the UTF-8 code page, which matches the charset declared in the master page.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Registers the template under `Content`. This is the name the master page looks up in
            ' `ContentTemplates`.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1062434471
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class

End Namespace
