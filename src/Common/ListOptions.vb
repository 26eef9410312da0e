Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' One option of a list row (view/edit/delete link) or of the export links
    Public Class cListOption
        Public Name As String
        Public Body As String = ""
        Public CssStyle As String = ""
        Public Visible As Boolean = True
        Public OnLeft As Boolean = False

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>
    ''' The options of a list row, rendered as table cells ("td"), or links such as the export
    ''' options, rendered in one element (e.g. "span") with a separator.
    ''' </summary>
    Public Class cListOptions
        Public Items As New List(Of cListOption)
        Public Tag As String = "td"
        Public Separator As String = ""

        Public Function Add(ByVal name As String) As cListOption
            Dim item As New cListOption(name)
            Items.Add(item)
            Return item
        End Function

        Public Function GetItem(ByVal name As String) As cListOption
            Return Items.Find(Function(i) i.Name = name)
        End Function

        Public Sub HideAllOptions()
            For Each item As cListOption In Items
                item.Visible = False
            Next
        End Sub

        ' Clears the bodies before a row is rendered
        Public Sub LoadDefault()
            For Each item As cListOption In Items
                item.Body = ""
            Next
        End Sub

        Public Sub Render(ByVal part As String, Optional ByVal pos As String = "")
            Dim visible As List(Of cListOption) = Items.FindAll(Function(i) i.Visible AndAlso (pos = "" OrElse i.OnLeft = (pos = "left")))
            If Tag = "td" Then
                For Each item As cListOption In visible
                    Dim style As String = If(item.CssStyle <> "", " style=""" & item.CssStyle & """", "")
                    ew_Write("<td" & style & ">" & If(part = "header", "&nbsp;", item.Body) & "</td>")
                Next
            ElseIf visible.Count > 0 Then
                ew_Write("<" & Tag & ">" & String.Join(Separator, visible.ConvertAll(Function(i) i.Body).ToArray()) & "</" & Tag & ">")
            End If
        End Sub
    End Class

    ' A pager button: whether it can be clicked and the record it starts at
    Public Class cPagerButton
        Public Enabled As Boolean
        Public Start As Integer

        Public Sub New(ByVal enabled As Boolean, ByVal start As Integer)
            Me.Enabled = enabled
            Me.Start = start
        End Sub
    End Class

    ''' <summary>
    ''' First/previous/next/last pager for records StartRec .. StartRec + DisplayRecs - 1 of
    ''' TotalRecs.
    ''' </summary>
    Public Class cPrevNextPager
        Public FirstButton, PrevButton, NextButton, LastButton As cPagerButton
        Public CurrentPage, PageCount, FromIndex, ToIndex, RecordCount As Integer

        Public Sub New(ByVal startRec As Integer, ByVal displayRecs As Integer, ByVal totalRecs As Integer)
            RecordCount = Math.Max(totalRecs, 0)
            If displayRecs <= 0 Then displayRecs = Math.Max(RecordCount, 1)
            FromIndex = startRec
            ToIndex = Math.Min(startRec + displayRecs - 1, RecordCount)
            CurrentPage = (startRec - 1) \ displayRecs + 1
            PageCount = (RecordCount + displayRecs - 1) \ displayRecs
            Dim lastStart As Integer = (PageCount - 1) * displayRecs + 1
            FirstButton = New cPagerButton(startRec > 1, 1)
            PrevButton = New cPagerButton(startRec > 1, Math.Max(startRec - displayRecs, 1))
            NextButton = New cPagerButton(startRec + displayRecs <= RecordCount, startRec + displayRecs)
            LastButton = New cPagerButton(startRec < lastStart, lastStart)
        End Sub
    End Class
End Class
