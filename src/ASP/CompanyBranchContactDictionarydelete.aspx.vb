' Shows an admin page that asks the user to confirm deleting selected
' CompanyBranchContactDictionary records, inside the masterpage.master layout, with a form that
' posts the selection back. The constructor fills shared, once-per-type state: a string resource
' and a list of file dependencies. FrameworkInitialize attaches that state to each instance and
' builds the control tree. The tree adds a content template whose render delegate,
' __RenderContent, writes all of the markup straight to the writer. That method drives the
' CompanyBranchContactDictionary_delete object: it loads the recordset, calls Page_Terminate with
' the list page URL when there are no records, and writes one table row of nine field cells for
' each row it reads.
Imports System.Web
Imports System.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class CompanyBranchContactDictionarydelete
        Inherits Global.CompanyBranchContactDictionarydelete

        ''' <summary>
        ''' Shared across all instances, so only the first page constructed reads the string
        ''' resource and builds the dependency list. Later instances reuse the values stored below.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Kept for the life of the type. FrameworkInitialize points each instance at it so the
        ''' WriteUTF8ResourceString calls in __RenderContent can copy slices out of it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Built once in the constructor and added to every instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every construction, before the one-time check, because each instance needs
            ' its own path.
            Me.AppRelativeVirtualPath = "~/Admin/CompanyBranchContactDictionarydelete.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' The bound 5 gives six slots, indices 0 to 5, one for each file below. Adding a
                ' file means raising the bound.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/CompanyBranchContactDictionarydelete.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/CompanyBranchContactDictionarydelete.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds. It is set on every construction, not only on
            ' the first one.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            ' Content is not built as child controls. The render delegate makes the placeholder's
            ' output come entirely from __RenderContent.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Copies fixed markup out of the shared string resource by offset and length. These
            ' pairs must stay in step with the resource read in the constructor.
            Me.WriteUTF8ResourceString(__w, 8288, 693, True)
            __w.Write(vbCrLf & "CompanyBranchContactDictionary_delete.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 8981, 384, True)
            ' The recordset has to be loaded before TotalRecs is tested, and the row loop below
            ' reads from it.
            CompanyBranchContactDictionary_delete.Recordset = CompanyBranchContactDictionary_delete.LoadRecordset()
            ' When there are no records, the recordset is closed and disposed before
            ' Page_Terminate is given the list page URL.
            If CompanyBranchContactDictionary_delete.TotalRecs <= 0 Then
                If CompanyBranchContactDictionary_delete.Recordset IsNot Nothing Then
                    CompanyBranchContactDictionary_delete.Recordset.Close()
                    CompanyBranchContactDictionary_delete.Recordset.Dispose()
                End If
                CompanyBranchContactDictionary_delete.Page_Terminate("CompanyBranchContactDictionarylist.aspx")
            End If
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
            __w.Write(Language.Phrase("Delete"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(CompanyBranchContactDictionary.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(CompanyBranchContactDictionary.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            CompanyBranchContactDictionary_delete.ShowPageHeader()
            CompanyBranchContactDictionary_delete.ShowMessage()
            ' The hidden t and a_delete fields tell the post-back which table and which action
            ' (value D) the submitted keys belong to.
            __w.Write(vbCrLf & "<form method=""post"">" & vbCrLf & "<p />" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""CompanyBranchContactDictionary"" />" & vbCrLf & "<input type=""hidden"" name=""a_delete"" id=""a_delete"" value=""D"" />" & vbCrLf)
            Dim keyValue As String
            ' Writes one hidden key_m input for each selected key, so the post-back carries the
            ' same selection that the table shows.
            For Each key As Object In CompanyBranchContactDictionary_delete.RecKeys
                ' Composite keys arrive as string arrays and are joined with commas, so {"7","2"}
                ' becomes "7,2". A single key goes through Convert.ToString, which gives an empty
                ' string for Nothing.
                If IsArray(key) Then keyValue = String.Join(",", CType(key, String())) Else keyValue = Convert.ToString(key)
                __w.Write(vbCrLf & "<input type=""hidden"" name=""key_m"" id=""key_m"" value=""")
                ' HTML-encodes the key so that quotes or angle brackets in it cannot break out of
                ' the value attribute.
                __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(keyValue))
                __w.Write(""" />" & vbCrLf)
            Next
            __w.Write(vbCrLf & "<table class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf)
            __w.Write(CompanyBranchContactDictionary.TableCustomInnerHtml)
            ' Header cells are written in a fixed order of nine columns, from LanguageID to
            ' Date_Edit. The row cells in the loop must follow the same order, or the columns will
            ' not line up.
            __w.Write(vbCrLf & vbTab & "<thead>" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchContactDictionary.LanguageID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchContactDictionary.Title.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchContactDictionary.Details.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchContactDictionary.Sort.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchContactDictionary.Show.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchContactDictionary.UserID_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchContactDictionary.Date_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchContactDictionary.UserID_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchContactDictionary.Date_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "</thead>" & vbCrLf & vbTab & "<tbody>" & vbCrLf)
            ' RecCnt is reset here and then counts the rows actually read, which can differ from
            ' the number of keys written above.
            CompanyBranchContactDictionary_delete.RecCnt = 0
            While CompanyBranchContactDictionary_delete.Recordset.Read()
                CompanyBranchContactDictionary_delete.RecCnt += 1
                ' Each row runs these steps in order: ResetAttrs, RowType, LoadRowValues from the
                ' current reader position, then RenderRow. The cell writes below read the
                ' attributes and values those calls leave on the shared table object, so they must
                ' run first.
                CompanyBranchContactDictionary.ResetAttrs()
                CompanyBranchContactDictionary.RowType = 1
                CompanyBranchContactDictionary_delete.LoadRowValues(CompanyBranchContactDictionary_delete.Recordset)
                CompanyBranchContactDictionary_delete.RenderRow()
                __w.Write(vbCrLf & vbTab & "<tr")
                __w.Write(CompanyBranchContactDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchContactDictionary.LanguageID.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchContactDictionary.LanguageID.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchContactDictionary.LanguageID.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchContactDictionary.Title.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchContactDictionary.Title.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchContactDictionary.Title.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchContactDictionary.Details.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchContactDictionary.Details.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchContactDictionary.Details.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchContactDictionary.Sort.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchContactDictionary.Sort.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchContactDictionary.Sort.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchContactDictionary.Show.CellAttributes)
                __w.Write(">" & vbCrLf)
                ' Show is shown as a disabled checkbox. It is checked only when the current value,
                ' as a string, is exactly "1", so "True" or 2 would show unchecked. The onclick
                ' reset undoes any change a click might make.
                If Convert.ToString(CompanyBranchContactDictionary.Show.CurrentValue) = "1" Then
                    __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                    __w.Write(CompanyBranchContactDictionary.Show.ListViewValue)
                    __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                Else
                    __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                    __w.Write(CompanyBranchContactDictionary.Show.ListViewValue)
                    __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                End If
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchContactDictionary.UserID_Add.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchContactDictionary.UserID_Add.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchContactDictionary.UserID_Add.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchContactDictionary.Date_Add.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchContactDictionary.Date_Add.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchContactDictionary.Date_Add.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchContactDictionary.UserID_Edit.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchContactDictionary.UserID_Edit.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchContactDictionary.UserID_Edit.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchContactDictionary.Date_Edit.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchContactDictionary.Date_Edit.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchContactDictionary.Date_Edit.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End While
            ' This closes the recordset on the normal path. The early branch above handles the
            ' case where TotalRecs is zero or less.
            CompanyBranchContactDictionary_delete.Recordset.Close()
            CompanyBranchContactDictionary_delete.Recordset.Dispose()
            __w.Write(vbCrLf & vbTab & "</tbody>" & vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""Action"" id=""Action"" value=""")
            ' The delete button caption is the language phrase passed through ew_BtnCaption before
            ' it is placed in the value attribute.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("DeleteBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            CompanyBranchContactDictionary_delete.ShowPageFooter()
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As CompanyBranchContactDictionarydelete)
            ' 65001 is the UTF-8 code page, which matches the UTF-8 resource writes in
            ' __RenderContent.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Registers the "Content" template so the master page can place it. Building that
            ' template calls __BuildControlContent, which hooks up the render delegate.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            ' A literal line break is the only direct child added to the page itself. All visible
            ' content goes through the template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Runs after the base initialization, before the tree is built. It points this
            ' instance at the resource filled in the constructor, starting at offset 0.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Adds the shared dependency list built once in the constructor to this instance.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -536877498
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Passes the request straight to the base page with no extra handling.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
