' Renders the Users list page. The page class builds on Global.Userslist. The first instance loads
' a string resource and a list of file dependencies once, and every request builds a control tree
' whose only content template draws itself through __RenderContent. That method drives Users_list
' and Users in a fixed order: load the recordset, settle StartRec and DisplayRecs, write the title
' and messages, then an upper pager panel, a sortable header row and one table row per record in
' the current page window. It then closes the recordset and writes a lower pager panel. A
' non-empty Users.Export drops the pagers, links and scripts, and ExportAll widens the window from
' one page to every record.
Imports System.Web
Imports System.Web.UI
Imports AspNetMaker9_Travel_System_Centralized

Namespace ASP
    ''' <summary>
    ''' Everything in this class runs per instance except the three shared fields. The first
    ''' constructed instance fills them, and every later instance reads them.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class Userslist
        Inherits Global.Userslist

        ''' <summary>
        ''' Set to True only after the first constructor has filled __stringResource and
        ''' __fileDependencies, so later instances skip re-reading the resource and re-wrapping the
        ''' dependency paths.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the string resource read once by the first instance. FrameworkInitialize points
        ''' each instance at it, so the WriteUTF8ResourceString calls in __RenderContent can copy
        ''' slices of it by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the six dependency paths built in the constructor. FrameworkInitialize
        ''' attaches it to every instance.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Assigned on every instance. Only the resource and dependency setup below is limited
            ' to the first instance.
            Me.AppRelativeVirtualPath = "~/Admin/Userslist.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' A VB array bound of 5 gives six slots, indices 0 to 5, one per path below.
                ' Adding or removing a path means changing the bound and the indices together.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/Userslist.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/Userslist.aspx.vb"
                ' Wrapped once here and then shared, so every instance carries the same dependency
                ' set without rebuilding it.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' HttpServerUtility.ScriptTimeout is measured in seconds. It is set again on every
            ' construction and applies to the request this page object serves.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the entire content area straight to __w; parameterContainer is not read. The
        ''' order of steps matters: the recordset and paging values must be settled before the first
        ''' pager is built, the reader must be skipped forward before rows are written, and it is
        ''' closed before the lower pager, which needs only counts.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf)
            ' The client-side script block is written only when not exporting. Two slices of the
            ' shared string resource surround the ValidateRequired statement. Each slice is taken
            ' by offset and length, so any change to the resource text must be matched by these
            ' numbers.
            If ew_Empty(Users.Export) Then
                Me.WriteUTF8ResourceString(__w, 1005, 502, True)
                __w.Write(vbCrLf & "Users_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
                Me.WriteUTF8ResourceString(__w, 1507, 414, True)
            End If
            ' Loads the recordset first. Everything below treats it as a forward-only reader,
            ' advancing it with Read, and reads TotalRecs after this call.
            Users_list.Recordset = Users_list.LoadRecordset()
            ' Starts from record 1 as the default. SetUpStartRec may then move it to the requested
            ' page.
            Users_list.StartRec = 1
            ' A non-positive page size means show everything. For example, DisplayRecs 0 with
            ' TotalRecs 45 becomes 45, so the window below spans all 45 records on one page.
            If Users_list.DisplayRecs <= 0 Then Users_list.DisplayRecs = Users_list.TotalRecs
            ' SetUpStartRec is skipped only when ExportAll is set and Export is non-empty. That is
            ' the same test that later sets StopRec to TotalRecs, so a full export keeps StartRec
            ' at 1 and begins at the first record.
            If Not Users.ExportAll OrElse Not ew_NotEmpty(Users.Export) Then Users_list.SetUpStartRec()
            ' Title line: the TblTypeTABLE phrase followed by the table caption, with the export
            ' options rendered on the same line.
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(Users.TableCaption)
            __w.Write(vbCrLf & "&nbsp;&nbsp;")
            Users_list.ExportOptions.Render("body")
            __w.Write(vbCrLf & "</p>" & vbCrLf)
            ' Page header and any pending message come after the title and before the grid table
            ' opened next.
            Users_list.ShowPageHeader()
            Users_list.ShowMessage()
            __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
            ' The upper panel, with pager and Add link, exists only in normal view. Export output
            ' goes straight from the title to the data table.
            If ew_Empty(Users.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
                ' No pager form is written while the grid is in gridadd or gridedit mode, so
                ' paging cannot be triggered mid-edit from this panel.
                If Users.CurrentAction <> "gridadd" AndAlso Users.CurrentAction <> "gridedit" Then
                    ' The form has no method or action, so a browser submits it with GET to the
                    ' current URL. The submission carries pageno, RecPerPage and the hidden
                    ' t=Users field.
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    ' Created lazily from StartRec, DisplayRecs and TotalRecs, so those three must
                    ' be final by this point. The lower panel reuses this same object instead of
                    ' building a second one.
                    If Users_list.Pager Is Nothing Then Users_list.Pager = New cPrevNextPager(Users_list.StartRec, Users_list.DisplayRecs, Users_list.TotalRecs)
                    ' With at least one record the full navigation bar is written. Otherwise a
                    ' single message explains the empty grid.
                    If Users_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        ' Each of the four buttons is a link when enabled and a disabled image
                        ' otherwise. The href is PageUrl with "start=" appended directly, so
                        ' PageUrl must already end in a query separator. Start is the record
                        ' number the target page begins at.
                        If Users_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Users_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Users_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        ' Previous button: same link-or-disabled-image pattern, pointing at the
                        ' start record of the preceding page.
                        If Users_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Users_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Users_list.Pager.PrevButton.Start)
                            __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        ' The current page number goes in an editable text box named pageno.
                        ' Typing a number and submitting the pager form sends it back as a page
                        ' request.
                        __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                        __w.Write("pageno")
                        __w.Write(""" id=""")
                        __w.Write("pageno")
                        __w.Write(""" value=""")
                        __w.Write(Users_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        ' Next button: same pattern, pointing at the start record of the following
                        ' page.
                        If Users_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Users_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Users_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        ' Last button: same pattern, pointing at the start record of the final
                        ' page.
                        If Users_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Users_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Users_list.Pager.LastButton.Start)
                            __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        ' Writes "Of PageCount" after the box, then a record range. For example,
                        ' page 2 of 45 records at 20 per page reads Record 21 To 40 Of 45, and
                        ' page 3 reads Record 41 To 45 Of 45.
                        __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(Users_list.Pager.PageCount)
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        __w.Write(Users_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(Users_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(Users_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        ' Empty-grid message. Without list permission it is NoPermission. With
                        ' permission, it is EnterSearchCriteria when SearchWhere is exactly the
                        ' string "0=101", and NoRecord for any other SearchWhere.
                        If Security.CanList Then
                            If Users_list.SearchWhere = "0=101" Then
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("EnterSearchCriteria"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoRecord"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoPermission"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    End If
                    __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    ' The page-size selector appears only when there are records. Its onchange
                    ' submits the pager form immediately, sending RecPerPage with the hidden
                    ' t=Users.
                    If Users_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""Users"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        ' Marks the option equal to DisplayRecs. When DisplayRecs is none of 20,
                        ' 50 or 100, for example after a non-positive size was replaced by
                        ' TotalRecs, no option is marked and the browser shows the first, 20.
                        If Users_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If Users_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If Users_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                        __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                ' The Add link is written only when Security.CanAdd is true and points to
                ' Users_list.AddUrl.
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(Users_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
            ' The grid sits inside a posted form named fUserslist. Its hidden t=Users field
            ' carries the same table marker as the pager form. This form and its closing div are
            ' written even when there are no records.
            __w.Write(vbCrLf & "<form name=""fUserslist"" id=""fUserslist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""Users"" />" & vbCrLf & "<div id=""gmp_Users"" class=""ewGridMiddlePanel"">" & vbCrLf)
            ' The data table is written only when TotalRecs is positive. With no records the
            ' middle panel stays an empty div, and the upper panel's message explains why.
            If Users_list.TotalRecs > 0 Then
                __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
                ' Custom inner HTML from Users is written raw, just before the header, so it lands
                ' directly inside the table element.
                __w.Write(Users.TableCustomInnerHtml)
                __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
                ' RenderListOptions runs before the header so ListOptions is ready. The header
                ' then writes left options, field captions and right options, and each body row
                ' repeats the same left, fields, right order so columns line up.
                Users_list.RenderListOptions()
                Users_list.ListOptions.Render("header", "left")
                ' Header cell pattern used for every field: a field that is not Visible gets no
                ' cell, and its body cell uses the same test, so header and body column counts
                ' match. An empty SortUrl gives a plain caption. Otherwise a clickable div calls
                ' ew_Sort with that URL, and the arrow follows Sort: "ASC" up, "DESC" down, any
                ' other value none.
                If Users.FullName.Visible Then
                    If Users.SortUrl(Users.FullName) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Users.FullName.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Users.SortUrl(Users.FullName))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Users.FullName.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Users.FullName.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Users.FullName.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' JobTitle header. Its Visible test must stay identical to the JobTitle body
                ' cell's, or the columns shift by one.
                If Users.JobTitle.Visible Then
                    If Users.SortUrl(Users.JobTitle) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Users.JobTitle.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Users.SortUrl(Users.JobTitle))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Users.JobTitle.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Users.JobTitle.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Users.JobTitle.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If Users.Mobile.Visible Then
                    If Users.SortUrl(Users.Mobile) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Users.Mobile.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Users.SortUrl(Users.Mobile))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Users.Mobile.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Users.Mobile.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Users.Mobile.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Username header, same sortable-caption pattern. Reordering these header blocks
                ' requires the same reordering in the row loop.
                If Users.Username.Visible Then
                    If Users.SortUrl(Users.Username) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Users.Username.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Users.SortUrl(Users.Username))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Users.Username.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Users.Username.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Users.Username.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If Users.UserLevel.Visible Then
                    If Users.SortUrl(Users.UserLevel) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Users.UserLevel.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Users.SortUrl(Users.UserLevel))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Users.UserLevel.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Users.UserLevel.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Users.UserLevel.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' AgentID header, same pattern and the same Visible pairing with its body cell.
                If Users.AgentID.Visible Then
                    If Users.SortUrl(Users.AgentID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Users.AgentID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Users.SortUrl(Users.AgentID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Users.AgentID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Users.AgentID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Users.AgentID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If Users.CompanyID.Visible Then
                    If Users.SortUrl(Users.CompanyID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Users.CompanyID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Users.SortUrl(Users.CompanyID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Users.CompanyID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Users.CompanyID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Users.CompanyID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' UserTypeID is the last field column, and the right-side list options follow it.
                If Users.UserTypeID.Visible Then
                    If Users.SortUrl(Users.UserTypeID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Users.UserTypeID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Users.SortUrl(Users.UserTypeID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Users.UserTypeID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Users.UserTypeID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Users.UserTypeID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' The right-side options close the header row, mirroring the body rows.
                Users_list.ListOptions.Render("header", "right")
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
                ' StopRec is the last record number to write. A full export takes TotalRecs.
                ' Otherwise it is StartRec + DisplayRecs - 1, capped at TotalRecs. For example,
                ' StartRec 21 and DisplayRecs 20 give 40 when TotalRecs is 45, but 35 when
                ' TotalRecs is 35.
                If Users.ExportAll AndAlso ew_NotEmpty(Users.Export) Then
                    Users_list.StopRec = Users_list.TotalRecs
                Else
                    If Users_list.TotalRecs > Users_list.StartRec + Users_list.DisplayRecs - 1 Then
                        Users_list.StopRec = Users_list.StartRec + Users_list.DisplayRecs - 1
                    Else
                        Users_list.StopRec = Users_list.TotalRecs
                    End If
                End If
                ' Becomes True the first time Read reports no row. The loop then stops reading but
                ' keeps counting, so it still ends at StopRec.
                Dim isEof As Boolean
                ' The reader only moves forward, so reaching StartRec means reading and discarding
                ' StartRec - 1 rows, adding one to RecCnt per successful read. For example,
                ' StartRec 21 discards 20 rows and leaves the reader before record 21. If fewer
                ' rows exist, RecCnt simply stops short.
                If Users_list.Recordset IsNot Nothing AndAlso Users_list.Recordset.HasRows Then
                    For i As Integer = 1 To Users_list.StartRec - 1
                        If Users_list.Recordset.Read() Then
                            Users_list.RecCnt += 1
                        End If
                    Next
                ElseIf Not Users.AllowAddDeleteRow AndAlso Users_list.StopRec = 0 Then
                    Users_list.StopRec = Users.GridAddRowCount
                End If
                ' Before any data row, Users is switched to row type 6 with fresh attributes and
                ' rendered once. Each data row below switches it to row type 1.
                Users.RowType = 6
                Users.ResetAttrs()
                Users_list.RenderRow()
                ' RowCnt counts only rows actually written on this page, starting from 1. It feeds
                ' the anchor names in the first column.
                Users_list.RowCnt = 0
                isEof = False
                ' Every pass adds one to RecCnt whether or not a row was read, so the loop runs
                ' exactly StopRec minus the starting RecCnt times. For example, RecCnt 20 and
                ' StopRec 40 give 20 passes with RecCnt 21 to 40. All of them reach StartRec 21,
                ' so 20 rows are written.
                Do While Users_list.RecCnt < Users_list.StopRec
                    ' Reads one row per pass, except in gridadd and after the first failed Read,
                    ' so the reader is never advanced past its end.
                    If Users.CurrentAction <> "gridadd" AndAlso Not isEof Then
                        isEof = Not Users_list.Recordset.Read()
                    End If
                    Users_list.RecCnt += 1
                    ' Rows numbered below StartRec are counted but not written. This covers passes
                    ' that start before StartRec because the skip loop ran out of rows.
                    If Users_list.RecCnt >= Users_list.StartRec Then
                        Users_list.RowCnt += 1
                        ' KeyCount is taken from RowIndex through ew_ConvertToInt before the row
                        ' renders.
                        Users_list.KeyCount = ew_ConvertToInt(Users_list.RowIndex)
                        ' Attributes and CssClass are cleared for each row, so styling set for the
                        ' previous row cannot carry over.
                        Users.ResetAttrs()
                        Users.CssClass = ""
                        ' Only outside gridadd are values loaded, and they come from the reader's
                        ' current row. In gridadd the row is written without reader values.
                        If Users.CurrentAction = "gridadd" Then
                        Else
                            Users_list.LoadRowValues(Users_list.Recordset)
                        End If
                        Users.RowType = 1
                        ' The row type and mouse handlers are set before RenderRow and
                        ' RenderListOptions, so both see this data row's state. RowAttributes then
                        ' writes the handlers into the tr tag.
                        ew_SetAttr(Users.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                        Users_list.RenderRow()
                        Users_list.RenderListOptions()
                        __w.Write(vbCrLf & vbTab & "<tr")
                        __w.Write(Users.RowAttributes)
                        __w.Write(">" & vbCrLf)
                        Users_list.ListOptions.Render("body", "left")
                        ' Each data cell writes CellAttributes on the td, ViewAttributes on the
                        ' inner div and ListViewValue inside it, all exactly as returned. Any
                        ' escaping must already be done in those values.
                        If Users.FullName.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Users.FullName.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Users.FullName.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Users.FullName.ListViewValue)
                            ' The FullName cell also carries an anchor named PageObjName & "_row_"
                            ' & RowCnt; for example, the third row written gets the suffix
                            ' "_row_3". Only this column has it, so hiding FullName removes the
                            ' row anchors.
                            __w.Write("</div>" & vbCrLf & "<a name=""")
                            __w.Write(Users_list.PageObjName & "_row_" & Users_list.RowCnt)
                            __w.Write(""" id=""")
                            __w.Write(Users_list.PageObjName & "_row_" & Users_list.RowCnt)
                            __w.Write("""></a></td>" & vbCrLf & vbTab)
                        End If
                        ' JobTitle body cell, gated by the same Visible flag as its header.
                        If Users.JobTitle.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Users.JobTitle.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Users.JobTitle.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Users.JobTitle.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If Users.Mobile.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Users.Mobile.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Users.Mobile.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Users.Mobile.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If Users.Username.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Users.Username.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Users.Username.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Users.Username.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' UserLevel body cell. Fields are written in the same order as the header
                        ' captions.
                        If Users.UserLevel.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Users.UserLevel.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Users.UserLevel.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Users.UserLevel.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If Users.AgentID.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Users.AgentID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Users.AgentID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Users.AgentID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If Users.CompanyID.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Users.CompanyID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Users.CompanyID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Users.CompanyID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If Users.UserTypeID.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Users.UserTypeID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Users.UserTypeID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Users.UserTypeID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' The right-side options close each row, matching the header's right-side
                        ' cell.
                        Users_list.ListOptions.Render("body", "right")
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                    End If
                Loop
                __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
            End If
            ' The middle panel and posted form are closed in every case, with or without a data
            ' table.
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
            ' The recordset is closed and disposed once all rows are written. Nothing after this
            ' point reads it; the lower panel uses only the pager and the counts.
            If Users_list.Recordset IsNot Nothing Then
                Users_list.Recordset.Close()
                Users_list.Recordset.Dispose()
            End If
            ' The lower panel needs records and normal view. The upper panel also runs when the
            ' grid is empty, to show the empty-state message.
            If Users_list.TotalRecs > 0 Then
                If ew_Empty(Users.Export) Then
                    __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                    If Users.CurrentAction <> "gridadd" AndAlso Users.CurrentAction <> "gridedit" Then
                        __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                        ' Normally the upper panel already built the pager. It is created here
                        ' only if that did not happen, from the same three values.
                        If Users_list.Pager Is Nothing Then Users_list.Pager = New cPrevNextPager(Users_list.StartRec, Users_list.DisplayRecs, Users_list.TotalRecs)
                        ' Same navigation markup as the upper panel. Changes to either copy should
                        ' be made to both so the two bars stay identical.
                        If Users_list.Pager.RecordCount > 0 Then
                            __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Page"))
                            __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                            If Users_list.Pager.FirstButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(Users_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(Users_list.Pager.FirstButton.Start)
                                __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                            If Users_list.Pager.PrevButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(Users_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(Users_list.Pager.PrevButton.Start)
                                __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                            __w.Write("pageno")
                            __w.Write(""" id=""")
                            __w.Write("pageno")
                            __w.Write(""" value=""")
                            __w.Write(Users_list.Pager.CurrentPage)
                            __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                            If Users_list.Pager.NextButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(Users_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(Users_list.Pager.NextButton.Start)
                                __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                            If Users_list.Pager.LastButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(Users_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(Users_list.Pager.LastButton.Start)
                                __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(Users_list.Pager.PageCount)
                            __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Record"))
                            __w.Write("&nbsp;")
                            __w.Write(Users_list.Pager.FromIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("To"))
                            __w.Write("&nbsp;")
                            __w.Write(Users_list.Pager.ToIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(Users_list.Pager.RecordCount)
                            __w.Write("</span>" & vbCrLf)
                        Else
                            ' Same three-way message choice as above. With the panel gated on
                            ' TotalRecs, it appears here only if the pager's RecordCount disagrees
                            ' with TotalRecs.
                            If Security.CanList Then
                                If Users_list.SearchWhere = "0=101" Then
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("EnterSearchCriteria"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                Else
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("NoRecord"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                End If
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoPermission"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        End If
                        __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        ' Same page-size selector. Choosing a size submits this form, which reuses
                        ' the ewpagerform name and id of the upper one.
                        If Users_list.TotalRecs > 0 Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                            __w.Write(Language.Phrase("RecordsPerPage"))
                            __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""Users"" />" & vbCrLf & "<select name=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" id=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                            If Users_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                            __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                            If Users_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                            __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                            If Users_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                            __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        End If
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                    ' The Add link is repeated under the grid, with the same permission check.
                    If Security.CanAdd Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                        __w.Write(Users_list.AddUrl)
                        __w.Write(""">")
                        __w.Write(Language.Phrase("AddLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
                End If
            End If
            ' Closes the outer grid table opened before the upper panel.
            __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
            ' The page footer comes after the grid and before the startup script.
            Users_list.ShowPageFooter()
            ' The startup script block is written only when not exporting; it holds nothing but
            ' comments.
            If ew_Empty(Users.Export) Then __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As Userslist)
            ' Code page 65001 is UTF-8. The master page file is set before the Content template is
            ' registered, so the template has its place in the master layout.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Registers the "Content" template, whose builder installs the render delegate. The
            ' name must match the content placeholder in masterpage.master.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            ' Adds a single line-break literal as the page's own parsed child, outside the content
            ' template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 21504503
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
