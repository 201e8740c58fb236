Imports System.Web
Imports System.Data.SqlClient
Imports System.Collections.Specialized

'
' Base page class: shared objects, helpers and classes of the site's pages
'
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Prefix of every session key built in this class. For example, the list order of `Users` is
    ''' stored under `Travel_System_Centralized_Users_OrderBy`.
    ''' </summary>
    Public Const EW_PROJECT_NAME As String = "Travel_System_Centralized"

    '
    ' Objects of the current request (kept per request, never in shared fields)
    '
    Private Shared Property ew_Item(ByVal name As String) As Object
        Get
            ' `HttpContext.Items` lives for one request only. The shared properties below
            ' therefore give each request its own objects even though they are `Shared`. Outside a
            ' request, `HttpContext.Current` is `Nothing` and this throws.
            Return HttpContext.Current.Items(name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Items(name) = v
        End Set
    End Property

    ''' <summary>
    ''' Read by `cField.FldCaption` and `cTable.TableCaption`, so it must be set before captions are
    ''' used in a request.
    ''' </summary>
    Public Shared Property Language() As cLanguage
        Get
            Return ew_Item("Language")
        End Get
        Set(ByVal v As cLanguage)
            ew_Item("Language") = v
        End Set
    End Property

    Public Shared Property Security() As cAdvancedSecurity
        Get
            Return ew_Item("Security")
        End Get
        Set(ByVal v As cAdvancedSecurity)
            ew_Item("Security") = v
        End Set
    End Property

    ''' <summary>
    ''' `cTable.Insert` and `cTable.Delete` run through this connection, so it must be set before
    ''' either is called.
    ''' </summary>
    Public Shared Property Conn() As cConnection
        Get
            Return ew_Item("Conn")
        End Get
        Set(ByVal v As cConnection)
            ew_Item("Conn") = v
        End Set
    End Property

    Public Shared Property ObjForm() As cFormObj
        Get
            Return ew_Item("ObjForm")
        End Get
        Set(ByVal v As cFormObj)
            ew_Item("ObjForm") = v
        End Set
    End Property

    Public Shared Property CurrentPage() As AspNetMakerPage
        Get
            Return ew_Item("CurrentPage")
        End Get
        Set(ByVal v As AspNetMakerPage)
            ew_Item("CurrentPage") = v
        End Set
    End Property

    Public Shared Property CurrentTable() As cTable
        Get
            Return ew_Item("CurrentTable")
        End Get
        Set(ByVal v As cTable)
            ew_Item("CurrentTable") = v
        End Set
    End Property

    '
    ' Session variable
    '
    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            ' Requires session state. The class implements `IRequiresSessionState` so that pages
            ' derived from it get it.
            Return HttpContext.Current.Session(name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Session(name) = v
        End Set
    End Property

    ' Query string value ("" if missing)
    Public Shared Function ew_Get(ByVal name As String) As String
        ' `If(x, "")` replaces `Nothing` with `""`, so callers such as `UpdateSort` can call
        ' `ToUpper` without a null check.
        Return If(HttpContext.Current.Request.QueryString(name), "")
    End Function

    ' Form value ("" if missing)
    Public Shared Function ew_Post(ByVal name As String) As String
        ' Same rule for posted fields. By contrast, `cFormObj.GetValue` returns `Nothing` for a
        ' missing field.
        Return If(HttpContext.Current.Request.Form(name), "")
    End Function

    Public Shared Sub ew_Write(ByVal value As Object)
        ' `Convert.ToString(Nothing)` gives `""`, so writing `Nothing` adds nothing to the
        ' response.
        HttpContext.Current.Response.Write(Convert.ToString(value))
    End Sub

    ' Write HTTP header
    Public Shared Sub ew_Header(ByVal cache As Boolean)
        Dim Response As HttpResponse = HttpContext.Current.Response
        ' With `cache` True the cacheability is left as it was; only False changes it.
        If Not cache Then Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.ContentType = "text/html"
        Response.Charset = "utf-8"
    End Sub

    ' Add a message, separated by <br>
    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgtoadd As String)
        ' `"A"` plus `"B"` gives `"A<br>B"`. The first message gets no leading `<br>`, and an
        ' empty message leaves `msg` unchanged.
        If ew_NotEmpty(msgtoadd) Then
            If ew_NotEmpty(msg) Then msg &= "<br>"
            msg &= msgtoadd
        End If
    End Sub

    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        ' `Nothing`, `DBNull` and `""` count as empty. `" "` and `0` (text `"0"`) do not.
        Return IsNothing(value) OrElse IsDBNull(value) OrElse Convert.ToString(value) = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    ' Current page file name, e.g. "Userslist.aspx"
    Public Shared Function ew_CurrentPage() As String
        ' `FilePath` has no query string and `GetFileName` drops the folders, so `SortUrl` links
        ' point back at the same page.
        Return System.IO.Path.GetFileName(HttpContext.Current.Request.FilePath)
    End Function

    ' Adjust a value for SQL
    Public Shared Function ew_AdjustSql(ByVal value As Object) As String
        ' Trims, then doubles single quotes: `" O'Neil "` becomes `"O''Neil"`. `Nothing` becomes
        ' `""`.
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    ' Encode a value for a double-quoted JavaScript string
    Public Shared Function ew_JsEncode2(ByVal value As Object) As String
        ' Backslashes are escaped first so the backslashes added by later replacements are not
        ' doubled. For example, `It's "x"` becomes `It\'s \"x\"`.
        Return Convert.ToString(value).Replace("\", "\\").Replace("'", "\'").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    ' Button caption, padded to at least 5 characters
    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        ' Integer division pads evenly on both sides. `"OK"` (2) gives n=1 and `" OK "`. `"Save"`
        ' (4) gives n=0 and is unchanged, and longer captions give n<0 and are also unchanged.
        Dim n As Integer = (5 - Len(caption)) \ 2
        If n > 0 Then caption = Space(n) & caption & Space(n)
        Return caption
    End Function

    '
    ' Format a date/time value
    ' 5 yyyy/mm/dd, 6 mm/dd/yyyy, 7 dd/mm/yyyy; 9, 10 and 11 the same with hh:mm:ss; else general date
    '
    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal format As Integer) As Object
        ' Values that are not dates, including `Nothing`, are returned as they came in.
        If Not IsDate(value) Then Return value
        Dim dt As DateTime = Convert.ToDateTime(value)
        Dim sFmt As String
        Select Case format
            ' The separators are quoted, so `/` and `:` are written literally instead of being
            ' replaced by the culture's date separators.
            Case 5, 9 : sFmt = "yyyy'/'MM'/'dd"
            Case 6, 10 : sFmt = "MM'/'dd'/'yyyy"
            Case 7, 11 : sFmt = "dd'/'MM'/'yyyy"
            ' Every other format code falls back to the server culture's general date and time
            ' text.
            Case Else : Return dt.ToString()
        End Select
        ' Only 9, 10 and 11 reach this point with `format >= 9`. For example, 11 on 3 May at 2
        ' p.m. gives `03/05/yyyy 14:00:00`.
        If format >= 9 Then sFmt &= " HH':'mm':'ss"
        Return dt.ToString(sFmt, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    Public Shared Function ew_SameStr(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        ' Compares trimmed text, so `Nothing` equals `""` and `1` equals `"1 "`, but `"01"` does
        ' not equal `"1"`.
        Return Convert.ToString(v1).Trim() = Convert.ToString(v2).Trim()
    End Function

    Public Shared Function ew_ConvertToInt(ByVal value As Object) As Integer
        Dim i As Integer
        ' Empty, non-numeric, decimal (`"2.5"`) and out-of-range values all give 0.
        If Integer.TryParse(Convert.ToString(value), i) Then Return i
        Return 0
    End Function

    ' Set attributes from {{name, value}, ...}
    Public Shared Sub ew_SetAttr(ByVal attrs As OrderedDictionary, ByVal ar As String(,))
        ' `ar` is an n×2 array: column 0 holds the name and column 1 the value. A repeated name
        ' overwrites the earlier value but keeps its original position.
        For i As Integer = 0 To ar.GetUpperBound(0)
            attrs(ar(i, 0)) = ar(i, 1)
        Next
    End Sub

    ' Attributes as HTML, with an extra class and custom attributes
    Public Shared Function ew_Attrs(ByVal attrs As OrderedDictionary, ByVal cssClass As String, ByVal custom As String) As String
        ' Builds text to append right after a tag name, so every part starts with a space. The
        ' class comes first, then non-empty attributes in insertion order, HTML-encoded, then
        ' `custom` as it is. For example, class `x` and `title=a&b` give ` class="x"
        ' title="a&amp;b"`.
        Dim s As String = ""
        If ew_NotEmpty(cssClass) Then s &= " class=""" & cssClass & """"
        For Each k As String In attrs.Keys
            If ew_NotEmpty(attrs(k)) Then s &= " " & k & "=""" & ew_HtmlEncode(attrs(k)) & """"
        Next
        If ew_NotEmpty(custom) Then s &= " " & custom
        Return s
    End Function

    '
    ' Page object base class
    '
    Public Class AspNetMakerPage
        ''' <summary>
        ''' The state is protected and only three properties are exposed, all read-only, so
        ''' subclasses are the ones that fill these fields.
        ''' </summary>
        Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
        Protected m_Page As AspNetMakerPage
        Protected m_PageID As String
        Protected m_PageObjName As String
        Protected m_PageObjTypeName As String
        Protected m_TableName As String
        Protected m_Table As cTable

        Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property PageObjName() As String
            Get
                Return m_PageObjName
            End Get
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property
    End Class

    '
    ' Form object
    '
    Public Class cFormObj
        Public Function GetValue(ByVal name As String) As String
            ' Returns `Nothing` for a missing field, unlike `ew_Post`.
            Return HttpContext.Current.Request.Form(name)
        End Function
    End Class

    '
    ' Connection: the main connection (transactions) and a temporary one for lookups
    '
    Public Class cConnection
        Implements IDisposable
        ''' <summary>
        ''' `m_Conn` is opened in the constructor and carries the transaction. `m_TempConn` is
        ''' opened only on the first `GetTempDataReader` call.
        ''' </summary>
        Private m_Conn As SqlConnection
        Private m_TempConn As SqlConnection
        Private m_TempDr As SqlDataReader
        Private m_Trans As SqlTransaction

        Private Shared Function Open() As SqlConnection
            ' Uses the `Travel_System_Centralized` connection string from configuration. A missing
            ' entry or a failed open throws here.
            Dim c As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("Travel_System_Centralized").ConnectionString)
            c.Open()
            Return c
        End Function

        Public Sub New()
            m_Conn = Open()
        End Sub

        Public Function GetCommand(ByVal Sql As String) As SqlCommand
            ' Every command gets `m_Trans`, so commands join the open transaction. SqlClient
            ' requires this for commands on a connection that has a pending transaction.
            Return New SqlCommand(Sql, m_Conn, m_Trans)
        End Function

        Public Function GetDataReader(ByVal Sql As String) As SqlDataReader
            ' The reader uses the main connection. While it is open, that connection normally
            ' cannot run another command, which is why `GetTempDataReader` exists.
            Return GetCommand(Sql).ExecuteReader()
        End Function

        ' Execute SQL with parameters (@p0, @p1, ...), return the number of rows affected
        Public Function Execute(ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
            Dim cmd As SqlCommand = GetCommand(Sql)
            For i As Integer = 0 To Values.Length - 1
                ' Parameters are numbered by position: `Execute("... @p0, @p1", a, b)`. `Nothing`,
                ' `DBNull` and `""` are all sent as NULL.
                cmd.Parameters.AddWithValue("@p" & i, If(ew_Empty(Values(i)), DBNull.Value, Values(i)))
            Next
            Return cmd.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar(ByVal Sql As String) As Object
            Return GetCommand(Sql).ExecuteScalar()
        End Function

        ' Reader on the temporary connection, for lookups while a main reader is open
        Public Function GetTempDataReader(ByVal Sql As String) As SqlDataReader
            ' Only one temporary reader is open at a time. Each call closes the reader returned by
            ' the previous call.
            CloseTempDataReader()
            If m_TempConn Is Nothing Then m_TempConn = Open()
            ' This command has no transaction, so it runs outside any transaction opened on
            ' `m_Conn`.
            m_TempDr = New SqlCommand(Sql, m_TempConn).ExecuteReader()
            Return m_TempDr
        End Function

        Public Sub CloseTempDataReader()
            If m_TempDr IsNot Nothing Then m_TempDr.Close()
            m_TempDr = Nothing
        End Sub

        ' Current row as field name/value pairs
        Public Function GetRow(ByVal dr As SqlDataReader) As OrderedDictionary
            Dim od As New OrderedDictionary
            For i As Integer = 0 To dr.FieldCount - 1
                ' Values are kept as read, including `DBNull`. A repeated column name keeps one
                ' key with the last value.
                od(dr.GetName(i)) = dr(i)
            Next
            Return od
        End Function

        ' All remaining rows
        Public Function GetRows(ByVal dr As SqlDataReader) As ArrayList
            Dim rows As New ArrayList
            ' Reads from the reader's current position to the end. The reader is left exhausted
            ' but open for the caller to close.
            Do While dr.Read()
                rows.Add(GetRow(dr))
            Loop
            Return rows
        End Function

        Public Sub BeginTrans()
            ' `m_Trans` is replaced, so `GetCommand` attaches the new transaction from now on.
            m_Trans = m_Conn.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            ' Calling this without `BeginTrans` throws because `m_Trans` is `Nothing`. Clearing it
            ' afterwards lets later commands run without a transaction.
            m_Trans.Commit()
            m_Trans = Nothing
        End Sub

        Public Sub RollbackTrans()
            m_Trans.Rollback()
            m_Trans = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Closes the temporary reader before the connections are disposed, and disposing the
            ' connections closes them.
            CloseTempDataReader()
            If m_TempConn IsNot Nothing Then m_TempConn.Dispose()
            m_Conn.Dispose()
        End Sub
    End Class

    '
    ' Language phrases, from the language file Admin/english.xml
    '
    Public Class cLanguage
        ''' <summary>
        ''' Loaded once per instance, so each lookup queries the document in memory.
        ''' </summary>
        Private m_Doc As New System.Xml.XmlDocument

        Public Sub New(ByVal page As AspNetMakerPage)
            ' If the file is missing or invalid, the constructor throws.
            m_Doc.Load(HttpContext.Current.Server.MapPath("~/Admin/english.xml"))
        End Sub

        Private Function Value(ByVal xpath As String, ByVal attr As String) As String
            Dim node As System.Xml.XmlElement = m_Doc.SelectSingleNode(xpath)
            ' A missing node gives `""`, and `GetAttribute` also gives `""` for a missing
            ' attribute, so a missing phrase never returns `Nothing`.
            If node Is Nothing Then Return ""
            Return node.GetAttribute(attr)
        End Function

        Public Function Phrase(ByVal id As String) As String
            ' The id is lower-cased before matching. For example, `Phrase("Login")` queries
            ' `/ew-language/global/phrase[@id='login']`.
            Return Value("/ew-language/global/phrase[@id='" & id.ToLower() & "']", "value")
        End Function

        Public Function TablePhrase(ByVal tblVar As String, ByVal id As String) As String
            Return Value("/ew-language/project/table[@id='" & tblVar.ToLower() & "']/phrase[@id='" & id.ToLower() & "']", "value")
        End Function

        Public Function FieldPhrase(ByVal tblVar As String, ByVal fldVar As String, ByVal id As String) As String
            ' Looks a phrase up under its table and field. For example, `FieldPhrase("Users",
            ' "FullName", "FldCaption")` matches table id `users` and field id `fullname`.
            Return Value("/ew-language/project/table[@id='" & tblVar.ToLower() & "']/field[@id='" & fldVar.ToLower() & "']/phrase[@id='" & id.ToLower() & "']", "value")
        End Function
    End Class

    '
    ' Field class
    '
    Public Class cField
        ''' <summary>
        ''' `FldVar` is the name in code and the key in `cTable.Fields`; `FldName` is the database
        ''' column.
        ''' </summary>
        Public TblVar As String
        Public FldVar As String
        Public FldName As String
        Public Visible As Boolean = True
        Public [ReadOnly] As Boolean = False
        ''' <summary>
        ''' Can be set on its own. Setting it does not change the stored database value behind
        ''' `DbValue`.
        ''' </summary>
        Public CurrentValue As Object
        Public SessionValue As Object
        Public ViewValue As Object
        Public EditValue As Object
        Public CustomMsg As String = ""
        Public CellCssClass As String = ""
        Public ViewCustomAttributes As String = ""
        Public EditCustomAttributes As String = ""
        Public LinkCustomAttributes As String = ""
        Public HrefValue As String = ""
        Public TooltipValue As String = ""
        Public CellAttrs As New OrderedDictionary
        Public ViewAttrs As New OrderedDictionary
        Public EditAttrs As New OrderedDictionary
        Private m_DbValue As Object

        Public Sub New(ByVal sTblVar As String, ByVal sFldVar As String, ByVal sFldName As String)
            TblVar = sTblVar
            FldVar = sFldVar
            FldName = sFldName
        End Sub

        ' Field expression in SQL
        Public ReadOnly Property FldExpression() As String
            Get
                ' Brackets allow names with spaces or reserved words; for example, `Name` becomes
                ' `[Name]`.
                Return "[" & FldName & "]"
            End Get
        End Property

        Public ReadOnly Property FldCaption() As String
            Get
                ' Needs `Language` to be set for the current request.
                Return Language.FieldPhrase(TblVar, FldVar, "FldCaption")
            End Get
        End Property

        ' Database value; also becomes the current value
        Public Property DbValue() As Object
            Get
                Return m_DbValue
            End Get
            Set(ByVal v As Object)
                ' Loading a value overwrites `CurrentValue` too, so any edited value is lost when
                ' `DbValue` is set again.
                m_DbValue = v
                CurrentValue = v
            End Set
        End Property

        ' Sort order ("ASC", "DESC" or ""), kept in session
        Public Property Sort() As String
            Get
                ' The key includes the table and field, for example
                ' `Travel_System_Centralized_Users_UserID_Sort`. A missing entry reads as `""`.
                Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & FldVar & "_Sort"))
            End Get
            Set(ByVal v As String)
                ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & FldVar & "_Sort") = v
            End Set
        End Property

        Public ReadOnly Property ListViewValue() As String
            Get
                ' `&nbsp;` keeps an empty table cell from collapsing. Other values are returned
                ' without HTML encoding.
                If ew_Empty(ViewValue) Then Return "&nbsp;"
                Return Convert.ToString(ViewValue)
            End Get
        End Property

        Public ReadOnly Property CellAttributes() As String
            Get
                ' Cells use `CellCssClass` as their class and take no custom string; view and edit
                ' attributes take custom strings and no class.
                Return ew_Attrs(CellAttrs, CellCssClass, "")
            End Get
        End Property

        Public ReadOnly Property ViewAttributes() As String
            Get
                Return ew_Attrs(ViewAttrs, "", ViewCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property EditAttributes() As String
            Get
                Return ew_Attrs(EditAttrs, "", EditCustomAttributes)
            End Get
        End Property

        Public Sub ResetAttrs()
            ' Clears the class and the attribute dictionaries but leaves the custom attribute
            ' strings as they are.
            CellCssClass = ""
            CellAttrs.Clear()
            ViewAttrs.Clear()
            EditAttrs.Clear()
        End Sub
    End Class

    '
    ' Table class
    '
    Public Class cTable
        Implements IDisposable
        Public TableVar As String
        Public SqlFrom As String
        ''' <summary>
        ''' Keyed by `FldVar` and kept in the order the fields were added, which is the order
        ''' `ResetAttrs` and `UpdateSort` visit them.
        ''' </summary>
        Public Fields As New OrderedDictionary
        ''' <summary>
        ''' Set by `AddField` to the first field added. `KeyFilter`, `GetKeyFilter` and `Delete`
        ''' need it to be non-`Nothing`.
        ''' </summary>
        Public KeyField As cField
        Public CurrentFilter As String = ""
        Public CurrentAction As String = ""
        Public SendEmail As Boolean
        Public CancelMessage As String = ""
        Public Export As String = ""
        Public ExportAll As Boolean = True
        Public AllowAddDeleteRow As Boolean = True
        Public GridAddRowCount As Integer = 5
        Public UseTokenInUrl As Boolean = False
        Public RowType As Integer
        Public CssClass As String = ""
        Public RowAttrs As New OrderedDictionary
        Public TableCustomInnerHtml As String = ""

        Public Sub New(ByVal sTableVar As String, ByVal sSqlFrom As String)
            TableVar = sTableVar
            SqlFrom = sSqlFrom
        End Sub

        ' Add a field (the first one added is the key)
        Protected Function AddField(ByVal sFldVar As String, Optional ByVal sFldName As String = Nothing) As cField
            ' Without a column name, the column is named the same as the variable.
            Dim fld As New cField(TableVar, sFldVar, If(sFldName, sFldVar))
            ' `OrderedDictionary.Add` throws if the same `FldVar` is added twice.
            Fields.Add(sFldVar, fld)
            If KeyField Is Nothing Then KeyField = fld
            Return fld
        End Function

        Public ReadOnly Property TableCaption() As String
            Get
                Return Language.TablePhrase(TableVar, "TblCaption")
            End Get
        End Property

        Public ReadOnly Property ReturnUrl() As String
            Get
                ' For example, table `Users` gives `Userslist.aspx`.
                Return TableVar & "list.aspx"
            End Get
        End Property

        Public ReadOnly Property RowAttributes() As String
            Get
                Return ew_Attrs(RowAttrs, CssClass, "")
            End Get
        End Property

        Public Sub ResetAttrs()
            CssClass = ""
            RowAttrs.Clear()
            ' Also resets every field, so one call clears all the row and cell attributes.
            For Each fld As cField In Fields.Values
                fld.ResetAttrs()
            Next
        End Sub

        Private Function Where(ByVal sFilter As String) As String
            ' An empty filter gives no WHERE clause at all, rather than an empty `WHERE`.
            If ew_Empty(sFilter) Then Return ""
            Return " WHERE " & sFilter
        End Function

        ' SQL for the current filter
        Public ReadOnly Property SQL() As String
            Get
                ' For example, `Users` with the filter `[UserID] = 3` gives `SELECT * FROM
                ' [dbo].[Users] WHERE [UserID] = 3`.
                Return "SELECT * FROM " & SqlFrom & Where(CurrentFilter)
            End Get
        End Property

        ' ORDER BY clause of the list, kept in session
        Public Property SessionOrderBy() As String
            Get
                Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_OrderBy"))
            End Get
            Set(ByVal v As String)
                ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_OrderBy") = v
            End Set
        End Property

        Public ReadOnly Property ListSQL() As String
            Get
                Dim s As String = SQL
                ' The ORDER BY comes from the session, so a sort chosen with `UpdateSort` applies
                ' to later requests too.
                If ew_NotEmpty(SessionOrderBy) Then s &= " ORDER BY " & SessionOrderBy
                Return s
            End Get
        End Property

        Public ReadOnly Property SelectCountSQL() As String
            Get
                Return "SELECT COUNT(*) FROM " & SqlFrom & Where(CurrentFilter)
            End Get
        End Property

        ' Filter for the key field's current value
        Public ReadOnly Property KeyFilter() As String
            Get
                ' `CLng` converts the current value: 42 gives `[UserID] = 42`, `Nothing` gives `=
                ' 0`, and non-numeric text throws `InvalidCastException`.
                Return KeyField.FldExpression & " = " & CLng(KeyField.CurrentValue)
            End Get
        End Property

        ' Record keys: several key_m values, or the key field's own parameter
        Public Function GetRecordKeys() As ArrayList
            Dim arKeys As New ArrayList
            Dim Request As HttpRequest = HttpContext.Current.Request
            ' Sources are tried in order: posted `key_m`, then `key_m` in the query, then a single
            ' parameter named after the key field, such as `?UserID=5`.
            If Request.Form.GetValues("key_m") IsNot Nothing Then
                arKeys.AddRange(Request.Form.GetValues("key_m"))
            ElseIf Request.QueryString.GetValues("key_m") IsNot Nothing Then
                arKeys.AddRange(Request.QueryString.GetValues("key_m"))
            ElseIf ew_NotEmpty(ew_Get(KeyField.FldVar)) Then
                arKeys.Add(ew_Get(KeyField.FldVar))
            End If
            Return arKeys
        End Function

        ' Filter for the record keys; keys that are not numbers are left out
        Public Function GetKeyFilter() As String
            Dim sFilter As String = ""
            Dim n As Long
            For Each key As Object In GetRecordKeys()
                ' Keys `"3"`, `"x"` and `"7"` give `([UserID] = 3) OR ([UserID] = 7)`. With no
                ' numeric keys the result is `""`.
                If Long.TryParse(Convert.ToString(key), n) Then
                    If sFilter <> "" Then sFilter &= " OR "
                    sFilter &= "(" & KeyField.FldExpression & " = " & n & ")"
                End If
            Next
            Return sFilter
        End Function

        ' Sort URL of a field ("" when the list is exported)
        Public Function SortUrl(ByVal fld As cField) As String
            If ew_NotEmpty(Export) Then Return ""
            ' `&amp;` is used because the URL goes into an HTML attribute. The link asks for the
            ' opposite order: ASC becomes DESC, and DESC or unsorted becomes ASC.
            Return ew_CurrentPage() & "?order=" & HttpUtility.UrlEncode(fld.FldVar) & "&amp;ordertype=" & If(fld.Sort = "ASC", "DESC", "ASC")
        End Function

        ' Sort by a field: ordertype, else toggle; other fields are unsorted
        Public Sub UpdateSort(ByVal ofld As cField)
            ' `ew_Get` never returns `Nothing`, and upper-casing accepts `desc` and `Desc` alike.
            Dim sSortType As String = ew_Get("ordertype").ToUpper()
            ' Any other `ordertype`, including a missing one, toggles the field's stored order.
            If sSortType <> "ASC" AndAlso sSortType <> "DESC" Then sSortType = If(ofld.Sort = "ASC", "DESC", "ASC")
            ' Only one field keeps a sort order, so only one column shows as sorted.
            For Each fld As cField In Fields.Values
                fld.Sort = ""
            Next
            ofld.Sort = sSortType
            ' Stored as text such as `[FullName] DESC`, which `ListSQL` appends after ORDER BY.
            SessionOrderBy = ofld.FldExpression & " " & sSortType
        End Sub

        ' Insert the fields' current values (empty values as NULL), return False on failure
        Public Function Insert(ByVal rs As OrderedDictionary) As Boolean
            Dim sNames As String = "", sValues As String = ""
            Dim values As New ArrayList
            For Each name As String In rs.Keys
                ' In a single-line If, both statements after the colon are conditional, so
                ' separators are added only from the second column onward.
                If sNames <> "" Then sNames &= ", " : sValues &= ", "
                ' Column names come from the keys; values go through positional parameters. For
                ' example, `{Title:"A", Show:""}` gives `([Title], [Show]) VALUES (@p0, @p1)`, and
                ' `Show` is sent as NULL.
                sNames &= "[" & name & "]"
                sValues &= "@p" & values.Count
                values.Add(rs(name))
            Next
            ' True when at least one row was inserted. The insert runs on the request's `Conn`,
            ' inside its open transaction if there is one.
            Return Conn.Execute("INSERT INTO " & SqlFrom & " (" & sNames & ") VALUES (" & sValues & ")", values.ToArray()) > 0
        End Function

        ' Delete a row by its key
        Public Sub Delete(ByVal row As OrderedDictionary)
            ' The key is read by column name (`FldName`), matching the keys that
            ' `cConnection.GetRow` builds. If no row matches, nothing is deleted and no error is
            ' raised.
            Conn.Execute("DELETE FROM " & SqlFrom & " WHERE " & KeyField.FldExpression & " = @p0", row(KeyField.FldName))
        End Sub

        ' Recordset Selecting event
        Public Sub Recordset_Selecting(ByRef filter As String)
        End Sub

        ' Recordset Selected event
        Public Sub Recordset_Selected(ByVal rs As SqlDataReader)
        End Sub

        ' Row_Selecting event
        Public Sub Row_Selecting(ByRef filter As String)
        End Sub

        ' Row Selected event
        Public Sub Row_Selected(ByVal rs As OrderedDictionary)
        End Sub

        ' Row Rendering event
        Public Sub Row_Rendering()
        End Sub

        ' Row Rendered event
        Public Sub Row_Rendered()
        End Sub

        ' Row Inserting event
        Public Function Row_Inserting(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary) As Boolean
            ' By default the insert is allowed.
            Return True
        End Function

        ' Row Inserted event
        Public Sub Row_Inserted(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
        End Sub

        ' Row Deleting event
        Public Function Row_Deleting(ByVal rs As OrderedDictionary) As Boolean
            ' By default the delete is allowed.
            Return True
        End Function

        ' Row Deleted event
        Public Sub Row_Deleted(ByVal rs As OrderedDictionary)
        End Sub

        ''' <summary>
        ''' Nothing to release, because the connection belongs to `Conn` and not to the table.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Class
