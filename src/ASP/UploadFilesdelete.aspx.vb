' Renders a delete-confirmation page for UploadFiles records inside the master page's "Content"
' region. The first construction caches the page's string resource and file dependencies in shared
' fields. FrameworkInitialize then points the page at that resource, builds the control tree and
' registers the dependencies. The content template installs __RenderContent as a render delegate,
' so the HTML is written straight to the writer at render time rather than through child controls.
' Rendering loads the records, lists each one's upload and title, and emits a form that posts the
' record keys back with a delete action.
Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class UploadFilesdelete
    Inherits Global.UploadFilesdelete

    ''' <summary>
    ''' Shared flag read by every instance, so the resource and dependency lookups in the
    ''' constructor run only on the first construction.
    ''' </summary>
    Private Shared __initialized As Boolean

    Private Shared __stringResource As Object

    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/admin/UploadFilesdelete.aspx"
        ' Later instances skip this block and reuse __stringResource and __fileDependencies from
        ' the first one.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(5) As String
            dependencies(0) = "~/admin/UploadFilesdelete.aspx"
            dependencies(1) = "~/admin/ewmenu.ascx"
            dependencies(2) = "~/admin/ewmenu.ascx.vb"
            dependencies(3) = "~/admin/masterpage.master"
            dependencies(4) = "~/admin/masterpage.master.vb"
            dependencies(5) = "~/admin/UploadFilesdelete.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is in seconds and is set on every construction, outside the one-time
        ' block.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
        ' The template does not add child controls; it makes the placeholder call __RenderContent
        ' when it renders.
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        ' Resource slices are consecutive: this one covers offsets 0 to 559, and the next one
        ' starts at 560 (0 + 560) and runs for 346 characters.
        Me.WriteUTF8ResourceString(__w, 0, 560, True)
        __w.Write(vbCrLf & "UploadFiles_delete.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 560, 346, True)
        UploadFiles_delete.Recordset = UploadFiles_delete.LoadRecordset()
        ' With no records, the recordset is closed before control passes to Page_Terminate with
        ' the list page's address.
        If UploadFiles_delete.TotalRecs <= 0 Then
            If UploadFiles_delete.Recordset IsNot Nothing Then
                UploadFiles_delete.Recordset.Close()
                UploadFiles_delete.Recordset.Dispose()
            End If
            UploadFiles_delete.Page_Terminate("UploadFileslist.aspx")
        End If
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        __w.Write(Language.Phrase("Delete"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(UploadFiles.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(UploadFiles.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        UploadFiles_delete.ShowPageHeader()
        UploadFiles_delete.ShowMessage()
        ' The hidden a_delete field carries the value D, which marks the post as the delete
        ' action.
        __w.Write(vbCrLf & "<form method=""post"">" & vbCrLf & "<p />" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""UploadFiles"" />" & vbCrLf & "<input type=""hidden"" name=""a_delete"" id=""a_delete"" value=""D"" />" & vbCrLf)
        Dim keyString As String
        For Each key As Object In UploadFiles_delete.RecKeys
            ' A composite key arrives as a string array and is joined with commas; for example
            ' {"3","7"} gives "3,7", and a scalar 5 gives "5".
            If IsArray(key) Then keyString = String.Join(",", CType(key, String())) Else keyString = Convert.ToString(key)
            ' Each selected record adds its own key_m field, so the post carries all the keys
            ' under one name. The value is HTML-encoded before it is written.
            __w.Write(vbCrLf & "<input type=""hidden"" name=""key_m"" id=""key_m"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(keyString))
            __w.Write(""" />" & vbCrLf)
        Next
        __w.Write(vbCrLf & "<table class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf)
        __w.Write(UploadFiles.TableCustomInnerHtml)
        __w.Write(vbCrLf & vbTab & "<thead>" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(UploadFiles.zUpload.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(UploadFiles.Title.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "</thead>" & vbCrLf & vbTab & "<tbody>" & vbCrLf)
        ' RecCnt starts at zero here and counts the rows actually read below.
        UploadFiles_delete.RecCnt = 0
        While UploadFiles_delete.Recordset.Read()
            UploadFiles_delete.RecCnt += 1
            ' Attributes are reset on every row so that row, cell and link attributes from the
            ' previous record do not carry over.
            UploadFiles.ResetAttrs()
            ' The view row type is set before LoadRowValues and RenderRow, so the field values
            ' they prepare are for display, not editing.
            UploadFiles.RowType = AspNetMaker9_Travel_System_Centralized.EW_ROWTYPE_VIEW
            UploadFiles_delete.LoadRowValues(UploadFiles_delete.Recordset)
            UploadFiles_delete.RenderRow()
            __w.Write(vbCrLf & vbTab & "<tr")
            __w.Write(UploadFiles.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(UploadFiles.zUpload.CellAttributes)
            __w.Write(">" & vbCrLf)
            ' The upload cell is wrapped in a link only when link attributes were set for this
            ' row; otherwise the plain list value is written.
            If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(UploadFiles.zUpload.LinkAttributes) Then
                ' A DBNull upload writes nothing, which leaves the cell empty.
                If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                    __w.Write(vbCrLf & "<a")
                    __w.Write(UploadFiles.zUpload.LinkAttributes)
                    __w.Write(">")
                    __w.Write(UploadFiles.zUpload.ListViewValue)
                    __w.Write("</a>" & vbCrLf)
                End If
            Else
                If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                    __w.Write(UploadFiles.zUpload.ListViewValue)
                    __w.Write(vbCrLf)
                End If
            End If
            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(UploadFiles.Title.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(UploadFiles.Title.ViewAttributes)
            __w.Write(">")
            __w.Write(UploadFiles.Title.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End While
        ' The recordset is closed only after every row has been written, since the loop reads from
        ' it directly.
        UploadFiles_delete.Recordset.Close()
        UploadFiles_delete.Recordset.Dispose()
        __w.Write(vbCrLf & vbTab & "</tbody>" & vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""Action"" id=""Action"" value=""")
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("DeleteBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        UploadFiles_delete.ShowPageFooter()
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As UploadFilesdelete)
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' Registers the content for the master page's "Content" placeholder, which is built lazily
        ' through __BuildControlContent.
        Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The resource pointer must be set before the tree is built, because __RenderContent
        ' writes its static HTML from this resource.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1757650957
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Delegates unchanged to the base page's request processing.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
