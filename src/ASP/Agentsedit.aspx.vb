' Renders the admin page for editing one Agents record inside the shared master page. The first
' instance in the process records the page's string resource and file dependency list in shared
' fields. FrameworkInitialize then points each instance at that resource and builds a control tree
' whose Content template gets a render delegate. At render time __RenderContent mixes fixed slices
' of the resource with per-field output: a client-side required-field script, a title and back
' link, one table row per visible field, and a submit button. Posted field names use an x_ prefix,
' and the script looks up the same names through fobj.elements.
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI

Namespace ASP

    ''' <summary>
    ''' Page class served for the ~/Admin/Agentsedit.aspx path; it inherits the page logic from
    ''' Global.Agentsedit and adds construction, control-tree building and markup rendering.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class Agentsedit
        Inherits Global.Agentsedit

        ''' <summary>
        ''' Set to True once the first instance has filled the two shared fields below, so later
        ''' instances reuse them instead of reading the resource and building the dependency list
        ''' again.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Page string resource shared by all instances; FrameworkInitialize passes it to
        ''' SetStringResourcePointer so the WriteUTF8ResourceString calls can copy slices from it.
        ''' </summary>
        Private Shared __stringResource As Object

        ''' <summary>
        ''' Wrapped dependency list built once from the six paths in the constructor and attached to
        ''' each instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Runs for every request instance, and the path and script timeout are set each time; only
        ''' the first instance in the process fills the shared fields.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Admin/Agentsedit.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' An upper bound of 5 gives six slots, indexes 0 to 5, one for each file the page
                ' is built from: the page, the menu control, the master page and their code files.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/Agentsedit.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/Agentsedit.aspx.vb"
                ' Wraps the paths so AddWrappedFileDependencies can register them on each
                ' instance, which makes the framework treat the page as dependent on these files.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds and is set on each construction, before the
            ' request is processed.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Build method for the Content template; instead of adding child controls, it attaches
        ''' __RenderContent as the container's render delegate, so that method writes all of the
        ''' content markup directly.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole content area in document order, so the sequence of writes is the markup
        ''' itself, and moving a write moves that piece of HTML or script. Fixed text comes from
        ''' WriteUTF8ResourceString(offset, length) slices of the page resource, with dynamic values
        ''' written in between. Each field row appears only when its Visible flag is set, and rows
        ''' use the ids r_Name and el_Name and the input name x_Name.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            Me.WriteUTF8ResourceString(__w, 12775, 801, True)
            ' The preceding fixed slice ends inside a JavaScript string literal, which the next
            ' fixed text closes with its leading quote and parenthesis. The AgentID error message
            ' therefore goes through ew_JsEncode2 before it is written.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(Agents.AgentID.FldErrMsg))
            ' Each required check looks up the element "x" + infix + "_Field". If that element has
            ' no value, the check returns ew_OnError with the localized EnterRequiredField phrase
            ' followed by the JS-encoded caption. AgentName_Unused and CountryID are checked this
            ' way, which matches the FieldRequiredIndicator shown on their rows.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_AgentName_Unused""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(Agents.AgentName_Unused.FldCaption))
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_CountryID""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(Agents.CountryID.FldCaption))
            Me.WriteUTF8ResourceString(__w, 13576, 1107, True)
            __w.Write(vbCrLf & "Agents_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 14683, 447, True)
            ' The title is the Edit phrase, a non-breaking space, the TblTypeVIEW phrase and the
            ' table caption, followed by a paragraph linking back to Agents.ReturnUrl.
            __w.Write(Language.Phrase("Edit"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeVIEW"))
            __w.Write(Agents.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(Agents.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ' Header and message output are requested at this point in the sequence, between the
            ' back link and the field table.
            Agents_edit.ShowPageHeader()
            Agents_edit.ShowMessage()
            Me.WriteUTF8ResourceString(__w, 15130, 420, True)
            ' AgentID is shown read-only: its EditValue goes into a div, and the current value
            ' travels back in a hidden x_AgentID input. That value is HTML-encoded because it sits
            ' inside an attribute.
            If Agents.AgentID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_AgentID""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.AgentID.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.AgentID.CellAttributes)
                __w.Write("><span id=""el_AgentID"">" & vbCrLf & "<div")
                __w.Write(Agents.AgentID.ViewAttributes)
                __w.Write(">")
                __w.Write(Agents.AgentID.EditValue)
                __w.Write("</div>" & vbCrLf & "<input type=""hidden"" name=""x_AgentID"" id=""x_AgentID"" value=""")
                __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(Agents.AgentID.CurrentValue))
                __w.Write(""" />" & vbCrLf & "</span>")
                __w.Write(Agents.AgentID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.AgentName_Unused.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_AgentName_Unused""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.AgentName_Unused.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.AgentName_Unused.CellAttributes)
                ' Text inputs write EditValue straight into the value attribute and then append
                ' EditAttributes inside the same tag. The maxlength differs per field, for example
                ' 500 here and 150 for Phone and Fax.
                __w.Write("><span id=""el_AgentName_Unused"">" & vbCrLf & "<input type=""text"" name=""x_AgentName_Unused"" id=""x_AgentName_Unused"" size=""30"" maxlength=""500"" value=""")
                __w.Write(Agents.AgentName_Unused.EditValue)
                __w.Write("""")
                __w.Write(Agents.AgentName_Unused.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.AgentName_Unused.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.CountryID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_CountryID""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.CountryID.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.CountryID.CellAttributes)
                ' CountryID is a select whose options come from EditValue when it is an ArrayList;
                ' otherwise the select is written with no options.
                __w.Write("><span id=""el_CountryID"">" & vbCrLf & "<select id=""x_CountryID"" name=""x_CountryID""")
                __w.Write(Agents.CountryID.EditAttributes)
                __w.Write(">" & vbCrLf)
                emptywrk = True
                If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(Agents.CountryID.EditValue) Then
                    alwrk = CType(Agents.CountryID.EditValue, ArrayList)
                    ' Each list entry is an OrderedDictionary whose item 0 is the option value and
                    ' item 1 its display text, and both are HTML-encoded. An option gets selected
                    ' when ew_SameStr matches item 0 against CurrentValue: with CurrentValue 4 and
                    ' rows (3, A) and (4, B), only the second option is written with selected.
                    For rowIndex As Integer = 0 To alwrk.Count - 1
                        odwrk = CType(alwrk(rowIndex), OrderedDictionary)
                        If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), Agents.CountryID.CurrentValue) Then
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
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(odwrk(1)))
                        __w.Write(vbCrLf & "</option>" & vbCrLf)
                    Next
                End If
                ' The select is closed whether or not any option was written.
                __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
                __w.Write(Agents.CountryID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.Phone.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Phone""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.Phone.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.Phone.CellAttributes)
                __w.Write("><span id=""el_Phone"">" & vbCrLf & "<input type=""text"" name=""x_Phone"" id=""x_Phone"" size=""30"" maxlength=""150"" value=""")
                __w.Write(Agents.Phone.EditValue)
                __w.Write("""")
                __w.Write(Agents.Phone.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.Phone.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.Fax.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Fax""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.Fax.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.Fax.CellAttributes)
                __w.Write("><span id=""el_Fax"">" & vbCrLf & "<input type=""text"" name=""x_Fax"" id=""x_Fax"" size=""30"" maxlength=""150"" value=""")
                __w.Write(Agents.Fax.EditValue)
                __w.Write("""")
                __w.Write(Agents.Fax.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.Fax.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.zEmail.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_zEmail""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.zEmail.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.zEmail.CellAttributes)
                __w.Write("><span id=""el_zEmail"">" & vbCrLf & "<input type=""text"" name=""x_zEmail"" id=""x_zEmail"" size=""30"" maxlength=""50"" value=""")
                __w.Write(Agents.zEmail.EditValue)
                __w.Write("""")
                __w.Write(Agents.zEmail.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.zEmail.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.WebSite.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_WebSite""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.WebSite.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.WebSite.CellAttributes)
                __w.Write("><span id=""el_WebSite"">" & vbCrLf & "<input type=""text"" name=""x_WebSite"" id=""x_WebSite"" size=""30"" maxlength=""100"" value=""")
                __w.Write(Agents.WebSite.EditValue)
                __w.Write("""")
                __w.Write(Agents.WebSite.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.WebSite.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.HotLine.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_HotLine""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.HotLine.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.HotLine.CellAttributes)
                __w.Write("><span id=""el_HotLine"">" & vbCrLf & "<input type=""text"" name=""x_HotLine"" id=""x_HotLine"" size=""30"" maxlength=""10"" value=""")
                __w.Write(Agents.HotLine.EditValue)
                __w.Write("""")
                __w.Write(Agents.HotLine.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.HotLine.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.SenderEmail.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_SenderEmail""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.SenderEmail.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.SenderEmail.CellAttributes)
                __w.Write("><span id=""el_SenderEmail"">" & vbCrLf & "<input type=""text"" name=""x_SenderEmail"" id=""x_SenderEmail"" size=""30"" maxlength=""50"" value=""")
                __w.Write(Agents.SenderEmail.EditValue)
                __w.Write("""")
                __w.Write(Agents.SenderEmail.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.SenderEmail.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.SenderName.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_SenderName""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.SenderName.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.SenderName.CellAttributes)
                __w.Write("><span id=""el_SenderName"">" & vbCrLf & "<input type=""text"" name=""x_SenderName"" id=""x_SenderName"" size=""30"" maxlength=""50"" value=""")
                __w.Write(Agents.SenderName.EditValue)
                __w.Write("""")
                __w.Write(Agents.SenderName.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.SenderName.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If Agents.BCC.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_BCC""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.BCC.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.BCC.CellAttributes)
                __w.Write("><span id=""el_BCC"">" & vbCrLf & "<input type=""text"" name=""x_BCC"" id=""x_BCC"" size=""30"" maxlength=""500"" value=""")
                __w.Write(Agents.BCC.EditValue)
                __w.Write("""")
                __w.Write(Agents.BCC.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.BCC.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' GoogleMap uses a textarea, so its EditValue is written between the tags rather than
            ' into a value attribute, and EditAttributes go on the opening tag.
            If Agents.GoogleMap.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_GoogleMap""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.GoogleMap.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.GoogleMap.CellAttributes)
                __w.Write("><span id=""el_GoogleMap"">" & vbCrLf & "<textarea name=""x_GoogleMap"" id=""x_GoogleMap"" cols=""30"" rows=""5""")
                __w.Write(Agents.GoogleMap.EditAttributes)
                __w.Write(">")
                __w.Write(Agents.GoogleMap.EditValue)
                __w.Write("</textarea>" & vbCrLf & "</span>")
                __w.Write(Agents.GoogleMap.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Show is a checkbox that posts the value 1. An unchecked box sends no x_Show field at
            ' all in the form post.
            If Agents.Show.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Show""")
                __w.Write(Agents.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(Agents.Show.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(Agents.Show.CellAttributes)
                __w.Write("><span id=""el_Show"">" & vbCrLf)
                ' selwrk is shared with the CountryID loop, so both branches assign it; otherwise
                ' a leftover selected attribute from the select could land on the checkbox. The
                ' box is pre-checked only when ew_SameStr matches CurrentValue with "1".
                If AspNetMaker9_Travel_System_Centralized.ew_SameStr(Agents.Show.CurrentValue, "1") Then
                    selwrk = " checked=""checked"""
                Else
                    selwrk = ""
                End If
                __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show"" id=""x_Show"" value=""1""")
                __w.Write(selwrk)
                __w.Write(Agents.Show.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(Agents.Show.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Closes the field table, its wrapping div and the outer layout table. It then writes
            ' the btnAction submit button, whose caption comes from ew_BtnCaption applied to the
            ' EditBtn phrase, and ends the form.
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("EditBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' Footer output is requested after the form closes and before the trailing startup
            ' script block.
            Agents_edit.ShowPageFooter()
            ' The script block holds only commented-out placeholder lines, so it runs nothing.
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        ''' <summary>
        ''' Prepares the page before content is rendered: it sets code page 65001 (UTF-8) for the
        ''' response, the master page and the culture, and registers the Content template. The
        ''' template builder calls __BuildControlContent when the master page instantiates the
        ''' matching placeholder.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As Agentsedit)
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            ' Adds a literal newline as the page's own parsed child after the template has been
            ' registered.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        ''' <summary>
        ''' Order matters here. The string resource pointer must be set before the tree is built and
        ''' rendered, because __RenderContent copies its fixed markup from that resource. The shared
        ''' dependency list is attached to this instance afterwards.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        ''' <summary>
        ''' Returns a fixed hash constant for this page type, which the framework uses to identify
        ''' it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 2063704007
        End Function

        ''' <summary>
        ''' Passes the request straight to the base Page pipeline, which runs initialization,
        ''' control-tree building and rendering.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class
End Namespace
