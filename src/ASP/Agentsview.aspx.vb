' Renders a read-only detail view of one Agents record inside the admin master page, with a title,
' action links, a field table and a footer. The constructor sets the page path and fills three
' shared fields once: a literal-markup string resource and a list of six file dependencies.
' FrameworkInitialize then points the page at that resource, builds the control tree and registers
' the dependencies. BuildControlTree plugs a "Content" template into the master page, and that
' template's builder makes RenderContent write the whole body straight to the output. The value of
' Agents.Export decides whether scripts and navigation links appear, and each field row is written
' only when that field is Visible.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI

Namespace ASP
''' <summary>
''' All record data, captions and permissions come through Agents, Agents_view, Language and
''' Security, and none of them is declared in this class.
''' </summary>
<CompilerGlobalScope()>
Public Class Agentsview
    Inherits Global.Agentsview

    ''' <summary>
    ''' Shared by every instance, so the resource and dependency setup in the constructor runs only
    ''' on the first construction in the application domain, and later pages reuse the cached
    ''' objects.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Read once and then handed to SetStringResourcePointer in FrameworkInitialize, so each
    ''' WriteUTF8ResourceString call in RenderContent can copy a slice of it by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped form of the six dependency paths, built once in the constructor and added to every
    ''' instance in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' Set on every instance, outside the once-only block, because it belongs to the instance
        ' rather than to the shared cache.
        Me.AppRelativeVirtualPath = "~/admin/Agentsview.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' The bound 5 gives six slots, 0 through 5, one per path below, so adding a dependency
            ' means raising the bound as well.
            Dim dependencies(5) As String
            dependencies(0) = "~/admin/Agentsview.aspx"
            dependencies(1) = "~/admin/ewmenu.ascx"
            dependencies(2) = "~/admin/ewmenu.ascx.vb"
            dependencies(3) = "~/admin/masterpage.master"
            dependencies(4) = "~/admin/masterpage.master.vb"
            dependencies(5) = "~/admin/Agentsview.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set last, after both shared objects are assigned, so a later construction never
            ' skips setup while either one is still empty.
            __initialized = True
        End If
        ' ScriptTimeout is in seconds, so 30000000 is about 347 days (30000000 / 86400 ≈ 347.2);
        ' it is set again on every construction.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildControlContent(ByVal ctrl As Control)
        ' Adds no child controls; it installs RenderContent as the container's render delegate, so
        ' the body is written directly when the Content region renders.
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderContent))
    End Sub

    ''' <summary>
    ''' Writes markup in a fixed order: optional script, title, links, header and message, field
    ''' grid, footer, optional script. An empty Agents.Export means a normal browser view; any other
    ''' value drops the scripts and the navigation links but still writes the title and the grid.
    ''' </summary>
    Private Sub RenderContent(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        writer.Write(vbCrLf)
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(Agents.Export) Then
            ' The offset/length pairs are tied to the resource read in the constructor: 19905 +
            ' 509 = 20414, which is where the slice at the next WriteUTF8ResourceString call
            ' starts, so the two slices are adjacent in the resource and the JavaScript line below
            ' is written between them.
            Me.WriteUTF8ResourceString(writer, 19905, 509, True)
            writer.Write(vbCrLf & "Agents_view.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(writer, 20414, 332, True)
        End If
        ' The caption text is the "View" phrase, a non-breaking space, then the "TblTypeVIEW"
        ' phrase followed directly by TableCaption with no separator between them.
        writer.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        writer.Write(Language.Phrase("View"))
        writer.Write("&nbsp;")
        writer.Write(Language.Phrase("TblTypeVIEW"))
        writer.Write(Agents.TableCaption)
        writer.Write(vbCrLf & "&nbsp;&nbsp;")
        ' Called in the middle of the title paragraph and given only the string "body", with no
        ' writer.
        Agents_view.ExportOptions.Render("body")
        writer.Write(vbCrLf & "</p>" & vbCrLf)
        ' Back-to-list is always linked in a browser view; Add, Edit and Delete each depend on
        ' their own Security flag, so a user with only edit rights gets Back and Edit.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(Agents.Export) Then
            writer.Write(vbCrLf & "<p class=""aspnetmaker"">" & vbCrLf & "<a href=""")
            writer.Write(Agents_view.ListUrl)
            writer.Write(""">")
            writer.Write(Language.Phrase("BackToList"))
            writer.Write("</a>&nbsp;" & vbCrLf)
            If Security.CanAdd Then
                writer.Write(vbCrLf & "<a href=""")
                writer.Write(Agents_view.AddUrl)
                writer.Write(""">")
                writer.Write(Language.Phrase("ViewPageAddLink"))
                writer.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanEdit Then
                writer.Write(vbCrLf & "<a href=""")
                writer.Write(Agents_view.EditUrl)
                writer.Write(""">")
                writer.Write(Language.Phrase("ViewPageEditLink"))
                writer.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanDelete Then
                writer.Write(vbCrLf & "<a href=""")
                writer.Write(Agents_view.DeleteUrl)
                writer.Write(""">")
                writer.Write(Language.Phrase("ViewPageDeleteLink"))
                writer.Write("</a>&nbsp;" & vbCrLf)
            End If
        End If
        writer.Write(vbCrLf & "</p>" & vbCrLf)
        ' Header and message come before the grid, so any status message appears above the record.
        Agents_view.ShowPageHeader()
        Agents_view.ShowMessage()
        ' Opens four nested containers (outer grid table, its row and cell, the middle panel div,
        ' the inner ewTable); the closing write after the last row mirrors them in reverse.
        writer.Write(vbCrLf & "<p />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable"">" & vbCrLf)
        ' Every plain row follows one pattern: row id "r_" plus the field name, the shared
        ' RowAttributes, a header cell holding FldCaption, then ViewValue inside a div carrying
        ' ViewAttributes. When Visible is false the whole row is skipped, so the table lists only
        ' the visible fields, always in this order.
        If Agents.AgentID.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_AgentID""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.AgentID.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.AgentID.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.AgentID.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.AgentID.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Same plain pattern; turning Visible off removes the row entirely, not just its value.
        If Agents.AgentName_Unused.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_AgentName_Unused""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.AgentName_Unused.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.AgentName_Unused.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.AgentName_Unused.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.AgentName_Unused.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.CountryID.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_CountryID""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.CountryID.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.CountryID.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.CountryID.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.CountryID.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.Phone.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Phone""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.Phone.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.Phone.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.Phone.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.Phone.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.Fax.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Fax""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.Fax.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.Fax.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.Fax.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.Fax.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Unlike the plain rows, the value is wrapped in an anchor when LinkAttributes is
        ' non-empty, and written as bare text followed by a line break otherwise.
        If Agents.zEmail.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_zEmail""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.zEmail.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.zEmail.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.zEmail.ViewAttributes)
            writer.Write(">" & vbCrLf)
            ' ew_NotEmpty is the only test, so any non-empty attribute string produces a link,
            ' whatever it holds.
            If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(Agents.zEmail.LinkAttributes) Then
                writer.Write(vbCrLf & "<a")
                writer.Write(Agents.zEmail.LinkAttributes)
                writer.Write(">")
                writer.Write(Agents.zEmail.ViewValue)
                writer.Write("</a>" & vbCrLf)
            Else
                writer.Write(Agents.zEmail.ViewValue)
                writer.Write(vbCrLf)
            End If
            writer.Write(vbCrLf & "</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Same link rule as zEmail: an anchor only when LinkAttributes is non-empty.
        If Agents.WebSite.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_WebSite""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.WebSite.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.WebSite.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.WebSite.ViewAttributes)
            writer.Write(">" & vbCrLf)
            If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(Agents.WebSite.LinkAttributes) Then
                writer.Write(vbCrLf & "<a")
                writer.Write(Agents.WebSite.LinkAttributes)
                writer.Write(">")
                writer.Write(Agents.WebSite.ViewValue)
                writer.Write("</a>" & vbCrLf)
            Else
                writer.Write(Agents.WebSite.ViewValue)
                writer.Write(vbCrLf)
            End If
            writer.Write(vbCrLf & "</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.HotLine.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_HotLine""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.HotLine.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.HotLine.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.HotLine.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.HotLine.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.SenderEmail.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_SenderEmail""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.SenderEmail.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.SenderEmail.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.SenderEmail.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.SenderEmail.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.SenderName.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_SenderName""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.SenderName.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.SenderName.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.SenderName.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.SenderName.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.BCC.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_BCC""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.BCC.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.BCC.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.BCC.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.BCC.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.GoogleMap.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_GoogleMap""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.GoogleMap.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.GoogleMap.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.GoogleMap.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.GoogleMap.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Rendered as a disabled checkbox instead of a div. It is checked only when the string
        ' form of CurrentValue is exactly "1": 1 or "1" give "1" and check it, while True gives
        ' "True" and Nothing gives an empty string, and both leave it unchecked.
        If Agents.Show.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Show""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.Show.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.Show.CellAttributes)
            writer.Write(">" & vbCrLf)
            If Convert.ToString(Agents.Show.CurrentValue) = "1" Then
                writer.Write(vbCrLf & "<input type=""checkbox"" value=""")
                ' ViewValue goes into the value attribute here, not into visible text, so it is
                ' not shown on the page.
                writer.Write(Agents.Show.ViewValue)
                writer.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            Else
                writer.Write(vbCrLf & "<input type=""checkbox"" value=""")
                writer.Write(Agents.Show.ViewValue)
                writer.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            End If
            ' Closes only the cell and the row, because this branch opens no div.
            writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The remaining rows use the plain pattern with no link or checkbox handling.
        If Agents.UserID_Add.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Add""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.UserID_Add.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.UserID_Add.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.UserID_Add.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.UserID_Add.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.Date_Add.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Date_Add""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.Date_Add.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.Date_Add.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.Date_Add.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.Date_Add.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.UserID_Edit.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Edit""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.UserID_Edit.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.UserID_Edit.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.UserID_Edit.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.UserID_Edit.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Agents.Date_Edit.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Date_Edit""")
            writer.Write(Agents.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(Agents.Date_Edit.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(Agents.Date_Edit.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(Agents.Date_Edit.ViewAttributes)
            writer.Write(">")
            writer.Write(Agents.Date_Edit.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Closes, in reverse, the inner table, the panel div, the outer cell and row, and the
        ' outer table opened before the first row.
        writer.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf)
        ' Footer follows the grid and is written in both browser and export views.
        Agents_view.ShowPageFooter()
        ' Written only in a browser view; the script holds nothing but comments, so it has no
        ' effect until code is added inside it.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(Agents.Export) Then writer.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal ctrl As Agentsview)
        ' 65001 is the UTF-8 code page, which matches the UTF-8 resource slices RenderContent
        ' writes.
        ctrl.CodePage = 65001
        ' Resolved relative to the page's folder, so it is ~/admin/masterpage.master, the same
        ' file listed among the dependencies.
        ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The name "Content" must match a ContentPlaceHolder id in the master page; the template
        ' is only built when that region is instantiated, which then installs RenderContent.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContent)))
        Dim parser As IParserAccessor = ctrl
        ' A bare line break is the page's only direct child, because all visible markup comes from
        ' the Content template.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' Base initialisation runs first. The resource pointer is set next, so it is in place
        ' before anything renders, and the dependencies are added last.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed constant, identical for every instance and not derived from any page state.
        Return 1258655844
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Adds nothing of its own: the base runs the page life cycle, during which the Content
        ' template renders through RenderContent.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
