' Renders a read-only view of one UploadFiles record inside the admin master page. The record has
' six fields, and each is shown as a caption and value row only when visible. Permission-gated
' add, edit and delete links sit above the table. The first instance fills two shared fields: the
' string resource and the wrapped file dependencies. FrameworkInitialize then points the page at
' that resource and builds the control tree, which hooks __RenderContent into the master page's
' Content placeholder. When UploadFiles.Export holds a value, the scripts and navigation links are
' left out, leaving the title, the table and the footer.
Imports System.Web
Imports System.Web.UI

Namespace ASP
    ''' <summary>
    ''' The members the markup uses (UploadFiles, UploadFiles_view, Security and Language) are not
    ''' declared here, so they resolve through the base page Global.UploadFilesview or its scope.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class UploadFilesview
        Inherits Global.UploadFilesview

        ''' <summary>
        ''' Shared across instances: once this is True, later instances skip reading the resource
        ''' and wrapping the dependencies.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Handed to SetStringResourcePointer in FrameworkInitialize so that
        ''' WriteUTF8ResourceString can copy slices of it into the output.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the six dependency paths below, registered again on every instance in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/admin/UploadFilesview.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(5) gives an upper bound of 5, so the array holds six slots, indexes 0
                ' to 5, one for each assignment below.
                Dim dependencies As String() = New String(5) {}
                dependencies(0) = "~/admin/UploadFilesview.aspx"
                dependencies(1) = "~/admin/ewmenu.ascx"
                dependencies(2) = "~/admin/ewmenu.ascx.vb"
                dependencies(3) = "~/admin/masterpage.master"
                dependencies(4) = "~/admin/masterpage.master.vb"
                dependencies(5) = "~/admin/UploadFilesview.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout counts seconds, so 30,000,000 is about 347 days (30,000,000 / 86,400 ≈
            ' 347.2); it is set on every construction, not only the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            ' The content control holds no child controls and instead draws itself by calling
            ' __RenderContent with its own writer at render time.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the HTML in document order: the optional validation script, the title with export
        ''' options, the action links, the field table, the footer, and a closing script.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf)
            ' ew_Empty on UploadFiles.Export gates the script blocks and the navigation links, so
            ' an export request gets only the title, the table and the footer.
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(UploadFiles.Export) Then
                Me.WriteUTF8ResourceString(__w, 7517, 544, True)
                __w.Write(vbCrLf & "UploadFiles_view.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
                Me.WriteUTF8ResourceString(__w, 8061, 342, True)
            End If
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
            ' The title joins the View phrase, a non-breaking space, the table-type phrase and the
            ' table caption.
            __w.Write(Language.Phrase("View"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(UploadFiles.TableCaption)
            __w.Write(vbCrLf & "&nbsp;&nbsp;")
            ' The export options are written by ExportOptions.Render with the "body" argument, not
            ' through __w.
            UploadFiles_view.ExportOptions.Render("body")
            __w.Write(vbCrLf & "</p>" & vbCrLf)
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(UploadFiles.Export) Then
                __w.Write(vbCrLf & "<p class=""aspnetmaker"">" & vbCrLf & "<a href=""")
                __w.Write(UploadFiles_view.ListUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("BackToList"))
                __w.Write("</a>&nbsp;" & vbCrLf)
                ' The add, edit and delete links each appear only when the matching Security flag
                ' is true, while the back-to-list link is written whenever no export is under way.
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a href=""")
                    __w.Write(UploadFiles_view.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("ViewPageAddLink"))
                    __w.Write("</a>&nbsp;" & vbCrLf)
                End If
                If Security.CanEdit Then
                    __w.Write(vbCrLf & "<a href=""")
                    __w.Write(UploadFiles_view.EditUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("ViewPageEditLink"))
                    __w.Write("</a>&nbsp;" & vbCrLf)
                End If
                If Security.CanDelete Then
                    __w.Write(vbCrLf & "<a href=""")
                    __w.Write(UploadFiles_view.DeleteUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("ViewPageDeleteLink"))
                    __w.Write("</a>&nbsp;" & vbCrLf)
                End If
            End If
            __w.Write(vbCrLf & "</p>" & vbCrLf)
            ' The page header and the message come from UploadFiles_view after the links and
            ' before any field row.
            UploadFiles_view.ShowPageHeader()
            UploadFiles_view.ShowMessage()
            __w.Write(vbCrLf & "<p />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable"">" & vbCrLf)
            ' Each field row is emitted only when that field's Visible is true, so a hidden field
            ' leaves no empty row; every row reuses UploadFiles.RowAttributes.
            If UploadFiles.zUpload.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_zUpload""")
                __w.Write(UploadFiles.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(UploadFiles.zUpload.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(UploadFiles.zUpload.CellAttributes)
                __w.Write(">" & vbCrLf)
                ' The upload value is wrapped in a link when ew_NotEmpty finds link attributes and
                ' is plain text otherwise; in both branches a DBNull DbValue writes nothing,
                ' leaving an empty cell.
                If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(UploadFiles.zUpload.LinkAttributes) Then
                    If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                        __w.Write(vbCrLf & "<a")
                        __w.Write(UploadFiles.zUpload.LinkAttributes)
                        __w.Write(">")
                        __w.Write(UploadFiles.zUpload.ViewValue)
                        __w.Write("</a>" & vbCrLf)
                    End If
                Else
                    If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                        __w.Write(UploadFiles.zUpload.ViewValue)
                        __w.Write(vbCrLf)
                    End If
                End If
                __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Unlike zUpload, the remaining five fields wrap ViewValue in a div carrying
            ' ViewAttributes and write it without any DBNull check.
            If UploadFiles.Title.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Title""")
                __w.Write(UploadFiles.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(UploadFiles.Title.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(UploadFiles.Title.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(UploadFiles.Title.ViewAttributes)
                __w.Write(">")
                __w.Write(UploadFiles.Title.ViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If UploadFiles.UserID_Add.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Add""")
                __w.Write(UploadFiles.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(UploadFiles.UserID_Add.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(UploadFiles.UserID_Add.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(UploadFiles.UserID_Add.ViewAttributes)
                __w.Write(">")
                __w.Write(UploadFiles.UserID_Add.ViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If UploadFiles.Date_Add.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Date_Add""")
                __w.Write(UploadFiles.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(UploadFiles.Date_Add.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(UploadFiles.Date_Add.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(UploadFiles.Date_Add.ViewAttributes)
                __w.Write(">")
                __w.Write(UploadFiles.Date_Add.ViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If UploadFiles.UserID_Edit.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Edit""")
                __w.Write(UploadFiles.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(UploadFiles.UserID_Edit.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(UploadFiles.UserID_Edit.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(UploadFiles.UserID_Edit.ViewAttributes)
                __w.Write(">")
                __w.Write(UploadFiles.UserID_Edit.ViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If UploadFiles.Date_Edit.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Date_Edit""")
                __w.Write(UploadFiles.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(UploadFiles.Date_Edit.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(UploadFiles.Date_Edit.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(UploadFiles.Date_Edit.ViewAttributes)
                __w.Write(">")
                __w.Write(UploadFiles.Date_Edit.ViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf)
            ' The footer follows the closed table, so it sits below every field row.
            UploadFiles_view.ShowPageFooter()
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(UploadFiles.Export) Then
                ' This script block holds only commented placeholder lines and is skipped during
                ' export like the other scripts.
                __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As UploadFilesview)
            ' 65001 is the UTF-8 code page, which matches the UTF-8 slices that
            ' WriteUTF8ResourceString emits.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Binds __BuildControlContent as the template for the placeholder named Content, which
            ' is how the field table reaches the master page's layout.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            ' A literal newline is the page's only direct child; all visible output arrives
            ' through the master page and the Content template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The string resource pointer is set before the tree is built so that
            ' __RenderContent's WriteUTF8ResourceString calls have data to read.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -136307117
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Passes straight to the base handler, whose page lifecycle calls FrameworkInitialize
            ' and later renders through __RenderContent.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
