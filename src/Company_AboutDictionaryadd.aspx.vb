Partial Public Class Company_AboutDictionaryadd
    Inherits AspNetMaker9_Travel_System_Centralized

    '
    ' Page class
    '
    Public Company_AboutDictionary_add As cCompany_AboutDictionary_add

    ' Work variables of the view's select options
    Public emptywrk As Boolean
    Public alwrk As ArrayList
    Public odwrk As System.Collections.Specialized.OrderedDictionary
    Public selwrk As String

    '
    ' Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Company_AboutDictionary_add = New cCompany_AboutDictionary_add(Me)
        CurrentPage = Company_AboutDictionary_add
        Company_AboutDictionary_add.Page_Init()
        ' Buffered, so Page_Terminate can clear the output before a redirect
        Response.Buffer = True

        ' Write header
        ew_Header(False)

        ' Page main processing
        Company_AboutDictionary_add.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Company_AboutDictionary_add IsNot Nothing Then
            Company_AboutDictionary_add.Dispose()
        End If
    End Sub

    '
    ' Page class for Company_AboutDictionary add page
    '
    Public Class cCompany_AboutDictionary_add
        Inherits AspNetMakerPage
        Implements IDisposable

        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String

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

        Public PageHeader As String = ""
        Public PageFooter As String = ""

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
        ' Table class (for current table)
        '
        Public Property Company_AboutDictionary() As cCompany_AboutDictionary
            Get
                Return ParentPage.Company_AboutDictionary
            End Get
            Set(ByVal v As cCompany_AboutDictionary)
                ParentPage.Company_AboutDictionary = v
            End Set
        End Property

        '
        ' Page Class constructor
        '
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)

            ' Initialize
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "Company_AboutDictionary_add"
            m_PageObjTypeName = "cCompany_AboutDictionary_add"

            ' Initialize table object
            If (Language Is Nothing) Then
                Language = New cLanguage(Me)
            End If
            If (Company_AboutDictionary Is Nothing) Then
                Company_AboutDictionary = New cCompany_AboutDictionary(Me)
            End If

            ' Initialize other table object
            m_TableName = "Company_AboutDictionary"
            m_Table = Company_AboutDictionary
            CurrentTable = Company_AboutDictionary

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
            If Not Security.IsLoggedIn Then Security.AutoLogin()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Table permission
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If Not Security.CanAdd Then
                Security.SaveLastUrl()
                ' Without add rights, back to the list
                Page_Terminate("Company_AboutDictionarylist.aspx")
            End If

            ' User ID Loading event
            Security.UserID_Loading()

            ' User ID
            If Security.IsLoggedIn Then
                Security.LoadUserID()
            End If

            ' User ID Loaded event
            Security.UserID_Loaded()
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
            Company_AboutDictionary.Dispose()
            If (ew_NotEmpty(url)) Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page Main
        '
        Sub Page_Main()

            ' Set up master record (showmaster=Company_About&AboutID=n)
            Dim nAboutID As Long
            If ew_Get("showmaster") = "Company_About" AndAlso Long.TryParse(ew_Get("AboutID"), nAboutID) Then
                Company_AboutDictionary.AboutID.SessionValue = nAboutID
            End If

            ' The form submits by GET with its button
            If ew_Get("btnAction") <> "" Then
                Company_AboutDictionary.CurrentAction = "A" ' Add record
                LoadFormValues() ' Load form values
            Else
                Company_AboutDictionary.CurrentAction = "I" ' Display blank record
            End If

            ' Perform action based on action code
            Select Case Company_AboutDictionary.CurrentAction
                Case "A" ' Add new record
                    If AddRow() Then ' Add successful
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        Page_Terminate(Company_AboutDictionary.ReturnUrl) ' Return to caller
                    End If
                    ' Add failed: the form shows again with the values typed
            End Select

            ' Render row based on row type
            Company_AboutDictionary.RowType = 2 ' Render add type
            Company_AboutDictionary.ResetAttrs()
            RenderRow()
        End Sub

        '
        ' Load form values (query string of the GET submission)
        '
        Sub LoadFormValues()
            Company_AboutDictionary.AboutID.CurrentValue = ew_Get("x_AboutID")
            Company_AboutDictionary.LanguageID.CurrentValue = ew_Get("x_LanguageID")
            Company_AboutDictionary.Title.CurrentValue = ew_Get("x_Title")
            Company_AboutDictionary.Description.CurrentValue = ew_Get("x_Description")
        End Sub

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()

            ' Call Row_Rendering event
            Company_AboutDictionary.Row_Rendering()

            '
            '  Add Row
            '
            If Company_AboutDictionary.RowType = 2 Then ' Add row

                ' AboutID
                Company_AboutDictionary.AboutID.EditCustomAttributes = ""
                If ew_NotEmpty(Company_AboutDictionary.AboutID.SessionValue) Then
                    ' Fixed by the master record: shown by its title
                    Company_AboutDictionary.AboutID.CurrentValue = Company_AboutDictionary.AboutID.SessionValue
                    sSqlWrk = "SELECT [Title] FROM [dbo].[Company_About] WHERE [AboutID] = " & CLng(Company_AboutDictionary.AboutID.SessionValue)
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company_AboutDictionary.AboutID.ViewValue = drWrk("Title")
                    Else
                        Company_AboutDictionary.AboutID.ViewValue = Company_AboutDictionary.AboutID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                    Company_AboutDictionary.AboutID.ViewCustomAttributes = ""
                Else
                    sSqlWrk = "SELECT [AboutID], [Title] FROM [dbo].[Company_About] ORDER BY [Title] Asc"
                    Company_AboutDictionary.AboutID.EditValue = LookupRows(sSqlWrk)
                End If

                ' LanguageID
                Company_AboutDictionary.LanguageID.EditCustomAttributes = ""
                sSqlWrk = "SELECT [LanguageID], [LanguageName] FROM [dbo].[Language] ORDER BY [LanguageName] Asc"
                Company_AboutDictionary.LanguageID.EditValue = LookupRows(sSqlWrk)

                ' Title
                Company_AboutDictionary.Title.EditCustomAttributes = ""
                Company_AboutDictionary.Title.EditValue = ew_HtmlEncode(Company_AboutDictionary.Title.CurrentValue)

                ' Description
                Company_AboutDictionary.Description.EditCustomAttributes = ""
                Company_AboutDictionary.Description.EditValue = ew_HtmlEncode(Company_AboutDictionary.Description.CurrentValue)
            End If

            ' Call Row Rendered event
            Company_AboutDictionary.Row_Rendered()
        End Sub

        ' Select options: rows of (value, text), after an empty first choice
        Function LookupRows(ByVal sSql As String) As ArrayList
            drWrk = Conn.GetTempDataReader(sSql)
            Dim alwrk As ArrayList = Conn.GetRows(drWrk)
            Conn.CloseTempDataReader()
            Dim odEmpty As New System.Collections.Specialized.OrderedDictionary
            odEmpty.Add(0, "")
            odEmpty.Add(1, Language.Phrase("PleaseSelect"))
            alwrk.Insert(0, odEmpty)
            Return alwrk
        End Function

        '
        ' Add record
        '
        Function AddRow() As Boolean
            Dim rsnew As New System.Collections.Specialized.OrderedDictionary
            ' Empty values go in as NULL
            rsnew("AboutID") = Company_AboutDictionary.AboutID.CurrentValue
            rsnew("LanguageID") = Company_AboutDictionary.LanguageID.CurrentValue
            rsnew("Title") = Company_AboutDictionary.Title.CurrentValue
            rsnew("Description") = Company_AboutDictionary.Description.CurrentValue

            ' Call Row Inserting event
            Dim bInsertRow As Boolean = Company_AboutDictionary.Row_Inserting(Nothing, rsnew)
            If bInsertRow Then
                Try
                    AddRow = Company_AboutDictionary.Insert(rsnew)
                Catch e As Exception
                    ' The database's message, e.g. a NOT NULL column left empty
                    FailureMessage = e.Message
                    AddRow = False
                End Try
            Else
                ' Set up error message
                If ew_NotEmpty(Company_AboutDictionary.CancelMessage) Then
                    FailureMessage = Company_AboutDictionary.CancelMessage
                    Company_AboutDictionary.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                AddRow = False
            End If

            ' Call Row Inserted event
            If AddRow Then
                Company_AboutDictionary.Row_Inserted(Nothing, rsnew)
            End If
        End Function
    End Class
End Class
