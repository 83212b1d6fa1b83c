' Defines the concrete page class for the admin upload-record edit form, deriving from
' Global.UploadFilesedit, which supplies UploadFiles, UploadFiles_edit and Language.
' FrameworkInitialize builds the control tree: it attaches masterpage.master and registers a
' "Content" template whose build step installs __RenderContent as that control's render delegate.
' __RenderContent then writes the form. It interleaves fixed UTF-8 resource slices with
' field-driven markup for CompanyID, zUpload and Title, then adds a hidden UploadID and the submit
' button. The shared fields cache the resource and dependency data after the first construction.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class UploadFilesedit
        Inherits Global.UploadFilesedit

        ''' <summary>
        ''' Set after the first constructor run so that later instances reuse the cached resource
        ''' and dependency objects.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Assigned before the shared caches are filled, on every construction.
            Me.AppRelativeVirtualPath = "~/Admin/UploadFilesedit.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' A bound of 5 gives six slots, indices 0 to 5, one per source file the page
                ' depends on.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/UploadFilesedit.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/UploadFilesedit.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds and is reassigned by every instance.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole content area in order. The resource slices are contiguous: 0+828=828,
        ''' 828+1276=2104, 2104+457=2561, and the last slice starts at 2561 for 470 bytes, so each
        ''' offset continues where the previous slice ended.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            Me.WriteUTF8ResourceString(__w, 0, 828, True)
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(UploadFiles.CompanyID.FldCaption))
            Me.WriteUTF8ResourceString(__w, 828, 1276, True)
            __w.Write(vbCrLf & "UploadFiles_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 2104, 457, True)
            __w.Write(Language.Phrase("Edit"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(UploadFiles.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(UploadFiles.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ' Header and message output come from UploadFiles_edit, between the go-back link and
            ' the next resource slice.
            UploadFiles_edit.ShowPageHeader()
            UploadFiles_edit.ShowMessage()
            Me.WriteUTF8ResourceString(__w, 2561, 470, True)
            ' Each field row is emitted only when its Visible flag is set, so hidden fields leave
            ' no row in the table.
            If UploadFiles.CompanyID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_CompanyID""")
                __w.Write(UploadFiles.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(UploadFiles.CompanyID.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(UploadFiles.CompanyID.CellAttributes)
                __w.Write("><span id=""el_CompanyID"">" & vbCrLf & "<select id=""x_CompanyID"" name=""x_CompanyID""")
                __w.Write(UploadFiles.CompanyID.EditAttributes)
                __w.Write(">" & vbCrLf)
                emptywrk = True
                ' Options are written only when EditValue is an ArrayList; otherwise the select is
                ' rendered with no options.
                If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(UploadFiles.CompanyID.EditValue) Then
                    alwrk = CType(UploadFiles.CompanyID.EditValue, ArrayList)
                    For i As Integer = 0 To alwrk.Count - 1
                        ' Each entry is read positionally: index 0 is the option value and index 1
                        ' the displayed text.
                        odwrk = CType(alwrk(i), System.Collections.Specialized.OrderedDictionary)
                        ' The option matching CurrentValue gets selected. For example, if
                        ' CurrentValue is 7 and the entries hold 3 and 7, only the second option
                        ' is marked selected.
                        If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), UploadFiles.CompanyID.CurrentValue) Then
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
                __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
                __w.Write(UploadFiles.CompanyID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If UploadFiles.zUpload.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_zUpload""")
                __w.Write(UploadFiles.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(UploadFiles.zUpload.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(UploadFiles.zUpload.CellAttributes)
                __w.Write("><span id=""el_zUpload"">" & vbCrLf & "<div id=""old_x_zUpload"">" & vbCrLf)
                ' Whether a stored file is present is judged by DbValue not being DBNull. With
                ' link attributes the stored value is wrapped in an anchor; without them it is
                ' written as plain text.
                If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(UploadFiles.zUpload.LinkAttributes) Then
                    If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                        __w.Write(vbCrLf & "<a")
                        __w.Write(UploadFiles.zUpload.LinkAttributes)
                        __w.Write(">")
                        __w.Write(UploadFiles.zUpload.EditValue)
                        __w.Write("</a>" & vbCrLf)
                    End If
                Else
                    If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                        __w.Write(UploadFiles.zUpload.EditValue)
                        __w.Write(vbCrLf)
                    End If
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "<div id=""new_x_zUpload"">" & vbCrLf)
                ' With a stored file, the user chooses Keep (1, preselected), Remove (2) or
                ' Replace (3).
                If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                    __w.Write(vbCrLf & "<label><input type=""radio"" name=""a_zUpload"" id=""a_zUpload"" value=""1"" checked=""checked"">")
                    __w.Write(Language.Phrase("Keep"))
                    __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_zUpload"" id=""a_zUpload"" value=""2"">")
                    __w.Write(Language.Phrase("Remove"))
                    __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_zUpload"" id=""a_zUpload"" value=""3"">")
                    __w.Write(Language.Phrase("Replace"))
                    __w.Write("</label><br />" & vbCrLf)
                Else
                    ' Without a stored file, only the replace action (3) exists, so it is sent as
                    ' a hidden field.
                    __w.Write(vbCrLf & "<input type=""hidden"" name=""a_zUpload"" id=""a_zUpload"" value=""3"">" & vbCrLf)
                End If
                ' This must be set before EditAttributes is written below, or the file input would
                ' lack the handler. Choosing a file checks the third a_zUpload radio, Replace.
                ' When only the hidden input exists, a_zUpload[2] is undefined and the guard skips
                ' the assignment.
                UploadFiles.zUpload.EditAttrs("onchange") = "if (this.form.a_zUpload[2]) this.form.a_zUpload[2].checked=true;"
                __w.Write(vbCrLf & "<input type=""file"" name=""x_zUpload"" id=""x_zUpload"" size=""30""")
                __w.Write(UploadFiles.zUpload.EditAttributes)
                __w.Write(">" & vbCrLf & "</div>" & vbCrLf & "</span>")
                __w.Write(UploadFiles.zUpload.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If UploadFiles.Title.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Title""")
                __w.Write(UploadFiles.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(UploadFiles.Title.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(UploadFiles.Title.CellAttributes)
                __w.Write("><span id=""el_Title"">" & vbCrLf & "<input type=""text"" name=""x_Title"" id=""x_Title"" size=""30"" maxlength=""200"" value=""")
                __w.Write(UploadFiles.Title.EditValue)
                __w.Write("""")
                __w.Write(UploadFiles.Title.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(UploadFiles.Title.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' The record key travels back in a hidden field, HTML-encoded from its CurrentValue.
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<input type=""hidden"" name=""x_UploadID"" id=""x_UploadID"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(UploadFiles.UploadID.CurrentValue))
            __w.Write(""" />" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("EditBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            UploadFiles_edit.ShowPageFooter()
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As UploadFilesedit)
            ' Code page 65001 is UTF-8, which matches the UTF-8 resource slices written during
            ' rendering.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' The delegate runs later, when the master page instantiates the "Content"
            ' placeholder.
            Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value rather than one computed from the instance.
            Return -180999734
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
