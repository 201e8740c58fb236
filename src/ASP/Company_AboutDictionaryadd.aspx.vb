Imports System.Web
Imports System.Web.UI

Namespace ASP

    ''' <summary>
    ''' Page class for the add form. It inherits the code-behind class and supplies the form markup,
    ''' reading field state (visibility, captions, edit and current values) from the inherited
    ''' Company_AboutDictionary object and text from Language phrases.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class Company_AboutDictionaryadd
        Inherits Global.Company_AboutDictionaryadd

        ''' <summary>
        ''' Shared by every instance of this page. The first constructor sets it to True, so the
        ''' dependency list is built once and later instances reuse it.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped dependency list built in the constructor. FrameworkInitialize
        ''' registers it on every instance, so the constructor must have set it before
        ''' FrameworkInitialize runs.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' The virtual path points to the .aspx under ~/Admin. The relative MasterPageFile set
            ' in __BuildControlTree is resolved against this path.
            Me.AppRelativeVirtualPath = "~/Admin/Company_AboutDictionaryadd.aspx"
            If Not __initialized Then
                ' Dim dependencies(5) gives six slots, indices 0 to 5: the page, the menu control,
                ' the master page, and the code file of each.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/Company_AboutDictionaryadd.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/Company_AboutDictionaryadd.aspx.vb"
                ' GetWrappedFileDependencies converts the virtual paths into the object that
                ' AddWrappedFileDependencies accepts later in FrameworkInitialize.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds, so 30000000 is about 347 days, which in
            ' practice lifts the time limit. Unlike the dependency list, this is set on every
            ' construction, not only the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            ' The placeholder gets no child controls. Instead it gets a render delegate, so
            ' __RenderContent writes the whole Content region straight to the output when that
            ' placeholder renders.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the Content region in this order: the validation script, the title and back link,
        ''' the page header and message, a form with one row per visible field, the submit button,
        ''' the footer, and a script that initializes the form. parameterContainer is not used; all
        ''' data comes from inherited page members.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' ValidateForm loops over rows. When the form has a key_count element, it checks that
            ' many rows and adds a row suffix to each field name; otherwise it checks one row with
            ' plain names such as x_LanguageID. For example, with rowcnt 3 the second pass looks
            ' up x_2_LanguageID.
            __w.Write(vbCrLf & vbCrLf & "<script type=""text/javascript"">" & vbCrLf &
                "<!--" & vbCrLf &
                "var CurrentPageID = ew_PageID = ""add""; // page id" & vbCrLf &
                "var CurrentForm = Company_AboutDictionary_add = new ew_Form(""Company_AboutDictionary_add"");" & vbCrLf &
                vbCrLf &
                "// Client validation function" & vbCrLf &
                "Company_AboutDictionary_add.ValidateForm = function(fobj) {" & vbCrLf &
                vbTab & "if (fobj == null) fobj = this.Form;" & vbCrLf &
                vbTab & "var infix = """";" & vbCrLf &
                vbTab & "var elm, aelm;" & vbCrLf &
                vbTab & "var rowcnt = (fobj.key_count) ? Number(fobj.key_count.value) : 1;" & vbCrLf &
                vbTab & "for (var rowindex = 1; rowindex <= rowcnt; rowindex++) {" & vbCrLf &
                vbTab & vbTab & "if (rowcnt > 1) {" & vbCrLf &
                vbTab & vbTab & vbTab & "infix = ""_"" + rowindex; // add prefix for grid inline" & vbCrLf &
                vbTab & vbTab & "}" & vbCrLf &
                vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_LanguageID""];" & vbCrLf &
                vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf &
                vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            ' The caption is JS-encoded because it lands inside the double-quoted JavaScript
            ' string opened by the previous write. The next write closes that string and the
            ' ew_OnError call.
            __w.Write(ew_JsEncode2(Company_AboutDictionary.LanguageID.FldCaption))
            ' Only LanguageID and Title are checked on the client. If a field's element is absent,
            ' for example because its row was not rendered, the elm && guard skips that check.
            __w.Write(""");" & vbCrLf &
                vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Title""];" & vbCrLf &
                vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf &
                vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(ew_JsEncode2(Company_AboutDictionary.Title.FldCaption))
            ' ValidateForm returns true only after every row passes. Form_CustomValidate, as
            ' written, always returns true and adds no check.
            __w.Write(""");" & vbCrLf &
                vbTab & "}" & vbCrLf &
                vbTab & "return true;" & vbCrLf &
                "}" & vbCrLf &
                vbCrLf &
                "// Form_CustomValidate event" & vbCrLf &
                "Company_AboutDictionary_add.Form_CustomValidate = " & vbCrLf &
                " function(fobj) { // DO NOT CHANGE THIS LINE!" & vbCrLf &
                " " & vbTab & "return true;" & vbCrLf &
                " }" & vbCrLf &
                vbCrLf &
                "// Use JavaScript validation or not")
            __w.Write(vbCrLf & "Company_AboutDictionary_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            __w.Write("//-->" & vbCrLf &
                vbCrLf &
                "</script>" & vbCrLf &
                "<p class=""ewTitle"">")
            ' The title is assembled from the Add phrase, a non-breaking space, the table-type
            ' phrase and then TableCaption, with no separator between the last two.
            __w.Write(Language.Phrase("Add"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(Company_AboutDictionary.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(Company_AboutDictionary.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ' Called between the back link and the form opening tag. Neither call is passed __w.
            Company_AboutDictionary_add.ShowPageHeader()
            Company_AboutDictionary_add.ShowMessage()
            ' novalidate turns off the browser's built-in checks, so the onsubmit call to
            ' ValidateForm decides whether the form submits. The hidden t field sends the table
            ' name with the other inputs.
            __w.Write(vbCrLf & "<form name=""Company_AboutDictionary_add"" id=""Company_AboutDictionary_add"" class=""ewForm"" onsubmit=""return Company_AboutDictionary_add.ValidateForm(this);"" novalidate=""novalidate"">" & vbCrLf &
                "<input type=""hidden"" name=""t"" value=""Company_AboutDictionary"">" & vbCrLf &
                "<div class=""ewDesktop"">" & vbCrLf &
                "<table id=""tbl_Company_AboutDictionaryadd"" cellspacing=""0"" class=""ewGrid""><tr><td>" & vbCrLf &
                "<table id=""tbl_Company_AboutDictionaryadd"" class=""table table-bordered table-striped"">" & vbCrLf)
            ' Each field's row is written only when that field's Visible flag is set. A hidden
            ' field emits no input, so the form sends no value for it.
            If Company_AboutDictionary.AboutID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_AboutID""")
                __w.Write(Company_AboutDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Company_AboutDictionary.AboutID.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Company_AboutDictionary.AboutID.CellAttributes)
                __w.Write("><span id=""el_AboutID"">" & vbCrLf)
                ' When AboutID already has a session value, the field is locked: its view value is
                ' shown as text, and the current value goes in a hidden x_AboutID input so the
                ' form still sends it. Otherwise a dropdown is written.
                If ew_NotEmpty(Company_AboutDictionary.AboutID.SessionValue) Then
                    __w.Write(vbCrLf & "<div")
                    __w.Write(Company_AboutDictionary.AboutID.ViewAttributes)
                    __w.Write(">")
                    __w.Write(Company_AboutDictionary.AboutID.ViewValue)
                    __w.Write("</div>" & vbCrLf & "<input type=""hidden"" id=""x_AboutID"" name=""x_AboutID"" value=""")
                    __w.Write(ew_HtmlEncode(Company_AboutDictionary.AboutID.CurrentValue))
                    __w.Write(""">" & vbCrLf)
                Else
                    ' Options come from EditValue only when it is an ArrayList of rows, where
                    ' index 0 is the option value and index 1 its label. Any other EditValue gives
                    ' a select with no options.
                    __w.Write(vbCrLf & "<select id=""x_AboutID"" name=""x_AboutID""")
                    __w.Write(Company_AboutDictionary.AboutID.EditAttributes)
                    __w.Write(">" & vbCrLf)
                    ' emptywrk starts True for each field and becomes False once an option matches
                    ' CurrentValue.
                    emptywrk = True
                    If ew_IsArrayList(Company_AboutDictionary.AboutID.EditValue) Then
                        alwrk = Company_AboutDictionary.AboutID.EditValue
                        For i As Integer = 0 To alwrk.Count - 1
                            odwrk = alwrk(i)
                            ' selwrk is reassigned on every pass, so each option whose value
                            ' matches CurrentValue is marked selected. For example, with values 1,
                            ' 2, 2 and a current value of 2, both 2 options get the selected
                            ' attribute.
                            If ew_SameStr(odwrk(0), Company_AboutDictionary.AboutID.CurrentValue) Then
                                selwrk = " selected=""selected"""
                                emptywrk = False
                            Else
                                selwrk = ""
                            End If
                            __w.Write(vbCrLf & "<option value=""")
                            __w.Write(ew_HtmlEncode(odwrk(0)))
                            __w.Write("""")
                            __w.Write(selwrk)
                            __w.Write(">" & vbCrLf)
                            __w.Write(odwrk(1))
                            __w.Write(vbCrLf & "</option>" & vbCrLf)
                        Next
                    End If
                    __w.Write(vbCrLf & "</select>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</span>")
                __w.Write(Company_AboutDictionary.AboutID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' LanguageID is rendered like the AboutID dropdown but has no locked hidden-input
            ' form. Its caption is followed by the required-field marker, which matches its check
            ' in ValidateForm.
            If Company_AboutDictionary.LanguageID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_LanguageID""")
                __w.Write(Company_AboutDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Company_AboutDictionary.LanguageID.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Company_AboutDictionary.LanguageID.CellAttributes)
                __w.Write("><span id=""el_LanguageID"">" & vbCrLf & "<select id=""x_LanguageID"" name=""x_LanguageID""")
                __w.Write(Company_AboutDictionary.LanguageID.EditAttributes)
                __w.Write(">" & vbCrLf)
                emptywrk = True
                If ew_IsArrayList(Company_AboutDictionary.LanguageID.EditValue) Then
                    alwrk = Company_AboutDictionary.LanguageID.EditValue
                    For i As Integer = 0 To alwrk.Count - 1
                        odwrk = alwrk(i)
                        If ew_SameStr(odwrk(0), Company_AboutDictionary.LanguageID.CurrentValue) Then
                            selwrk = " selected=""selected"""
                            emptywrk = False
                        Else
                            selwrk = ""
                        End If
                        __w.Write(vbCrLf & "<option value=""")
                        __w.Write(ew_HtmlEncode(odwrk(0)))
                        __w.Write("""")
                        __w.Write(selwrk)
                        __w.Write(">" & vbCrLf)
                        __w.Write(odwrk(1))
                        __w.Write(vbCrLf & "</option>" & vbCrLf)
                    Next
                End If
                __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
                __w.Write(Company_AboutDictionary.LanguageID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Company_AboutDictionary.Title.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Title""")
                __w.Write(Company_AboutDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Company_AboutDictionary.Title.FldCaption)
                ' Title also shows the required marker, matching the second check in ValidateForm.
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Company_AboutDictionary.Title.CellAttributes)
                ' maxlength 500 is enforced by the browser only. EditValue is written into the
                ' value attribute as it is.
                __w.Write("><span id=""el_Title"">" & vbCrLf & "<input type=""text"" name=""x_Title"" id=""x_Title"" size=""30"" maxlength=""500"" value=""")
                __w.Write(Company_AboutDictionary.Title.EditValue)
                __w.Write("""")
                __w.Write(Company_AboutDictionary.Title.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Company_AboutDictionary.Title.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Company_AboutDictionary.Description.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Description""")
                __w.Write(Company_AboutDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Company_AboutDictionary.Description.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Company_AboutDictionary.Description.CellAttributes)
                ' The textarea is followed by an inline script. A read-only field goes to
                ' ew_ReadOnlyTextArea, sized by the _width_multiplier and _height_multiplier
                ' globals. An editable field goes to ew_CreateEditor with the form name and the
                ' same 35 by 4 size.
                __w.Write("><span id=""el_Description"">" & vbCrLf & "<textarea name=""x_Description"" id=""x_Description"" cols=""35"" rows=""4""")
                __w.Write(Company_AboutDictionary.Description.EditAttributes)
                __w.Write(">")
                __w.Write(Company_AboutDictionary.Description.EditValue)
                __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
                If Company_AboutDictionary.Description.ReadOnly Then
                    __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x_Description', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
                Else
                    __w.Write(vbCrLf & "ew_CreateEditor(""Company_AboutDictionary_add"", ""x_Description"", 35, 4);" & vbCrLf)
                End If
                __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf & "</span>")
                __w.Write(Company_AboutDictionary.Description.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Closes the inner table, the div and the outer wrapper table before the submit
            ' button. The button caption is the AddBtn phrase passed through ew_BtnCaption.
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            __w.Write(ew_BtnCaption(Language.Phrase("AddBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' The footer comes after the form closes and before the initialization script.
            Company_AboutDictionary_add.ShowPageFooter()
            ' This script comes last, so the form markup it refers to is already in the document
            ' when CurrentForm.Init() runs.
            __w.Write(vbCrLf & "<script type=""text/javascript"">" & vbCrLf &
                "<!--" & vbCrLf &
                "CurrentForm.Init();" & vbCrLf &
                "//-->" & vbCrLf &
                "</script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As Company_AboutDictionaryadd)
            ' Code page 65001 is UTF-8 and sets the page's request and response encoding.
            __ctrl.CodePage = 65001
            ' This is a relative path, resolved against AppRelativeVirtualPath, so it names
            ' ~/Admin/masterpage.master, the same file listed in the dependencies.
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Binds the master page's Content placeholder to __BuildControlContent. The name must
            ' match a ContentPlaceHolder ID in the master page, or the page fails to load.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            ' A page with a master page may hold only Content controls and whitespace at top
            ' level, so the only other thing added here is a line break.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Order matters: base initialization first, then the control tree, which sets
            ' MasterPageFile before the page pipeline applies it, then the shared dependency list
            ' prepared in the constructor.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed constant for this page type instead of computing one.
            Return -699318734
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Passes the request to the base page pipeline unchanged. That pipeline runs the
            ' master page, which calls the Content render delegate above.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
