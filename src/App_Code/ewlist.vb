Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Pager item (a button of the pager)
    '
    Public Class cPagerItem
        ''' <summary>
        ''' 1-based index of the first record on the page this button leads to; the pager builds
        ''' each button from StartRec, PageSize and TotalRecs.
        ''' </summary>
        Public Start As Integer
        Public Enabled As Boolean

        Public Sub New(ByVal iStart As Integer, ByVal bEnabled As Boolean)
            Start = iStart
            Enabled = bEnabled
        End Sub
    End Class

    '
    ' Previous/next pager
    '
    Public Class cPrevNextPager
        Public FirstButton, PrevButton, NextButton, LastButton As cPagerItem
        Public FromIndex, ToIndex, RecordCount, PageSize, CurrentPage, PageCount As Integer

        Public Sub New(ByVal StartRec As Integer, ByVal DisplayRecs As Integer, ByVal TotalRecs As Integer)
            RecordCount = TotalRecs
            ' Clamped to at least 1 so that the integer divisions below never divide by zero; a
            ' DisplayRecs of 0 or less gives one record per page.
            PageSize = Math.Max(DisplayRecs, 1)
            FromIndex = StartRec
            ' For example, StartRec 21 with a page size of 10 and 25 records gives a ToIndex of 25
            ' instead of 30.
            ToIndex = Math.Min(StartRec + PageSize - 1, TotalRecs)
            ' With the same numbers, (21 - 1) \ 10 + 1 = 3.
            CurrentPage = (StartRec - 1) \ PageSize + 1
            ' With 25 records, (24 \ 10) + 1 = 3 pages. With 0 records, VB's \ rounds toward zero,
            ' so -1 \ 10 is 0 and PageCount is still 1.
            PageCount = (TotalRecs - 1) \ PageSize + 1
            Dim iLastStart As Integer = (PageCount - 1) * PageSize + 1
            FirstButton = New cPagerItem(1, CurrentPage > 1)
            ' Clamped to 1 when StartRec is not on a page boundary. For example, StartRec 5 with a
            ' page size of 10 gives 1, not -5.
            PrevButton = New cPagerItem(Math.Max(StartRec - PageSize, 1), CurrentPage > 1)
            ' The start is not clamped, so on the last page it can point past RecordCount; the
            ' Enabled flag is what marks it unusable.
            NextButton = New cPagerItem(StartRec + PageSize, CurrentPage < PageCount)
            LastButton = New cPagerItem(iLastStart, CurrentPage < PageCount)
        End Sub
    End Class

    '
    ' List option (a cell of a list row, or an export link)
    '
    Public Class cListOption
        Public Name As String
        Public Visible As Boolean = True
        Public OnLeft As Boolean = False
        Public Header As String = ""
        Public Body As String = ""

        Public Sub New(ByVal sName As String)
            Name = sName
        End Sub
    End Class

    '
    ' List options
    '
    Public Class cListOptions
        ''' <summary>
        ''' OrderedDictionary keeps insertion order, so Render writes options in the order they were
        ''' added. Adding a name twice throws ArgumentException.
        ''' </summary>
        Public Items As New Collections.Specialized.OrderedDictionary

        Public Function Add(ByVal Name As String) As cListOption
            Dim item As New cListOption(Name)
            Items.Add(Name, item)
            Return item
        End Function

        Default Public ReadOnly Property Item(ByVal Name As String) As cListOption
            Get
                ' Returns Nothing for a name that was never added.
                Return Items(Name)
            End Get
        End Property

        Public Sub HideAllOptions()
            For Each item As cListOption In Items.Values
                item.Visible = False
            Next
        End Sub

        '
        ' Render the options: part "header" or "body"; pos "left" or "right" as table cells,
        ' none as links side by side
        '
        Public Sub Render(ByVal Part As String, Optional ByVal Pos As String = "")
            For Each item As cListOption In Items.Values
                If Not item.Visible Then Continue For
                Dim s As String = If(Part = "header", item.Header, item.Body)
                ' With no Pos, every visible option is written inline, each followed by two
                ' non-breaking spaces.
                If Pos = "" Then
                    ew_Write(s & "&nbsp;&nbsp;")
                ElseIf item.OnLeft = (Pos = "left") Then
                    ew_Write(vbCrLf & vbTab & vbTab & "<td style=""white-space: nowrap;"">" & s & "</td>")
                End If
            Next
        End Sub
    End Class
End Class
