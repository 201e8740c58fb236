Imports System.Web
Imports System.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class CityDictionarydelete
        Inherits Global.CityDictionarydelete

        ''' <summary>
        ''' Set by the first constructed instance so the string resource and file dependency list
        ''' are built once and shared by every later request in the same application domain.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' Assigned before the one-time block so every instance, not only the first, knows its
            ' own virtual path.
            Me.AppRelativeVirtualPath = "~/Admin/CityDictionarydelete.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' Six paths cover the page, its menu control, the master page and their code
                ' files; a change to any of them invalidates the page.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/CityDictionarydelete.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/CityDictionarydelete.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Runs on every construction, outside the one-time block, so each request gets the
            ' raised script timeout.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            ' Rendering of the content placeholder is handed to __RenderContent rather than to
            ' child controls, so everything inside the master page's content area comes from that
            ' method.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Static markup is stored in the page's string resource and written here by offset and
            ' length; the literal lines in between hold the parts that need runtime values.
            Me.WriteUTF8ResourceString(__w, 17606, 581, True)
            __w.Write(vbCrLf & "CityDictionary_delete.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 18187, 352, True)
            ' The recordset must be loaded before TotalRecs is checked and before the row loop
            ' below reads from it.
            CityDictionary_delete.Recordset = CityDictionary_delete.LoadRecordset()
            ' With no matching records, the reader is closed and disposed first, then
            ' Page_Terminate is called with the list page as its target.
            If CityDictionary_delete.TotalRecs <= 0 Then
                If CityDictionary_delete.Recordset IsNot Nothing Then
                    CityDictionary_delete.Recordset.Close()
                    CityDictionary_delete.Recordset.Dispose()
                End If
                CityDictionary_delete.Page_Terminate("CityDictionarylist.aspx")
            End If
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
            __w.Write(Language.Phrase("Delete"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeVIEW"))
            __w.Write(CityDictionary.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(CityDictionary.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            CityDictionary_delete.ShowPageHeader()
            CityDictionary_delete.ShowMessage()
            ' The form has no action attribute, so it posts back to this same page, carrying the
            ' table name and the delete marker.
            __w.Write(vbCrLf & "<form method=""post"">" & vbCrLf & "<p />" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""CityDictionary"" />" & vbCrLf & "<input type=""hidden"" name=""a_delete"" id=""a_delete"" value=""D"" />" & vbCrLf)
            Dim keyValue As String
            ' One hidden key_m input is written per selected record, so the postback carries every
            ' key under the same field name.
            For Each key As Object In CityDictionary_delete.RecKeys
                ' A composite key arrives as a string array and is joined with commas; for example
                ' {"12","3"} becomes "12,3", while a single key is converted with
                ' Convert.ToString.
                If IsArray(key) Then
                    keyValue = String.Join(",", CType(key, String()))
                Else
                    keyValue = Convert.ToString(key)
                End If
                __w.Write(vbCrLf & "<input type=""hidden"" name=""key_m"" id=""key_m"" value=""")
                ' The key is HTML-encoded because it is placed inside a quoted attribute value.
                __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(keyValue))
                __w.Write(""" />" & vbCrLf)
            Next
            __w.Write(vbCrLf & "<table class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf)
            ' Custom inner HTML for the table is written before the header, directly after the
            ' opening table tag.
            __w.Write(CityDictionary.TableCustomInnerHtml)
            __w.Write(vbCrLf & vbTab & "<thead>" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            ' Header cells come from each field's caption, in the same order as the data cells
            ' written in the row loop; adding or removing a column needs both places changed
            ' together.
            __w.Write(CityDictionary.CityID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CityDictionary.LanguageID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CityDictionary.zName.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CityDictionary.Summary.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CityDictionary.Details.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CityDictionary.UserID_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CityDictionary.Date_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CityDictionary.UserID_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CityDictionary.Date_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "</thead>" & vbCrLf & vbTab & "<tbody>" & vbCrLf)
            ' RecCnt starts at zero and counts the rows actually read, independent of TotalRecs.
            CityDictionary_delete.RecCnt = 0
            While CityDictionary_delete.Recordset.Read()
                CityDictionary_delete.RecCnt += 1
                ' Attributes are reset before each row so row, cell and view attributes set for
                ' the previous record do not carry over.
                CityDictionary.ResetAttrs()
                CityDictionary.RowType = 1
                ' LoadRowValues copies the current reader row into the field objects; RenderRow
                ' then fills the attributes and ListViewValue strings written below, so this order
                ' is required.
                CityDictionary_delete.LoadRowValues(CityDictionary_delete.Recordset)
                CityDictionary_delete.RenderRow()
                __w.Write(vbCrLf & vbTab & "<tr")
                ' RowAttributes and each field's CellAttributes and ViewAttributes are written
                ' inside the opening tags, so they are expected to be attribute text ready to drop
                ' into markup.
                __w.Write(CityDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CityDictionary.CityID.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CityDictionary.CityID.ViewAttributes)
                __w.Write(">")
                ' ListViewValue is written as is, without encoding here, unlike the hidden key
                ' values above.
                __w.Write(CityDictionary.CityID.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CityDictionary.LanguageID.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CityDictionary.LanguageID.ViewAttributes)
                __w.Write(">")
                __w.Write(CityDictionary.LanguageID.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CityDictionary.zName.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CityDictionary.zName.ViewAttributes)
                __w.Write(">")
                __w.Write(CityDictionary.zName.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CityDictionary.Summary.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CityDictionary.Summary.ViewAttributes)
                __w.Write(">")
                __w.Write(CityDictionary.Summary.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CityDictionary.Details.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CityDictionary.Details.ViewAttributes)
                __w.Write(">")
                __w.Write(CityDictionary.Details.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CityDictionary.UserID_Add.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CityDictionary.UserID_Add.ViewAttributes)
                __w.Write(">")
                __w.Write(CityDictionary.UserID_Add.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CityDictionary.Date_Add.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CityDictionary.Date_Add.ViewAttributes)
                __w.Write(">")
                __w.Write(CityDictionary.Date_Add.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CityDictionary.UserID_Edit.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CityDictionary.UserID_Edit.ViewAttributes)
                __w.Write(">")
                __w.Write(CityDictionary.UserID_Edit.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CityDictionary.Date_Edit.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CityDictionary.Date_Edit.ViewAttributes)
                __w.Write(">")
                __w.Write(CityDictionary.Date_Edit.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End While
            ' The reader is closed and disposed once all rows are written, on the path where
            ' records were found.
            CityDictionary_delete.Recordset.Close()
            CityDictionary_delete.Recordset.Dispose()
            __w.Write(vbCrLf & vbTab & "</tbody>" & vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""Action"" id=""Action"" value=""")
            ' The button caption is the localized DeleteBtn phrase passed through the caption
            ' helper; submitting posts the hidden keys back for deletion.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("DeleteBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' The page footer is written after the form closes, mirroring the header and message
            ' written before it.
            CityDictionary_delete.ShowPageFooter()
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As CityDictionarydelete)
            ' Code page 65001 is UTF-8, which matches the UTF-8 resource writes in
            ' __RenderContent.
            __ctrl.CodePage = 65001
            ' Setting the master page here means the content below fills the placeholder named
            ' Content in that master.
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' The template builder calls __BuildControlContent when the placeholder is
            ' instantiated, which in turn registers the render delegate.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            ' Only a line break is added as a parsed child; the visible content comes from the
            ' content template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The string resource pointer is set before the control tree is built so the
            ' WriteUTF8ResourceString calls at render time can read from it.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Registers the dependency list gathered in the constructor so changes to those files
            ' are tracked for this page.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed value is returned for the page type.
            Return 1768389138
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Request handling is passed straight to the base page class.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
