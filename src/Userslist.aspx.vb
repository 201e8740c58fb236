Partial Public Class Userslist
    Inherits AspNetMaker9_Travel_System_Centralized

    '
    ' Page class
    '
    Public Users_list As cUsers_list

    '
    ' Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Users_list = New cUsers_list(Me)
        CurrentPage = Users_list
        Users_list.Page_Init()
        Response.Buffer = True

        ' Write header
        ew_Header(False)

        ' Page main processing
        Users_list.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Users_list IsNot Nothing Then
            Users_list.Dispose()
        End If
    End Sub

    '
    ' Page class for Users list page
    '
    Public Class cUsers_list
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Page Load event
        Sub Page_Load()
        End Sub

        ' Page Unload event
        Sub Page_Unload()
        End Sub

        ' Message Showing event
        ' type = 'success' / 'failure' / '' (information only)
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Page Redirecting event
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' ListOptions Load event
        Sub ListOptions_Load()
        End Sub

        ' ListOptions Rendered event
        Sub ListOptions_Rendered()
        End Sub

        '
        ' Message
        '
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        '
        ' Failure Message
        '
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        '
        ' Success Message
        '
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        '
        ' Show Message
        '
        Sub ShowMessage()
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = ""
            End If
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = ""
            End If
            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = ""
            End If
        End Sub

        '
        ' Page URL
        '
        ReadOnly Property PageUrl() As String
            Get
                Dim s As String = ew_CurrentPage() & "?"
                If Users.UseTokenInUrl Then s &= "t=" & Users.TableVar & "&"
                Return s
            End Get
        End Property

        '
        ' Show Page Header
        '
        Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        '
        ' Show Page Footer
        '
        Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        '
        ' Table class (for current table and UserLevel table)
        '
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Page Class constructor
        '
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)

            ' Initialize
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "Users_list"
            m_PageObjTypeName = "cUsers_list"

            ' Initialize table object
            If (Language Is Nothing) Then
                Language = New cLanguage(Me)
            End If
            If (Users Is Nothing) Then
                Users = New cUsers(Me)
            End If

            ' Initialize other table object
            m_TableName = "Users"
            m_Table = Users
            CurrentTable = Users

            ' Initialize connection
            If (Conn Is Nothing) Then
                Conn = New cConnection
            End If

            ' Initialize list options
            ListOptions = New cListOptions
            ExportOptions = New cListOptions
        End Sub

        '
        ' Page_Init
        '
        Sub Page_Init()

            '  Security
            Security = New cAdvancedSecurity(Me)
            If Not Security.IsLoggedIn Then Security.AutoLogin()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Table permission
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            ' A user without the list right stays: the page shows no rows and the no-permission
            ' notice.
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' User ID Loading event
            Security.UserID_Loading()

            ' User ID
            If Security.IsLoggedIn Then
                Security.LoadUserID()
            End If

            ' User ID Loaded event
            Security.UserID_Loaded()

            ' Setup export options
            SetupExportOptions()

            ' Setup list options
            SetupListOptions()
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        '
        ' Page Dispose
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        '
        ' Page Terminate
        '
        Sub Page_Terminate(ByVal url As String)
            Page_Unload()

            ' Global Page Unloaded event (in userfn*.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Clean up connection
            Conn.Dispose()

            ' Clean up table objects
            Users.Dispose()
            If (ew_NotEmpty(url)) Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        Public ListOptions As cListOptions ' List options
        Public ExportOptions As cListOptions ' Export options
        Public DisplayRecs As Integer = 20
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer = 0
        Public RecCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Integer = 0
        Public KeyCount As Integer = 0
        Public Pager As cPrevNextPager
        Public SearchWhere As String = "" ' Search WHERE clause
        Public AddUrl As String = "Usersadd.aspx"
        Public Recordset As System.Data.SqlClient.SqlDataReader
        Public PageHeader As String = ""
        Public PageFooter As String = ""

        '
        ' Page main
        '
        Sub Page_Main()

            ' Export type
            Users.Export = ew_Get("export")
            Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
            If Users.Export = "excel" Then
                Response.ContentType = "application/vnd.ms-excel"
                Response.AddHeader("Content-Disposition", "attachment; filename=" & Users.TableVar & ".xls")
            ElseIf Users.Export = "word" Then
                Response.ContentType = "application/vnd.ms-word"
                Response.AddHeader("Content-Disposition", "attachment; filename=" & Users.TableVar & ".doc")
            End If

            ' Hide list options and export links when exporting
            If ew_NotEmpty(Users.Export) Then
                ListOptions.HideAllOptions()
                ExportOptions.HideAllOptions()
            End If

            ' Set up records per page
            SetUpDisplayRecs()

            ' Set up sorting order
            SetUpSortOrder()

            ' Filter all records if the user may not list them
            Dim sFilter As String = ""
            If Not Security.CanList Then sFilter = "(0=1)"
            Users.CurrentFilter = sFilter
        End Sub

        '
        ' Set up number of records displayed per page (RecPerPage=, kept in session)
        '
        Sub SetUpDisplayRecs()
            Dim sWrk As String = ew_Get("RecPerPage")
            If sWrk <> "" Then
                DisplayRecs = ew_ConvertToInt(sWrk)
                If DisplayRecs <= 0 Then DisplayRecs = 20
                Users.RecordsPerPage = DisplayRecs ' Save to Session

                ' Reset start position
                StartRec = 1
                Users.StartRecordNumber = StartRec
            ElseIf Users.RecordsPerPage > 0 Then
                DisplayRecs = Users.RecordsPerPage ' Restore from Session
            End If
        End Sub

        ' The fields shown in the list
        ReadOnly Property ListFields() As cField()
            Get
                Return New cField() {Users.FullName, Users.JobTitle, Users.Mobile, Users.Username, Users.UserLevel, Users.AgentID, Users.CompanyID, Users.UserTypeID}
            End Get
        End Property

        '
        ' Set up sort parameters (order=<field>&ordertype=, kept in session)
        '
        Sub SetUpSortOrder()
            If ew_Get("order") <> "" Then
                For Each fld As cField In ListFields
                    If fld.FldVar = ew_Get("order") Then Users.UpdateSort(fld)
                Next
                Users.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        '
        ' Set up starting record parameters (start=N or pageno=N, kept in session)
        '
        Sub SetUpStartRec()
            If DisplayRecs = 0 Then Exit Sub
            If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                StartRec = ew_ConvertToInt(ew_Get("start"))
                Users.StartRecordNumber = StartRec
            ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                StartRec = (ew_ConvertToInt(ew_Get("pageno")) - 1) * DisplayRecs + 1
                Users.StartRecordNumber = StartRec
            End If
            StartRec = Users.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                Users.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                Users.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                Users.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up export options
        '
        Sub SetupExportOptions()
            Dim item As cListOption

            ' Printer friendly
            item = ExportOptions.Add("print")
            item.Body = "<a href=""" & PageUrl & "export=print"">" & Language.Phrase("PrinterFriendly") & "</a>"

            ' Export to HTML
            item = ExportOptions.Add("html")
            item.Body = "<a href=""" & PageUrl & "export=html"">" & Language.Phrase("ExportToHtml") & "</a>"

            ' Export to Excel
            item = ExportOptions.Add("excel")
            item.Body = "<a href=""" & PageUrl & "export=excel"">" & Language.Phrase("ExportToExcel") & "</a>"

            ' Export to Word
            item = ExportOptions.Add("word")
            item.Body = "<a href=""" & PageUrl & "export=word"">" & Language.Phrase("ExportToWord") & "</a>"
        End Sub

        '
        ' Set up list options
        '
        Sub SetupListOptions()
            Dim item As cListOption

            ' "delete"
            item = ListOptions.Add("delete")
            item.Visible = Security.CanDelete
            item.OnLeft = False

            ' Call ListOptions_Load event
            ListOptions_Load()
        End Sub

        '
        ' Render list options
        '
        Sub RenderListOptions()

            ' "delete"
            If Security.CanDelete Then
                ListOptions("delete").Body = "<a class=""ewRowLink"" href=""Usersdelete.aspx?UserID=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(Users.UserID.CurrentValue)) & """>" & Language.Phrase("DeleteLink") & "</a>"
            End If
            ListOptions_Rendered()
        End Sub

        '
        ' Load Recordset
        '
        Function LoadRecordset() As System.Data.SqlClient.SqlDataReader

            ' Call Recordset Selecting event
            Dim sFilter As String = Users.CurrentFilter
            Users.Recordset_Selecting(sFilter)
            Users.CurrentFilter = sFilter

            ' Load list page sql
            Dim sSql As String = Users.ListSQL

            ' Load recordset
            TotalRecs = -1
            Try
                TotalRecs = CInt(Conn.ExecuteScalar(Users.SelectCountSQL))
            Catch
                TotalRecs = -1
            End Try
            Dim dr As System.Data.SqlClient.SqlDataReader = Conn.GetDataReader(sSql)
            If TotalRecs < 0 AndAlso dr IsNot Nothing AndAlso dr.HasRows Then
                TotalRecs = 0
                Do While dr.Read
                    TotalRecs += 1
                Loop
                dr.Close()
                dr = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            Users.Recordset_Selected(dr)
            Return dr
        End Function

        ' Load row values from recordset
        Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            If dr Is Nothing Then
                Exit Sub
            End If
            Dim dwrk As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)

            ' Call Row Selected event
            Users.Row_Selected(dwrk)
            Users.UserID.DbValue = dwrk("UserID")
            Users.FullName.DbValue = dwrk("FullName")
            Users.JobTitle.DbValue = dwrk("JobTitle")
            Users.Mobile.DbValue = dwrk("Mobile")
            Users.Username.DbValue = dwrk("Username")
            Users.Password.DbValue = dwrk("Password")
            Users.UserLevel.DbValue = dwrk("UserLevel")
            Users.AgentID.DbValue = dwrk("AgentID")
            Users.CompanyID.DbValue = dwrk("CompanyID")
            Users.UserTypeID.DbValue = dwrk("UserTypeID")
        End Sub

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()

            ' Call Row_Rendering event
            Users.Row_Rendering()

            '
            '  View  Row
            '
            If Users.RowType = 1 Then ' View row

                ' The shown fields, with their values as stored
                For Each fld As cField In ListFields
                    fld.ViewValue = fld.CurrentValue
                    fld.ViewCustomAttributes = ""
                    fld.LinkCustomAttributes = ""
                    fld.HrefValue = ""
                    fld.TooltipValue = ""
                Next
            End If

            ' Call Row Rendered event
            If Users.RowType <> 6 Then
                Users.Row_Rendered()
            End If
        End Sub
    End Class
End Class
