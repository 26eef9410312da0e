' Renders the edit form for one CompanyBranchDictionary record inside the admin master page. The
' form has client-side required-field checks, a read-only DictionaryID row, a hidden BranchID, a
' language drop-down, two textareas and a submit button. The constructor sets the page's virtual
' path; on the first instance only, it loads the shared string resource and six file dependencies
' into shared fields. FrameworkInitialize then points the page at that resource, builds the
' control tree and attaches the dependencies. The control tree sets UTF-8, sets the master page
' and registers a template for the "Content" placeholder. That template installs RenderContent,
' which writes all form markup at render time from the CompanyBranchDictionary field objects and
' Language phrases.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI

Namespace ASP
    <CompilerGlobalScope>
    Public Class CompanyBranchDictionaryedit
        Inherits Global.CompanyBranchDictionaryedit

        ''' <summary>
        ''' Set by the first constructed instance so that later instances reuse __stringResource and
        ''' __fileDependencies instead of reading them again.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's stored markup text; RenderContent writes slices of it by offset and
        ''' length once FrameworkInitialize has set it as the resource pointer.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the six paths listed in the constructor, reattached to every instance in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/admin/CompanyBranchDictionaryedit.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' VB array bounds are inclusive, so New String(5) gives six slots, indices 0 to 5,
                ' one per dependency below.
                Dim dependencies As String() = New String(5) {}
                dependencies(0) = "~/admin/CompanyBranchDictionaryedit.aspx"
                dependencies(1) = "~/admin/ewmenu.ascx"
                dependencies(2) = "~/admin/ewmenu.ascx.vb"
                dependencies(3) = "~/admin/masterpage.master"
                dependencies(4) = "~/admin/masterpage.master.vb"
                dependencies(5) = "~/admin/CompanyBranchDictionaryedit.aspx.vb"
                ' Changes to any of these files (the page, its code file, the menu control and the
                ' master page with their code) invalidate the page.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds and is set on every instance, not only the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <DebuggerNonUserCode>
        Private Sub BuildControlContent(ctrl As Control)
            ' Defers all markup to render time, so the field objects read in RenderContent must
            ' already be loaded when the page renders.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderContent))
        End Sub

        Private Sub RenderContent(writer As HtmlTextWriter, parameterContainer As Control)
            ' The stored slices are contiguous: 15905 + 913 = 16818, 16818 + 1124 = 17942 and
            ' 17942 + 481 = 18423, so markup from the resource alternates with the dynamic writes
            ' in between.
            Me.WriteUTF8ResourceString(writer, 15905, 913, True)
            ' Captions land inside JavaScript string literals in the validation script, so they
            ' are JS-encoded rather than HTML-encoded.
            writer.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyBranchDictionary.LanguageID.FldCaption))
            ' Builds the client check for the zName field: if the element exists and ew_HasValue
            ' reports it empty, ew_OnError stops submission with the "EnterRequiredField" phrase,
            ' " - " and the caption written next.
            writer.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_zName""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            writer.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyBranchDictionary.zName.FldCaption))
            ' Same required check for Address; the infix variable in the script prefixes "x", so
            ' the element names match x_zName and x_Address written below.
            writer.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Address""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            writer.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyBranchDictionary.Address.FldCaption))
            Me.WriteUTF8ResourceString(writer, 16818, 1124, True)
            ' Turns on the required-field checks emitted above for this form's client object.
            writer.Write(vbCrLf & "CompanyBranchDictionary_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(writer, 17942, 481, True)
            writer.Write(Language.Phrase("Edit"))
            writer.Write("&nbsp;")
            writer.Write(Language.Phrase("TblTypeTABLE"))
            writer.Write(CompanyBranchDictionary.TableCaption)
            writer.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            writer.Write(CompanyBranchDictionary.ReturnUrl)
            writer.Write(""">")
            writer.Write(Language.Phrase("GoBack"))
            writer.Write("</a></p>" & vbCrLf)
            ' Called after the "go back" link markup and before the form table markup from the
            ' next resource slice.
            CompanyBranchDictionary_edit.ShowPageHeader()
            CompanyBranchDictionary_edit.ShowMessage()
            Me.WriteUTF8ResourceString(writer, 18423, 488, True)
            ' DictionaryID is shown as text only; the hidden x_DictionaryID input carries the
            ' HTML-encoded current value so the record key posts back with the form.
            If CompanyBranchDictionary.DictionaryID.Visible Then
                writer.Write(vbCrLf & vbTab & "<tr id=""r_DictionaryID""")
                writer.Write(CompanyBranchDictionary.RowAttributes)
                writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                writer.Write(CompanyBranchDictionary.DictionaryID.FldCaption)
                writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                writer.Write(CompanyBranchDictionary.DictionaryID.CellAttributes)
                writer.Write("><span id=""el_DictionaryID"">" & vbCrLf & "<div")
                writer.Write(CompanyBranchDictionary.DictionaryID.ViewAttributes)
                writer.Write(">")
                writer.Write(CompanyBranchDictionary.DictionaryID.EditValue)
                writer.Write("</div>" & vbCrLf & "<input type=""hidden"" name=""x_DictionaryID"" id=""x_DictionaryID"" value=""")
                writer.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(CompanyBranchDictionary.DictionaryID.CurrentValue))
                writer.Write(""" />" & vbCrLf & "</span>")
                writer.Write(CompanyBranchDictionary.DictionaryID.CustomMsg)
                writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Both branches write a hidden x_BranchID holding the HTML-encoded current value,
            ' differing only in attribute order and tag closing, so BranchID is never editable
            ' here whether or not a session value is set.
            If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(CompanyBranchDictionary.BranchID.SessionValue) Then
                writer.Write(vbCrLf & "<input type=""hidden"" id=""x_BranchID"" name=""x_BranchID"" value=""")
                writer.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(CompanyBranchDictionary.BranchID.CurrentValue))
                writer.Write(""">" & vbCrLf)
            Else
                writer.Write(vbCrLf & "<input type=""hidden"" name=""x_BranchID"" id=""x_BranchID"" value=""")
                writer.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(CompanyBranchDictionary.BranchID.CurrentValue))
                writer.Write(""" />" & vbCrLf)
            End If
            If CompanyBranchDictionary.LanguageID.Visible Then
                writer.Write(vbCrLf & vbTab & "<tr id=""r_LanguageID""")
                writer.Write(CompanyBranchDictionary.RowAttributes)
                writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                writer.Write(CompanyBranchDictionary.LanguageID.FldCaption)
                writer.Write(Language.Phrase("FieldRequiredIndicator"))
                writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                writer.Write(CompanyBranchDictionary.LanguageID.CellAttributes)
                writer.Write("><span id=""el_LanguageID"">" & vbCrLf & "<select id=""x_LanguageID"" name=""x_LanguageID""")
                writer.Write(CompanyBranchDictionary.LanguageID.EditAttributes)
                writer.Write(">" & vbCrLf)
                ' Starts true and is cleared only when an option matches the current value.
                emptywrk = True
                ' Options are written only when EditValue is an ArrayList; otherwise the select is
                ' emitted with no options.
                If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(CompanyBranchDictionary.LanguageID.EditValue) Then
                    alwrk = CompanyBranchDictionary.LanguageID.EditValue
                    For wrkcntr As Integer = 0 To alwrk.Count - 1
                        ' Each entry is an OrderedDictionary whose index 0 is the option value and
                        ' index 1 its display text.
                        odwrk = CType(alwrk(wrkcntr), System.Collections.Specialized.OrderedDictionary)
                        ' Example: with current value "2" and entries (1, A) and (2, B), only the
                        ' second option gets selected="selected"; if nothing matches, no option is
                        ' marked.
                        If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), CompanyBranchDictionary.LanguageID.CurrentValue) Then
                            selwrk = " selected=""selected"""
                            emptywrk = False
                        Else
                            selwrk = ""
                        End If
                        writer.Write(vbCrLf & "<option value=""")
                        writer.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(odwrk(0)))
                        writer.Write("""")
                        writer.Write(selwrk)
                        writer.Write(">" & vbCrLf)
                        writer.Write(odwrk(1))
                        writer.Write(vbCrLf & "</option>" & vbCrLf)
                    Next
                End If
                writer.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
                writer.Write(CompanyBranchDictionary.LanguageID.CustomMsg)
                writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' zName and Address follow the same pattern: a caption with the required marker, then
            ' a textarea filled with EditValue, posted as x_zName and x_Address to match the
            ' client checks.
            If CompanyBranchDictionary.zName.Visible Then
                writer.Write(vbCrLf & vbTab & "<tr id=""r_zName""")
                writer.Write(CompanyBranchDictionary.RowAttributes)
                writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                writer.Write(CompanyBranchDictionary.zName.FldCaption)
                writer.Write(Language.Phrase("FieldRequiredIndicator"))
                writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                writer.Write(CompanyBranchDictionary.zName.CellAttributes)
                writer.Write("><span id=""el_zName"">" & vbCrLf & "<textarea name=""x_zName"" id=""x_zName"" cols=""35"" rows=""4""")
                writer.Write(CompanyBranchDictionary.zName.EditAttributes)
                writer.Write(">")
                writer.Write(CompanyBranchDictionary.zName.EditValue)
                writer.Write("</textarea>" & vbCrLf & "</span>")
                writer.Write(CompanyBranchDictionary.zName.CustomMsg)
                writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If CompanyBranchDictionary.Address.Visible Then
                writer.Write(vbCrLf & vbTab & "<tr id=""r_Address""")
                writer.Write(CompanyBranchDictionary.RowAttributes)
                writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                writer.Write(CompanyBranchDictionary.Address.FldCaption)
                writer.Write(Language.Phrase("FieldRequiredIndicator"))
                writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                writer.Write(CompanyBranchDictionary.Address.CellAttributes)
                writer.Write("><span id=""el_Address"">" & vbCrLf & "<textarea name=""x_Address"" id=""x_Address"" cols=""35"" rows=""4""")
                writer.Write(CompanyBranchDictionary.Address.EditAttributes)
                writer.Write(">")
                writer.Write(CompanyBranchDictionary.Address.EditValue)
                writer.Write("</textarea>" & vbCrLf & "</span>")
                writer.Write(CompanyBranchDictionary.Address.CustomMsg)
                writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Closes the field table and wrapping markup opened by the resource slice, then adds
            ' the submit button named btnAction.
            writer.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            writer.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("EditBtn")))
            writer.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' Called after the closing form tag, so its output follows the form.
            CompanyBranchDictionary_edit.ShowPageFooter()
            ' Empty startup script block holding only commented-out placeholders.
            writer.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(ctrl As CompanyBranchDictionaryedit)
            ' Code page 65001 is UTF-8, matching the UTF-8 resource slices written in
            ' RenderContent.
            ctrl.CodePage = 65001
            ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' The "Content" placeholder of the master page is filled by BuildControlContent, which
            ' installs RenderContent as its render method.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContent)))
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Must run before rendering, since every WriteUTF8ResourceString call reads from this
            ' pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Fixed value returned for this page type.
            Return -102173407
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
