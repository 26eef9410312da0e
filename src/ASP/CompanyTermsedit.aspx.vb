' Renders the edit form for one CompanyTerms record inside the admin master page and connects that
' rendering to the page lifecycle. The first page object constructed loads the string resource and
' the dependency list once and caches both in shared fields. FrameworkInitialize then points the
' page at that resource, builds the control tree that attaches the content template, and registers
' the dependencies. At render time __RenderContent mixes stored resource fragments with dynamic
' output: client-side required-field checks, a heading, one table row per visible field, a hidden
' key, an optional detail grid, and the submit button.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class CompanyTermsedit
        Inherits Global.CompanyTermsedit

        ''' <summary>
        ''' Shared flag that guards the one-time setup in the constructor; once it is True, later
        ''' instances reuse the cached resource and dependency list.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds the string resource read once in the constructor; FrameworkInitialize passes it to
        ''' SetStringResourcePointer so that WriteUTF8ResourceString can copy fragments from it by
        ''' offset and length.
        ''' </summary>
        Private Shared __stringResource As Object

        ''' <summary>
        ''' Wrapped form of the dependency paths, shared by every instance and registered in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/admin/CompanyTermsedit.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' Dim dependencies(5) gives six slots, indices 0 through 5: the page, the menu
                ' control, the master page, and the code file of each.
                Dim dependencies(5) As String
                dependencies(0) = "~/admin/CompanyTermsedit.aspx"
                dependencies(1) = "~/admin/ewmenu.ascx"
                dependencies(2) = "~/admin/ewmenu.ascx.vb"
                dependencies(3) = "~/admin/masterpage.master"
                dependencies(4) = "~/admin/masterpage.master.vb"
                dependencies(5) = "~/admin/CompanyTermsedit.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Runs on every construction, not just the first, so each instance gets the raised
            ' timeout; ScriptTimeout is measured in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
            ' Defers the content to render time: rather than adding child controls, the container
            ' calls __RenderContent when it renders.
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole content area in document order, so moving a write moves its HTML; the
        ''' resource calls supply static markup between the dynamic parts.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            Me.WriteUTF8ResourceString(__w, 9309, 835, True)
            ' The caption lands inside a JavaScript string left open by the preceding fragment and
            ' closed by the next write, which is why it is JavaScript-encoded rather than
            ' HTML-encoded.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyTerms.CompanyID.FldCaption))
            ' Each check finds the element by "x" plus infix plus the field name; if it has no
            ' value, the script returns ew_OnError with the translated required-field message
            ' followed by the caption.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Name_Unused""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyTerms.Name_Unused.FldCaption))
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_ApplicationIDs""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyTerms.ApplicationIDs.FldCaption))
            Me.WriteUTF8ResourceString(__w, 10144, 1113, True)
            ' Turns on the client-side required-field checks emitted above.
            __w.Write(vbCrLf & "CompanyTerms_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 11257, 459, True)
            ' The heading is the translated edit phrase, a non-breaking space, the translated
            ' table-type phrase and the table caption.
            __w.Write(Language.Phrase("Edit"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(CompanyTerms.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            ' ReturnUrl is HTML-encoded because it sits inside an href attribute.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(CompanyTerms.ReturnUrl))
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ' Called at this point so that any output they produce falls between the back link and
            ' the field table.
            CompanyTerms_edit.ShowPageHeader()
            CompanyTerms_edit.ShowMessage()
            Me.WriteUTF8ResourceString(__w, 11716, 444, True)
            ' Each field row appears only when its Visible flag is set, and its ids (r_, el_, x_
            ' plus the field name) are the names the validation script looks up.
            If CompanyTerms.CompanyID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_CompanyID""")
                __w.Write(CompanyTerms.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyTerms.CompanyID.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyTerms.CompanyID.CellAttributes)
                __w.Write("><span id=""el_CompanyID"">" & vbCrLf & "<select id=""x_CompanyID"" name=""x_CompanyID""")
                __w.Write(CompanyTerms.CompanyID.EditAttributes)
                __w.Write(">" & vbCrLf)
                ' emptywrk records whether any option matched the current value.
                emptywrk = True
                ' Options are written only when EditValue is an ArrayList; otherwise the select
                ' has no options. Each entry is read as a pair: element 0 is the stored value,
                ' element 1 the display text.
                If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(CompanyTerms.CompanyID.EditValue) Then
                    alwrk = CompanyTerms.CompanyID.EditValue
                    For i As Integer = 0 To alwrk.Count - 1
                        odwrk = alwrk(i)
                        ' Marks every option whose value ew_SameStr treats as equal to the field's
                        ' current value.
                        If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), CompanyTerms.CompanyID.CurrentValue) Then
                            selwrk = " selected=""selected"""
                            emptywrk = False
                        Else
                            selwrk = ""
                        End If
                        __w.Write(vbCrLf & "<option value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(odwrk(0)))
                        __w.Write("""")
                        __w.Write(selwrk)
                        __w.Write(">" & vbCrLf)
                        __w.Write(odwrk(1))
                        __w.Write(vbCrLf & "</option>" & vbCrLf)
                    Next
                End If
                __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
                __w.Write(CompanyTerms.CompanyID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If CompanyTerms.Name_Unused.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Name_Unused""")
                __w.Write(CompanyTerms.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyTerms.Name_Unused.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyTerms.Name_Unused.CellAttributes)
                __w.Write("><span id=""el_Name_Unused"">" & vbCrLf & "<input type=""text"" name=""x_Name_Unused"" id=""x_Name_Unused"" value=""")
                ' The text box is prefilled from EditValue, not CurrentValue.
                __w.Write(CompanyTerms.Name_Unused.EditValue)
                __w.Write("""")
                __w.Write(CompanyTerms.Name_Unused.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(CompanyTerms.Name_Unused.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If CompanyTerms.ApplicationIDs.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_ApplicationIDs""")
                __w.Write(CompanyTerms.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyTerms.ApplicationIDs.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyTerms.ApplicationIDs.CellAttributes)
                ' The hidden template div holds a single checkbox with a {value} placeholder; the
                ' visible list follows in dsl_x_ApplicationIDs, laid out eight per row.
                __w.Write("><span id=""el_ApplicationIDs"">" & vbCrLf & "<div id=""tp_x_ApplicationIDs"" class=""")
                __w.Write("ewTemplate")
                __w.Write("""><input type=""checkbox"" name=""x_ApplicationIDs"" id=""x_ApplicationIDs"" value=""{value}""")
                __w.Write(CompanyTerms.ApplicationIDs.EditAttributes)
                __w.Write(" /></div>" & vbCrLf & "<div id=""dsl_x_ApplicationIDs"" data-repeatcolumn=""8"" class=""ewItemList"">" & vbCrLf)
                emptywrk = True
                If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(CompanyTerms.ApplicationIDs.EditValue) Then
                    alwrk = CompanyTerms.ApplicationIDs.EditValue
                    ' The current value is a comma-separated list, so "2,5" splits into "2" and
                    ' "5", and an option is checked if its value matches any element; Exit For
                    ' stops at the first match.
                    armultiwrk = Convert.ToString(CompanyTerms.ApplicationIDs.CurrentValue).Split(New Char() {","c})
                    For j As Integer = 0 To alwrk.Count - 1
                        odwrk = alwrk(j)
                        selwrk = ""
                        For k As Integer = 0 To armultiwrk.GetUpperBound(0)
                            If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), armultiwrk(k)) Then
                                selwrk = " checked=""checked"""
                                emptywrk = False
                                Exit For
                            End If
                        Next
                        ' Called before and after each checkbox with the last index, the current
                        ' index, 8 columns, and 1 before the item or 2 after it, to wrap the list
                        ' into an eight-column layout; with 10 options the last index passed is 9.
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_RepeatColumnTable(alwrk.Count - 1, j, 8, 1))
                        __w.Write(vbCrLf & "<label><input type=""checkbox"" name=""x_ApplicationIDs"" id=""x_ApplicationIDs"" value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(odwrk(0)))
                        __w.Write("""")
                        __w.Write(selwrk)
                        __w.Write(CompanyTerms.ApplicationIDs.EditAttributes)
                        __w.Write(" />")
                        __w.Write(odwrk(1))
                        __w.Write("</label>" & vbCrLf)
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_RepeatColumnTable(alwrk.Count - 1, j, 8, 2))
                        __w.Write(vbCrLf)
                    Next
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</span>")
                __w.Write(CompanyTerms.ApplicationIDs.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Closes the field table and the outer layout, then writes the record key into a
            ' hidden field so that it travels with the form post.
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<input type=""hidden"" name=""x_CompanyTermsID"" id=""x_CompanyTermsID"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(CompanyTerms.CompanyTermsID.CurrentValue))
            __w.Write(""" />" & vbCrLf & "<p />" & vbCrLf)
            ' The detail grid is embedded only when the dictionary table is the current detail
            ' table and its DetailEdit is enabled.
            If CompanyTerms.CurrentDetailTable = "CompanyTermsDictionary" AndAlso CompanyTermsDictionary.DetailEdit Then
                __w.Write(vbCrLf & "<br />" & vbCrLf)
                Dim sDetailParms As String
                sDetailParms = CompanyTermsDictionary.DetailParms
                ' The grid's query string is the dictionary's own parameters plus its
                ' CompanyTermsID and the master's cancel state as 1 or 0; a key of 7 with no
                ' cancel appends &CompanyTermsID=7&mastereventcancelled=0.
                sDetailParms &= "&CompanyTermsID=" & AspNetMaker9_Travel_System_Centralized.ew_UrlEncode(CompanyTermsDictionary.CompanyTermsID.CurrentValue)
                sDetailParms &= "&mastereventcancelled=" & IIf(CompanyTerms.EventCancelled, "1", "0")
                ' Server.Execute runs the grid page within the current request, with line breaks
                ' written before and after the call.
                Me.Server.Execute("CompanyTermsDictionarygrid.aspx?" & sDetailParms)
                __w.Write(vbCrLf & "<br />" & vbCrLf)
            End If
            __w.Write(vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            ' The submit button's name, btnAction, is posted with the form, and its caption comes
            ' from the translated EditBtn phrase.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("EditBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' The footer is written after the form closes and before the startup script block.
            CompanyTerms_edit.ShowPageFooter()
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As CompanyTermsedit)
            ' Code page 65001 is UTF-8, which matches the UTF-8 resource writes.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' Registers the template for the master page placeholder named Content;
            ' __BuildControlContent runs when that template is instantiated.
            Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' Adds a line-break literal as the page's own child.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Must run before __BuildControlTree so that rendering can read fragments from the
            ' cached resource, starting at offset 0.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Registers the shared dependency list cached by the first constructor call.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value, so every instance reports the same type hash.
            Return 441590346
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Hands the request straight to the base class, which drives the page lifecycle,
            ' including FrameworkInitialize and rendering.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
