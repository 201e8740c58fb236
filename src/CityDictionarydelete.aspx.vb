' Shows and carries out the deletion of CityDictionary records chosen by key in the request.
' Page_Load creates the inner page object and makes it the current page, then runs Page_Init for
' login, table permission and delete-right checks, writes the header and runs Page_Main. Page_Main
' turns the request keys into a filter and reads the posted action; only "D" calls DeleteRows.
' DeleteRows copies the matching rows, runs the Row_Deleting hook on each inside a transaction,
' deletes them, and either commits or rolls back. Messages are kept in the session, so they
' survive the redirect and are cleared once ShowMessage writes them. Page_Unload disposes the
' inner object, which releases the connection and table objects through Page_Terminate.
Partial Public Class CityDictionarydelete
    Inherits AspNetMaker9_Travel_System_Centralized

    '
    ' Page class
    '
    Public CityDictionary_delete As cCityDictionary_delete

    '
    ' Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The inner object has to exist and be the current page before Page_Init, because its
        ' constructor creates the language, table and connection objects that the later steps use.
        CityDictionary_delete = New cCityDictionary_delete(Me)
        CurrentPage = CityDictionary_delete
        ' Page_Init can redirect to the login or list page before any output is written.
        CityDictionary_delete.Page_Init()
        ' Buffering lets Page_Terminate clear the header already written and redirect afterwards.
        Response.Buffer = True

        ' Write header
        ew_Header(False)

        ' Page main processing
        CityDictionary_delete.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The inner object is created only in Page_Load, so it can still be Nothing here;
        ' disposing it calls Page_Terminate with an empty URL, which cleans up without
        ' redirecting.
        If CityDictionary_delete IsNot Nothing Then
            CityDictionary_delete.Dispose()
        End If
    End Sub

    '
    ' Page class for CityDictionary delete page
    '
    Public Class cCityDictionary_delete
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Ajax
        Private RsWrk As ArrayList
        ''' <summary>
        ''' Working fields reused by each lookup query in RenderRow; every lookup overwrites them,
        ''' so their values matter only right after the lookup that set them.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk As String()
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary
        Private armultiwrk As String()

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

        '
        ' Message
        '
        Public Property Message() As String
            Get
                ' Messages are stored under per-application session keys so they survive the
                ' redirect after a successful delete.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter appends rather than replaces: it reads the stored text, passes it to
                ' ew_AddMessage with v, and stores the result, so two messages in one request are
                ' both kept.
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
                ' Same read, combine and store pattern as Message, under the failure key;
                ' DeleteRows sets it on each failure path that sets a message.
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
                ' Same pattern under the success key; Page_Main sets it just before redirecting to
                ' the return URL.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        '
        ' Show Message
        '
        Sub ShowMessage()
            ' Each message first goes through Message_Showing, which can change or blank it by
            ' reference. An empty result is neither written nor cleared, and a written one is
            ' reset in the session so it shows only once. The output order is information, then
            ' success, then failure.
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
                ' The page name always ends in "?" so callers can append parameters. When URL
                ' tokens are on, "t=" plus TableVar and a trailing "&" are added; for a TableVar v
                ' this gives "page.aspx?t=v&".
                Dim s As String = ew_CurrentPage() & "?"
                If CityDictionary.UseTokenInUrl Then s &= "t=" & CityDictionary.TableVar & "&"
                Return s
            End Get
        End Property

        '
        ' Show Page Header
        '
        Sub ShowPageHeader()
            ' PageHeader starts empty, so text appears only if Page_DataRendering supplies it.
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
            ' The footer follows the same rule, with Page_DataRendered supplying the text.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        '
        ' Validate page request
        '
        Function IsPageRequest() As Boolean
            ' Without URL tokens every request counts as meant for this page. With them, a posted
            ' "t" is compared first, and a non-empty query-string "t" overrides that result. With
            ' neither present, the answer stays False.
            If CityDictionary.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If ObjForm IsNot Nothing Then
                    bPageRequest = (CityDictionary.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then bPageRequest = (CityDictionary.TableVar = ew_Get("t"))
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Gives the hosting page typed as this page's class.
        ''' </summary>
        Public ReadOnly Property AspNetPage() As CityDictionarydelete
            Get
                Return m_ParentPage
            End Get
        End Property

        '
        ' Table class (for current table)
        '
        Public Property CityDictionary() As cCityDictionary
            Get
                ' The table object lives on the parent page, so this class and anything reading
                ' ParentPage.CityDictionary share one instance.
                Return ParentPage.CityDictionary
            End Get
            Set(ByVal v As cCityDictionary)
                ParentPage.CityDictionary = v
            End Set
        End Property

        '
        ' Table class (for UserLevel table)
        '
        Public Property Users() As cUsers
            Get
                ' Users is shared the same way; the constructor creates it when absent and
                ' Page_Terminate disposes it.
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
            m_PageID = "delete"
            m_PageObjName = "CityDictionary_delete"
            m_PageObjTypeName = "cCityDictionary_delete"

            ' Initialize table object
            If (Language Is Nothing) Then
                Language = New cLanguage(Me)
            End If
            ' Each shared object is created only when absent, so one already set for this request
            ' is reused rather than replaced.
            If (CityDictionary Is Nothing) Then
                CityDictionary = New cCityDictionary(Me)
            End If
            If (Users Is Nothing) Then
                Users = New cUsers(Me)
            End If

            ' Initialize other table object
            m_TableName = "CityDictionary"
            ' The table is registered both as this page's table and as the request's CurrentTable.
            m_Table = CityDictionary
            CurrentTable = CityDictionary

            ' Initialize connection
            If (Conn Is Nothing) Then
                ' The connection is created only when none exists; Page_Terminate disposes it.
                Conn = New cConnection
            End If
        End Sub

        '
        ' Page_Init
        '
        Sub Page_Init()

            '  Security
            Security = New cAdvancedSecurity(Me)
            ' Auto-login is tried only for a user who is not logged in. If it also fails, the
            ' requested URL is saved and Page_Terminate sends the user to the login page.
            ' Response.Redirect ends the request, so the steps below run only for a logged-in
            ' user.
            If Not Security.IsLoggedIn Then Security.AutoLogin()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Table permission
            Security.TablePermission_Loading()
            ' The permissions for this table load between the two table-permission hooks, and
            ' login is checked again after they have run.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A user without delete rights returns to the list page, with the current URL saved
            ' first.
            If Not Security.CanDelete Then
                Security.SaveLastUrl()
                Page_Terminate("CityDictionarylist.aspx")
            End If

            ' User ID Loading event
            Security.UserID_Loading()

            ' User ID
            If Security.IsLoggedIn Then
                ' The user ID loads only for a logged-in user, between its two hooks.
                Security.LoadUserID()
            End If

            ' User ID Loaded event
            Security.UserID_Loaded()
            ' The global loading hook runs before this page's own Page_Load hook.
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        '
        ' Page Dispose
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposal and redirection share one path; the empty URL means clean up without
            ' redirecting.
            Page_Terminate("")
        End Sub


        '
        ' Page Terminate
        '
        Sub Page_Terminate(ByVal url As String)
            ' The steps run in order: the page hook, the global hook, then Page_Redirecting, which
            ' can rewrite url by reference. After those come the disposal of the connection and
            ' table objects, and only then the redirect. So the hook decides the final target, and
            ' the redirect happens after the objects are released.
            Page_Unload()

            ' Global Page Unloaded event (in userfn*.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Clean up connection
            Conn.Dispose()

            ' Clean up table objects
            CityDictionary.Dispose()
            Users.Dispose()
            ' Clearing the buffered response discards any header already written, so the redirect
            ' is sent without it.
            If (ew_NotEmpty(url)) Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        ''' <summary>
        ''' RecKeys holds the key values read from the request. TotalRecs is set by LoadRecordset,
        ''' with -1 meaning the count is unknown.
        ''' </summary>
        Public RecKeys As ArrayList
        Public Recordset As System.Data.SqlClient.SqlDataReader
        Public TotalRecs As Integer
        Public RecCnt As Integer
        ''' <summary>
        ''' The header and footer text stay empty unless the rendering hooks fill them.
        ''' </summary>
        Public PageHeader As String = ""
        Public PageFooter As String = ""

        '
        ' Page Main
        '
        Sub Page_Main()

            ' Load key parameters
            RecKeys = CityDictionary.GetRecordKeys() ' Load record keys
            Dim sFilter As String = CityDictionary.GetKeyFilter()
            ' An empty key filter means no usable key came with the request. The user is sent back
            ' to the list instead of a query running without a WHERE clause.
            If ew_Empty(sFilter) Then
                Page_Terminate("CityDictionarylist.aspx") ' Prevent SQL injection, return to list
            End If

            ' Set up filter (SQL WHERE clause)
            CityDictionary.CurrentFilter = sFilter

            ' Get action
            If ew_Post("a_delete") <> "" Then
                ' Any non-empty posted a_delete value becomes the action, but only "D" deletes; a
                ' plain visit gets "I" and only shows the records.
                CityDictionary.CurrentAction = ew_Post("a_delete") ' Delete rows
            Else
                CityDictionary.CurrentAction = "I" ' Display record
            End If

            ' Delete rows
            Select Case CityDictionary.CurrentAction
                Case "D" ' Delete
                    CityDictionary.SendEmail = True ' Send email on delete success
                    ' On success the message is stored in the session and the user goes back to
                    ' ReturnUrl. On failure DeleteRows has already set FailureMessage, and the
                    ' page stays to show it.
                    If DeleteRows() Then ' delete rows
                        SuccessMessage = Language.Phrase("DeleteSuccess") ' Set up success message
                        Page_Terminate(CityDictionary.ReturnUrl) ' Return to caller
                    End If
            End Select
        End Sub

        '
        ' Load Recordset
        '
        Function LoadRecordset() As System.Data.SqlClient.SqlDataReader
            ' Call Recordset Selecting event
            Dim sFilter As String = CityDictionary.CurrentFilter
            ' Recordset_Selecting can rewrite the filter by reference; writing it back makes
            ' ListSQL and SelectCountSQL use the changed filter.
            CityDictionary.Recordset_Selecting(sFilter)
            CityDictionary.CurrentFilter = sFilter

            ' Load list page sql
            Dim sSql As String = CityDictionary.ListSQL

            ' Load recordset
            TotalRecs = -1
            Try
                Dim sSqlCnt As String = CityDictionary.SelectCountSQL
                ' If the count query throws, TotalRecs stays -1 and the fallback below counts the
                ' rows itself.
                TotalRecs = CInt(Conn.ExecuteScalar(sSqlCnt))
            Catch
                TotalRecs = -1
            End Try
            Dim dr As System.Data.SqlClient.SqlDataReader = Conn.GetDataReader(sSql)
            ' If the count failed but rows exist, the reader is read to the end to count them. A
            ' forward-only reader cannot rewind, so a fresh one is opened for the caller. For
            ' example, a failed count with 3 rows gives TotalRecs 3 and a new reader; with no rows
            ' it stays -1.
            If TotalRecs < 0 AndAlso dr IsNot Nothing AndAlso dr.HasRows Then
                TotalRecs = 0
                Do While dr.Read
                    TotalRecs += 1
                Loop
                dr.Close()
                dr = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            CityDictionary.Recordset_Selected(dr)
            ' The caller receives an open reader and is responsible for closing it.
            Return dr
        End Function

        ' Load row based on key values
        Function LoadRow() As Boolean
            Dim sFilter As String = CityDictionary.KeyFilter

            ' Call Row Selecting event
            CityDictionary.Row_Selecting(sFilter)

            ' Load SQL based on filter
            CityDictionary.CurrentFilter = sFilter
            ' Row_Selecting may have changed the filter, and the SQL is built from the value
            ' stored back into CurrentFilter.
            Dim sSql As String = CityDictionary.SQL
            Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
            Try
                ' Only the first matching row is loaded. No row, or any exception, gives False,
                ' and the Finally block closes the temporary reader on every path.
                dr = Conn.GetTempDataReader(sSql)
                If Not dr.Read() Then Return False
                LoadRowValues(dr)
                Return True
            Catch
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values from recordset
        Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' A Nothing reader leaves the field values unchanged.
            If dr Is Nothing Then
                Exit Sub
            End If
            ' The row is copied into a dictionary before Row_Selected, and the fields are read
            ' from that dictionary afterwards, so entries the hook changes are the values the
            ' fields receive.
            Dim dwrk As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)

            ' Call Row Selected event
            CityDictionary.Row_Selected(dwrk)
            CityDictionary.DictionaryID.DbValue = dwrk("DictionaryID")
            CityDictionary.CityID.DbValue = dwrk("CityID")
            CityDictionary.LanguageID.DbValue = dwrk("LanguageID")
            ' The database column "Name" maps to the field zName.
            CityDictionary.zName.DbValue = dwrk("Name")
            CityDictionary.Summary.DbValue = dwrk("Summary")
            CityDictionary.Details.DbValue = dwrk("Details")
            CityDictionary.UserID_Add.DbValue = dwrk("UserID_Add")
            CityDictionary.Date_Add.DbValue = dwrk("Date_Add")
            CityDictionary.UserID_Edit.DbValue = dwrk("UserID_Edit")
            CityDictionary.Date_Edit.DbValue = dwrk("Date_Edit")
        End Sub

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()

            ' Call Row_Rendering event
            CityDictionary.Row_Rendering()

            '
            '  View  Row
            '
            If CityDictionary.RowType = 1 Then ' View row

                ' DictionaryID
                CityDictionary.DictionaryID.ViewValue = CityDictionary.DictionaryID.CurrentValue
                CityDictionary.DictionaryID.ViewCustomAttributes = ""

                ' CityID
                CityDictionary.CityID.ViewValue = CityDictionary.CityID.CurrentValue
                CityDictionary.CityID.ViewCustomAttributes = ""

                ' LanguageID
                If ew_NotEmpty(CityDictionary.LanguageID.CurrentValue) Then
                    ' LanguageID is shown as its LanguageName. The value goes through ew_AdjustSql
                    ' and is inserted without quotes, so for an ID of 2 the query becomes "SELECT
                    ' [LanguageName] FROM [dbo].[Language] WHERE ([LanguageID] = 2) ORDER BY
                    ' [LanguageName] Asc". Only the first row is read; with no match the raw ID is
                    ' shown, and an empty ID shows DBNull.
                    sFilterWrk = "[LanguageID] = " & ew_AdjustSql(CityDictionary.LanguageID.CurrentValue) & ""
                    sSqlWrk = "SELECT [LanguageName] FROM [dbo].[Language]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    sSqlWrk &= " ORDER BY [LanguageName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        CityDictionary.LanguageID.ViewValue = drWrk("LanguageName")
                    Else
                        CityDictionary.LanguageID.ViewValue = CityDictionary.LanguageID.CurrentValue
                    End If
                    ' The temporary reader must be closed before the next lookup opens another
                    ' one.
                    Conn.CloseTempDataReader()
                Else
                    CityDictionary.LanguageID.ViewValue = System.DBNull.Value
                End If
                CityDictionary.LanguageID.ViewCustomAttributes = ""

                ' Name
                CityDictionary.zName.ViewValue = CityDictionary.zName.CurrentValue
                CityDictionary.zName.ViewCustomAttributes = ""

                ' Summary
                CityDictionary.Summary.ViewValue = CityDictionary.Summary.CurrentValue
                CityDictionary.Summary.ViewCustomAttributes = ""

                ' Details
                CityDictionary.Details.ViewValue = CityDictionary.Details.CurrentValue
                CityDictionary.Details.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(CityDictionary.UserID_Add.CurrentValue) Then
                    ' The adding user's ID is shown as the FullName from Users, using the same
                    ' first-row rule and the same raw-ID fallback, but with no ORDER BY.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(CityDictionary.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        CityDictionary.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        CityDictionary.UserID_Add.ViewValue = CityDictionary.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CityDictionary.UserID_Add.ViewValue = System.DBNull.Value
                End If
                CityDictionary.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                CityDictionary.Date_Add.ViewValue = CityDictionary.Date_Add.CurrentValue
                ' The stored date is copied first, then formatted by ew_FormatDateTime with the
                ' same format code used for Date_Edit.
                CityDictionary.Date_Add.ViewValue = ew_FormatDateTime(CityDictionary.Date_Add.ViewValue, 11)
                CityDictionary.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(CityDictionary.UserID_Edit.CurrentValue) Then
                    ' The editing user is looked up exactly like UserID_Add, and the same
                    ' fallbacks apply.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(CityDictionary.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        CityDictionary.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        CityDictionary.UserID_Edit.ViewValue = CityDictionary.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CityDictionary.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                CityDictionary.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                CityDictionary.Date_Edit.ViewValue = CityDictionary.Date_Edit.CurrentValue
                CityDictionary.Date_Edit.ViewValue = ew_FormatDateTime(CityDictionary.Date_Edit.ViewValue, 11)
                CityDictionary.Date_Edit.ViewCustomAttributes = ""

                '  CityID
                CityDictionary.CityID.LinkCustomAttributes = ""
                ' Link attributes, hrefs and tooltips are blanked for each field listed here, so
                ' none of them renders as a link.
                CityDictionary.CityID.HrefValue = ""
                CityDictionary.CityID.TooltipValue = ""

                '  LanguageID
                CityDictionary.LanguageID.LinkCustomAttributes = ""
                CityDictionary.LanguageID.HrefValue = ""
                CityDictionary.LanguageID.TooltipValue = ""

                '  zName
                CityDictionary.zName.LinkCustomAttributes = ""
                CityDictionary.zName.HrefValue = ""
                CityDictionary.zName.TooltipValue = ""

                '  Summary
                CityDictionary.Summary.LinkCustomAttributes = ""
                CityDictionary.Summary.HrefValue = ""
                CityDictionary.Summary.TooltipValue = ""

                '  Details
                CityDictionary.Details.LinkCustomAttributes = ""
                CityDictionary.Details.HrefValue = ""
                CityDictionary.Details.TooltipValue = ""

                '  UserID_Add
                CityDictionary.UserID_Add.LinkCustomAttributes = ""
                CityDictionary.UserID_Add.HrefValue = ""
                CityDictionary.UserID_Add.TooltipValue = ""

                '  Date_Add
                CityDictionary.Date_Add.LinkCustomAttributes = ""
                CityDictionary.Date_Add.HrefValue = ""
                CityDictionary.Date_Add.TooltipValue = ""

                '  UserID_Edit
                CityDictionary.UserID_Edit.LinkCustomAttributes = ""
                CityDictionary.UserID_Edit.HrefValue = ""
                CityDictionary.UserID_Edit.TooltipValue = ""

                '  Date_Edit
                CityDictionary.Date_Edit.LinkCustomAttributes = ""
                CityDictionary.Date_Edit.HrefValue = ""
                CityDictionary.Date_Edit.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If CityDictionary.RowType <> 6 Then
                ' Row_Rendered is skipped only for row type 6. Other types, including those with
                ' no branch above, still reach it.
                CityDictionary.Row_Rendered()
            End If
        End Sub

        '
        ' Delete records based on current filter
        '
        Function DeleteRows() As Boolean
            ' bDelete records whether every step so far has succeeded; it decides between commit
            ' and rollback at the end.
            Dim bDelete As Boolean = True
            Dim sKey As String = ""
            Dim drDelete As System.Data.SqlClient.SqlDataReader = Nothing
            Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
            Try
                ' Begin delete
                Dim sSql As String = CityDictionary.SQL
                ' The rows to delete are those CityDictionary.SQL returns under the filter set in
                ' Page_Main. A Nothing reader returns False with no message, no rows gives the
                ' NoRecord message, and a query exception becomes the failure message.
                drDelete = Conn.GetDataReader(sSql)
                If drDelete Is Nothing Then
                    Return False
                ElseIf Not drDelete.HasRows Then
                    FailureMessage = Language.Phrase("NoRecord") ' No record found
                    drDelete.Close()
                    drDelete.Dispose()
                    Return False
                End If
            Catch ex As Exception
                FailureMessage = ex.Message
                Return False
            End Try
            ' Delete permission is checked again here, after the rows have been found.
            If Not Security.CanDelete Then
                FailureMessage = Language.Phrase("NoDeletePermission") ' No delete permission
                Return False
            End If

            ' Clone old rows
            Dim rsold As ArrayList = Conn.GetRows(drDelete)
            drDelete.Close()
            drDelete.Dispose()

            ' Call row deleting event
            Conn.BeginTrans()
            If bDelete Then
                For Each row As System.Collections.Specialized.OrderedDictionary In rsold
                    bDelete = CityDictionary.Row_Deleting(row)
                    If Not bDelete Then
                        Exit For
                    End If
                Next
            End If
            If bDelete Then
                Dim sThisKey As String
                sKey = ""
                ' Each row is deleted using its full dictionary. If any delete throws, everything
                ' is rolled back, including rows already deleted in this loop, and the exception
                ' message is reported.
                For Each row As System.Collections.Specialized.OrderedDictionary In rsold
                    ' sThisKey is reset for each row, so it holds only that row's DictionaryID;
                    ' sKey gathers them, for example IDs 4 and 9 give "4, 9".
                    sThisKey = "" ' Clear key
                    If (ew_NotEmpty(sThisKey)) Then sThisKey &= ","
                    sThisKey &= Convert.ToString(row("DictionaryID"))
                    Try
                        CityDictionary.Delete(row) ' Delete
                    Catch ex As Exception
                        FailureMessage = ex.Message
                        Conn.RollbackTrans() ' Rollback changes
                        Return False
                    End Try
                    If (ew_NotEmpty(sKey)) Then sKey &= ", "
                    sKey &= sThisKey
                Next
            Else
                ' Set up error message
                If ew_NotEmpty(CityDictionary.CancelMessage) Then
                    ' The hook's cancel message is used and then cleared so it does not carry
                    ' over; without one, the generic DeleteCancelled phrase is shown.
                    FailureMessage = CityDictionary.CancelMessage
                    CityDictionary.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("DeleteCancelled")
                End If
            End If
            If bDelete Then
                ' Row_Deleted runs for each copied row only after the commit, so the hook sees the
                ' deletions as final.
                Conn.CommitTrans() ' Commit the changes
                ' Call row deleted event
                For Each row As System.Collections.Specialized.OrderedDictionary In rsold
                    CityDictionary.Row_Deleted(row)
                Next
            Else
                ' A cancellation by Row_Deleting ends here, undoing the open transaction.
                Conn.RollbackTrans() ' Rollback changes
            End If
            ' The result is True only when every row passed Row_Deleting and was deleted.
            Return bDelete
        End Function
    End Class
End Class
