Partial Public Class CompanyBranchContactDictionarydelete
    Inherits AspNetMaker9_Travel_System_Centralized

    '
    ' Page class
    '
    Public CompanyBranchContactDictionary_delete As cCompanyBranchContactDictionary_delete

    '
    ' Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        CompanyBranchContactDictionary_delete = New cCompanyBranchContactDictionary_delete(Me)
        CurrentPage = CompanyBranchContactDictionary_delete
        ' Page_Init checks sign-in and delete rights first. A failed check redirects, which ends
        ' the request before the header is written and before Page_Main runs.
        CompanyBranchContactDictionary_delete.Page_Init()
        ' redirect.
        Response.Buffer = True

        ' Write header
        ew_Header(False)

        ' Page main processing
        CompanyBranchContactDictionary_delete.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose runs Page_Terminate with an empty URL, so the unload events fire and the
        ' connection and table objects are disposed without a redirect.
        If CompanyBranchContactDictionary_delete IsNot Nothing Then
            CompanyBranchContactDictionary_delete.Dispose()
        End If
    End Sub

    '
    ' Page class for CompanyBranchContactDictionary delete page
    '
    Public Class cCompanyBranchContactDictionary_delete
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Ajax
        Private RsWrk As ArrayList
        ''' <summary>
        ''' These scratch fields are shared by RenderRow's lookup queries. Each lookup overwrites
        ''' them, so their values are valid only between building a query and reading its result.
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
                ' Returns the session value as stored, which is Nothing until a message has been
                ' set in this session.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter passes the stored text and the new text to ew_AddMessage, then writes
                ' msg back. Whatever ew_AddMessage leaves in msg becomes the new session value.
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
            ' Each of the three messages is read, passed to Message_Showing, written if non-empty,
            ' and then cleared from the session so it shows only once. If the event empties the
            ' text, nothing is written and the session value stays as it was.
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
                ' The result always ends in "?" or "&", so callers can append more parameters
                ' directly. With the URL token on, it takes the form page?t=TableVar&.
                Dim s As String = ew_CurrentPage() & "?"
                If CompanyBranchContactDictionary.UseTokenInUrl Then s &= "t=" & CompanyBranchContactDictionary.TableVar & "&"
                Return s
            End Get
        End Property

        '
        ' Show Page Header
        '
        Sub ShowPageHeader()
            ' PageHeader is empty unless set, so nothing is written unless Page_DataRendering
            ' supplies text.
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
        ' Validate page request
        '
        Function IsPageRequest() As Boolean
            ' this table's variable.
            If CompanyBranchContactDictionary.UseTokenInUrl Then
                ' With the URL token on, a request counts as this page's only when a "t" value
                ' matches TableVar. A query-string "t" overrides the form value, and if neither is
                ' given the result is False.
                Dim bPageRequest As Boolean = False
                If ObjForm IsNot Nothing Then
                    bPageRequest = (CompanyBranchContactDictionary.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then bPageRequest = (CompanyBranchContactDictionary.TableVar = ew_Get("t"))
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        Public ReadOnly Property AspNetPage() As CompanyBranchContactDictionarydelete
            Get
                Return m_ParentPage
            End Get
        End Property

        '
        ' Table class (for current table)
        '
        Public Property CompanyBranchContactDictionary() As cCompanyBranchContactDictionary
            Get
                ' The table objects live on the parent page, so the constructor's Is Nothing
                ' checks reuse any instance the parent already holds.
                Return ParentPage.CompanyBranchContactDictionary
            End Get
            Set(ByVal v As cCompanyBranchContactDictionary)
                ParentPage.CompanyBranchContactDictionary = v
            End Set
        End Property

        '
        ' Table class (for UserLevel table)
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
            ' These identifiers name the page and its object for the shared page base class, and
            ' are set before any table object is created.
            m_Page = Me
            m_PageID = "delete"
            m_PageObjName = "CompanyBranchContactDictionary_delete"
            m_PageObjTypeName = "cCompanyBranchContactDictionary_delete"

            ' Initialize table object
            If (Language Is Nothing) Then
                ' Language, the table objects and the connection are created only when the parent
                ' does not already have them.
                Language = New cLanguage(Me)
            End If
            If (CompanyBranchContactDictionary Is Nothing) Then
                CompanyBranchContactDictionary = New cCompanyBranchContactDictionary(Me)
            End If
            If (Users Is Nothing) Then
                Users = New cUsers(Me)
            End If

            ' Initialize other table object
            m_TableName = "CompanyBranchContactDictionary"
            ' m_Table and CurrentTable both refer to the same table object that the
            ' CompanyBranchContactDictionary property returns.
            m_Table = CompanyBranchContactDictionary
            CurrentTable = CompanyBranchContactDictionary

            ' Initialize connection
            If (Conn Is Nothing) Then
                Conn = New cConnection
            End If
        End Sub

        '
        ' Page_Init
        '
        Sub Page_Init()

            '  Security
            Security = New cAdvancedSecurity(Me)
            ' AutoLogin tries the remember-me cookie. If the user is still not signed in, the
            ' current URL is saved so the login page can return here.
            If Not Security.IsLoggedIn Then Security.AutoLogin()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Table permission
            Security.TablePermission_Loading()
            ' LoadCurrentUserLevel resets the rights to 0 when signed out. For user level -1 it
            ' grants 15 (all four bits); for other levels it reads the Permission value for this
            ' user level and table name.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            ' The sign-in check is repeated after the permission events have run.
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' CanDelete tests bit 2. For example, a permission of 13 (add 1 + edit 4 + list 8)
            ' gives 13 And 2 = 0, so the user is sent back to the list page.
            If Not Security.CanDelete Then
                Security.SaveLastUrl()
                ' page.
                Page_Terminate("CompanyBranchContactDictionarylist.aspx")
            End If

            ' User ID Loading event
            Security.UserID_Loading()

            ' User ID
            If Security.IsLoggedIn Then
                ' Copies the session's user ID into Security.UserID; it is done only for a
                ' signed-in user.
                Security.LoadUserID()
            End If

            ' User ID Loaded event
            Security.UserID_Loaded()
            ' The global Page_Loading event runs before this page's own Page_Load, and both run
            ' only after every security check has passed.
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        '
        ' Page Dispose
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Runs the full termination sequence with no redirect.
            Page_Terminate("")
        End Sub


        '
        ' Page Terminate
        '
        Sub Page_Terminate(ByVal url As String)
            ' The order is fixed: page unload, global unload, then Page_Redirecting, which can
            ' change the URL before the connection and tables are disposed and the redirect is
            ' sent.
            Page_Unload()

            ' Global Page Unloaded event (in userfn*.vb)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Clean up connection
            Conn.Dispose()

            ' Clean up table objects
            CompanyBranchContactDictionary.Dispose()
            Users.Dispose()
            ' An empty URL, as passed by Dispose, only cleans up and sends no redirect.
            If (ew_NotEmpty(url)) Then
                ' browser.
                System.Web.HttpContext.Current.Response.Clear()
                ' Response.Redirect ends the response by default, so statements after a
                ' Page_Terminate call with a URL do not run.
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        ''' <summary>
        ''' RecKeys holds the record keys from the request. The delete filter is built from these
        ''' keys by the table object.
        ''' </summary>
        Public RecKeys As ArrayList
        Public Recordset As System.Data.SqlClient.SqlDataReader
        Public TotalRecs As Integer
        Public RecCnt As Integer
        Public PageHeader As String = ""
        Public PageFooter As String = ""

        '
        ' Page Main
        '
        Sub Page_Main()

            ' Load key parameters
            RecKeys = CompanyBranchContactDictionary.GetRecordKeys() ' Load record keys
            ' An empty filter means no usable key was supplied, so the page returns to the list
            ' without touching any data.
            Dim sFilter As String = CompanyBranchContactDictionary.GetKeyFilter()
            If ew_Empty(sFilter) Then
                Page_Terminate("CompanyBranchContactDictionarylist.aspx") ' Prevent SQL injection, return to list
            End If

            ' Set up filter (SQL WHERE clause)
            CompanyBranchContactDictionary.CurrentFilter = sFilter

            ' Get action
            If ew_Post("a_delete") <> "" Then
                ' The posted a_delete value becomes the action. Only "D" deletes; any other value,
                ' like the default "I", falls through so the page just shows the selected records.
                CompanyBranchContactDictionary.CurrentAction = ew_Post("a_delete") ' Delete rows
            Else
                CompanyBranchContactDictionary.CurrentAction = "I" ' Display record
            End If

            ' Delete rows
            Select Case CompanyBranchContactDictionary.CurrentAction
                Case "D" ' Delete
                    CompanyBranchContactDictionary.SendEmail = True ' Send email on delete success
                    ' On success the message is stored in the session and the user is redirected.
                    ' On failure DeleteRows has already set FailureMessage, and the page renders
                    ' again with it.
                    If DeleteRows() Then ' delete rows
                        SuccessMessage = Language.Phrase("DeleteSuccess") ' Set up success message
                        Page_Terminate(CompanyBranchContactDictionary.ReturnUrl) ' Return to caller
                    End If
            End Select
        End Sub

        '
        ' Load Recordset
        '
        Function LoadRecordset() As System.Data.SqlClient.SqlDataReader
            ' Call Recordset Selecting event
            Dim sFilter As String = CompanyBranchContactDictionary.CurrentFilter
            ' The filter is written back after Recordset_Selecting, so any change the event makes
            ' to it is applied to the list SQL.
            CompanyBranchContactDictionary.Recordset_Selecting(sFilter)
            CompanyBranchContactDictionary.CurrentFilter = sFilter

            ' Load list page sql
            Dim sSql As String = CompanyBranchContactDictionary.ListSQL

            ' Load recordset
            TotalRecs = -1
            Try
                ' TotalRecs comes from a separate count query. Any failure, including a result
                ' CInt cannot convert, leaves it at -1.
                Dim sSqlCnt As String = CompanyBranchContactDictionary.SelectCountSQL
                ' them instead.
                TotalRecs = CInt(Conn.ExecuteScalar(sSqlCnt))
            Catch
                TotalRecs = -1
            End Try
            Dim dr As System.Data.SqlClient.SqlDataReader = Conn.GetDataReader(sSql)
            ' When the count failed but rows exist, the reader is read through to count them.
            ' Because a data reader only moves forward, a fresh reader is then opened for the
            ' caller.
            If TotalRecs < 0 AndAlso dr IsNot Nothing AndAlso dr.HasRows Then
                TotalRecs = 0
                ' stays -1.
                Do While dr.Read
                    TotalRecs += 1
                Loop
                dr.Close()
                dr = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            CompanyBranchContactDictionary.Recordset_Selected(dr)
            Return dr
        End Function

        ' Load row based on key values
        Function LoadRow() As Boolean
            ' LoadRow uses KeyFilter, which targets a single record, rather than the CurrentFilter
            ' used for the recordset.
            Dim sFilter As String = CompanyBranchContactDictionary.KeyFilter

            ' Call Row Selecting event
            CompanyBranchContactDictionary.Row_Selecting(sFilter)

            ' Load SQL based on filter
            CompanyBranchContactDictionary.CurrentFilter = sFilter
            Dim sSql As String = CompanyBranchContactDictionary.SQL
            Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
            Try
                dr = Conn.GetTempDataReader(sSql)
                ' closed either way.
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
            If dr Is Nothing Then
                Exit Sub
            End If
            ' The current row is copied into a dictionary that Row_Selected sees before the field
            ' values are assigned from it.
            Dim dwrk As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)

            ' Call Row Selected event
            CompanyBranchContactDictionary.Row_Selected(dwrk)
            CompanyBranchContactDictionary.DictionaryID.DbValue = dwrk("DictionaryID")
            CompanyBranchContactDictionary.ContactID.DbValue = dwrk("ContactID")
            CompanyBranchContactDictionary.LanguageID.DbValue = dwrk("LanguageID")
            CompanyBranchContactDictionary.Title.DbValue = dwrk("Title")
            CompanyBranchContactDictionary.Details.DbValue = dwrk("Details")
            CompanyBranchContactDictionary.Sort.DbValue = dwrk("Sort")
            ' Show is normalised to "1" or "0". For example, True gives "1", while False, DBNull
            ' or an empty value gives "0".
            CompanyBranchContactDictionary.Show.DbValue = If(ew_NotEmpty(dwrk("Show")) AndAlso Convert.ToBoolean(dwrk("Show")), "1", "0")
            CompanyBranchContactDictionary.UserID_Add.DbValue = dwrk("UserID_Add")
            CompanyBranchContactDictionary.Date_Add.DbValue = dwrk("Date_Add")
            CompanyBranchContactDictionary.UserID_Edit.DbValue = dwrk("UserID_Edit")
            CompanyBranchContactDictionary.Date_Edit.DbValue = dwrk("Date_Edit")
        End Sub

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()

            ' Call Row_Rendering event
            CompanyBranchContactDictionary.Row_Rendering()

            '
            '  View  Row
            '
            If CompanyBranchContactDictionary.RowType = 1 Then ' View row

                ' DictionaryID
                CompanyBranchContactDictionary.DictionaryID.ViewValue = CompanyBranchContactDictionary.DictionaryID.CurrentValue
                CompanyBranchContactDictionary.DictionaryID.ViewCustomAttributes = ""

                ' ContactID
                CompanyBranchContactDictionary.ContactID.ViewValue = CompanyBranchContactDictionary.ContactID.CurrentValue
                CompanyBranchContactDictionary.ContactID.ViewCustomAttributes = ""

                ' LanguageID
                If ew_NotEmpty(CompanyBranchContactDictionary.LanguageID.CurrentValue) Then
                    ' The stored LanguageID is turned into a LanguageName for display. If no
                    ' language matches, the raw ID is shown; an empty ID shows DBNull.
                    sFilterWrk = "[LanguageID] = " & ew_AdjustSql(CompanyBranchContactDictionary.LanguageID.CurrentValue) & ""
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
                    ' The temporary reader is closed right after its first row is read, before the
                    ' next lookup reuses drWrk.
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        CompanyBranchContactDictionary.LanguageID.ViewValue = drWrk("LanguageName")
                    Else
                        CompanyBranchContactDictionary.LanguageID.ViewValue = CompanyBranchContactDictionary.LanguageID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyBranchContactDictionary.LanguageID.ViewValue = System.DBNull.Value
                End If
                CompanyBranchContactDictionary.LanguageID.ViewCustomAttributes = ""

                ' Title
                CompanyBranchContactDictionary.Title.ViewValue = CompanyBranchContactDictionary.Title.CurrentValue
                CompanyBranchContactDictionary.Title.ViewCustomAttributes = ""

                ' Details
                CompanyBranchContactDictionary.Details.ViewValue = CompanyBranchContactDictionary.Details.CurrentValue
                CompanyBranchContactDictionary.Details.ViewCustomAttributes = ""

                ' Sort
                CompanyBranchContactDictionary.Sort.ViewValue = CompanyBranchContactDictionary.Sort.CurrentValue
                CompanyBranchContactDictionary.Sort.ViewCustomAttributes = ""

                ' Show
                CompanyBranchContactDictionary.Show.ViewValue = CompanyBranchContactDictionary.Show.CurrentValue
                CompanyBranchContactDictionary.Show.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(CompanyBranchContactDictionary.UserID_Add.CurrentValue) Then
                    ' Uses the same lookup pattern for the adding user's FullName, with no ORDER
                    ' BY, so the first matching row is used.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(CompanyBranchContactDictionary.UserID_Add.CurrentValue) & ""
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
                        CompanyBranchContactDictionary.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        CompanyBranchContactDictionary.UserID_Add.ViewValue = CompanyBranchContactDictionary.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyBranchContactDictionary.UserID_Add.ViewValue = System.DBNull.Value
                End If
                CompanyBranchContactDictionary.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                CompanyBranchContactDictionary.Date_Add.ViewValue = CompanyBranchContactDictionary.Date_Add.CurrentValue
                ' The raw value is copied first and then replaced by its formatted form, using
                ' format 11 of ew_FormatDateTime.
                CompanyBranchContactDictionary.Date_Add.ViewValue = ew_FormatDateTime(CompanyBranchContactDictionary.Date_Add.ViewValue, 11)
                CompanyBranchContactDictionary.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(CompanyBranchContactDictionary.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(CompanyBranchContactDictionary.UserID_Edit.CurrentValue) & ""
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
                        CompanyBranchContactDictionary.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        CompanyBranchContactDictionary.UserID_Edit.ViewValue = CompanyBranchContactDictionary.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyBranchContactDictionary.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                CompanyBranchContactDictionary.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                CompanyBranchContactDictionary.Date_Edit.ViewValue = CompanyBranchContactDictionary.Date_Edit.CurrentValue
                CompanyBranchContactDictionary.Date_Edit.ViewValue = ew_FormatDateTime(CompanyBranchContactDictionary.Date_Edit.ViewValue, 11)
                CompanyBranchContactDictionary.Date_Edit.ViewCustomAttributes = ""

                '  ContactID
                CompanyBranchContactDictionary.ContactID.LinkCustomAttributes = ""
                ' Clearing the link, href and tooltip values means these fields render as plain
                ' text.
                CompanyBranchContactDictionary.ContactID.HrefValue = ""
                CompanyBranchContactDictionary.ContactID.TooltipValue = ""

                '  LanguageID
                CompanyBranchContactDictionary.LanguageID.LinkCustomAttributes = ""
                CompanyBranchContactDictionary.LanguageID.HrefValue = ""
                CompanyBranchContactDictionary.LanguageID.TooltipValue = ""

                '  Title
                CompanyBranchContactDictionary.Title.LinkCustomAttributes = ""
                CompanyBranchContactDictionary.Title.HrefValue = ""
                CompanyBranchContactDictionary.Title.TooltipValue = ""

                '  Details
                CompanyBranchContactDictionary.Details.LinkCustomAttributes = ""
                CompanyBranchContactDictionary.Details.HrefValue = ""
                CompanyBranchContactDictionary.Details.TooltipValue = ""

                '  Sort
                CompanyBranchContactDictionary.Sort.LinkCustomAttributes = ""
                CompanyBranchContactDictionary.Sort.HrefValue = ""
                CompanyBranchContactDictionary.Sort.TooltipValue = ""

                '  Show
                CompanyBranchContactDictionary.Show.LinkCustomAttributes = ""
                CompanyBranchContactDictionary.Show.HrefValue = ""
                CompanyBranchContactDictionary.Show.TooltipValue = ""

                '  UserID_Add
                CompanyBranchContactDictionary.UserID_Add.LinkCustomAttributes = ""
                CompanyBranchContactDictionary.UserID_Add.HrefValue = ""
                CompanyBranchContactDictionary.UserID_Add.TooltipValue = ""

                '  Date_Add
                CompanyBranchContactDictionary.Date_Add.LinkCustomAttributes = ""
                CompanyBranchContactDictionary.Date_Add.HrefValue = ""
                CompanyBranchContactDictionary.Date_Add.TooltipValue = ""

                '  UserID_Edit
                CompanyBranchContactDictionary.UserID_Edit.LinkCustomAttributes = ""
                CompanyBranchContactDictionary.UserID_Edit.HrefValue = ""
                CompanyBranchContactDictionary.UserID_Edit.TooltipValue = ""

                '  Date_Edit
                CompanyBranchContactDictionary.Date_Edit.LinkCustomAttributes = ""
                CompanyBranchContactDictionary.Date_Edit.HrefValue = ""
                CompanyBranchContactDictionary.Date_Edit.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If CompanyBranchContactDictionary.RowType <> 6 Then
                CompanyBranchContactDictionary.Row_Rendered()
            End If
        End Sub

        '
        ' Delete records based on current filter
        '
        Function DeleteRows() As Boolean
            Dim bDelete As Boolean = True
            Dim sKey As String = ""
            Dim drDelete As System.Data.SqlClient.SqlDataReader = Nothing
            Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
            Try
                ' Begin delete
                Dim sSql As String = CompanyBranchContactDictionary.SQL
                ' Reads every row that matches CurrentFilter, which Page_Main set from the request
                ' keys. A Nothing reader fails silently, and an empty result sets the NoRecord
                ' message.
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
                ' A query error is shown to the user through FailureMessage.
                FailureMessage = ex.Message
                Return False
            End Try
            ' Delete rights are checked again here, so DeleteRows refuses to delete even if it is
            ' reached without Page_Init's redirect.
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
                    ' The first row for which Row_Deleting returns False stops the loop and
                    ' cancels the deletion of every row.
                    bDelete = CompanyBranchContactDictionary.Row_Deleting(row)
                    If Not bDelete Then
                        Exit For
                    End If
                Next
            End If
            If bDelete Then
                Dim sThisKey As String
                sKey = ""
                ' "5, 9".
                For Each row As System.Collections.Specialized.OrderedDictionary In rsold
                    sThisKey = "" ' Clear key
                    If (ew_NotEmpty(sThisKey)) Then sThisKey &= ","
                    ' Each row is identified by its DictionaryID; sKey collects these IDs as each
                    ' delete succeeds.
                    sThisKey &= Convert.ToString(row("DictionaryID"))
                    Try
                        ' If any single delete throws, the rollback also undoes the rows already
                        ' deleted in this call.
                        CompanyBranchContactDictionary.Delete(row) ' Delete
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
                If ew_NotEmpty(CompanyBranchContactDictionary.CancelMessage) Then
                    FailureMessage = CompanyBranchContactDictionary.CancelMessage
                    ' CancelMessage is cleared after use, so a later cancellation without its own
                    ' message falls back to the DeleteCancelled phrase.
                    CompanyBranchContactDictionary.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("DeleteCancelled")
                End If
            End If
            If bDelete Then
                ' Row_Deleted runs only after the commit, and once for each deleted row in the
                ' order the rows were read.
                Conn.CommitTrans() ' Commit the changes
                ' Call row deleted event
                For Each row As System.Collections.Specialized.OrderedDictionary In rsold
                    CompanyBranchContactDictionary.Row_Deleted(row)
                Next
            Else
                ' been set above.
                Conn.RollbackTrans() ' Rollback changes
            End If
            ' True only when every Row_Deleting call allowed its row and every delete succeeded.
            Return bDelete
        End Function
    End Class
End Class
