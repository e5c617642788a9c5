Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class ApplicationDetailsadd
        Inherits Global.ApplicationDetailsadd

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Admin/ApplicationDetailsadd.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/ApplicationDetailsadd.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/ApplicationDetailsadd.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            Me.WriteUTF8ResourceString(__w, 10288, 873, True)
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(ApplicationDetails.ApplicationID.FldCaption))
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Tittle_AR""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(ApplicationDetails.Tittle_AR.FldCaption))
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_TabName_AR""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(ApplicationDetails.TabName_AR.FldCaption))
            Me.WriteUTF8ResourceString(__w, 11161, 325, True)
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(ApplicationDetails.Sort.FldCaption))
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(ApplicationDetails.Sort.FldErrMsg))
            Me.WriteUTF8ResourceString(__w, 11486, 1118, True)
            __w.Write(vbCrLf & "ApplicationDetails_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 12604, 1333, True)
            __w.Write(Language.Phrase("Add"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(ApplicationDetails.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(ApplicationDetails.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ApplicationDetails_add.ShowPageHeader()
            ApplicationDetails_add.ShowMessage()
            Me.WriteUTF8ResourceString(__w, 13937, 481, True)
            If ApplicationDetails.ApplicationID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_ApplicationID""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.ApplicationID.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.ApplicationID.CellAttributes)
                __w.Write("><span id=""el_ApplicationID"">" & vbCrLf)
                If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(ApplicationDetails.ApplicationID.SessionValue) Then
                    __w.Write(vbCrLf & "<div")
                    __w.Write(ApplicationDetails.ApplicationID.ViewAttributes)
                    __w.Write(">")
                    __w.Write(ApplicationDetails.ApplicationID.ViewValue)
                    __w.Write("</div>" & vbCrLf & "<input type=""hidden"" id=""x_ApplicationID"" name=""x_ApplicationID"" value=""")
                    __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(ApplicationDetails.ApplicationID.CurrentValue))
                    __w.Write(""">" & vbCrLf)
                Else
                    __w.Write(vbCrLf & "<select id=""x_ApplicationID"" name=""x_ApplicationID""")
                    __w.Write(ApplicationDetails.ApplicationID.EditAttributes)
                    __w.Write(">" & vbCrLf)
                    emptywrk = True
                    If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(ApplicationDetails.ApplicationID.EditValue) Then
                        alwrk = CType(ApplicationDetails.ApplicationID.EditValue, ArrayList)
                        For i As Integer = 0 To alwrk.Count - 1
                            odwrk = CType(alwrk(i), OrderedDictionary)
                            If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), ApplicationDetails.ApplicationID.CurrentValue) Then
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
                    __w.Write(vbCrLf & "</select>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</span>")
                __w.Write(ApplicationDetails.ApplicationID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.Tittle_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Tittle_AR""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.Tittle_AR.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.Tittle_AR.CellAttributes)
                __w.Write("><span id=""el_Tittle_AR"">" & vbCrLf & "<input type=""text"" name=""x_Tittle_AR"" id=""x_Tittle_AR"" size=""85"" maxlength=""500"" value=""")
                __w.Write(ApplicationDetails.Tittle_AR.EditValue)
                __w.Write("""")
                __w.Write(ApplicationDetails.Tittle_AR.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.Tittle_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.Tittle_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Tittle_EN""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.Tittle_EN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.Tittle_EN.CellAttributes)
                __w.Write("><span id=""el_Tittle_EN"">" & vbCrLf & "<input type=""text"" name=""x_Tittle_EN"" id=""x_Tittle_EN"" size=""85"" maxlength=""500"" value=""")
                __w.Write(ApplicationDetails.Tittle_EN.EditValue)
                __w.Write("""")
                __w.Write(ApplicationDetails.Tittle_EN.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.Tittle_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.TabName_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_TabName_AR""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.TabName_AR.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.TabName_AR.CellAttributes)
                __w.Write("><span id=""el_TabName_AR"">" & vbCrLf & "<input type=""text"" name=""x_TabName_AR"" id=""x_TabName_AR"" size=""85"" maxlength=""100"" value=""")
                __w.Write(ApplicationDetails.TabName_AR.EditValue)
                __w.Write("""")
                __w.Write(ApplicationDetails.TabName_AR.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.TabName_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.TabName_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_TabName_EN""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.TabName_EN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.TabName_EN.CellAttributes)
                __w.Write("><span id=""el_TabName_EN"">" & vbCrLf & "<input type=""text"" name=""x_TabName_EN"" id=""x_TabName_EN"" size=""85"" maxlength=""100"" value=""")
                __w.Write(ApplicationDetails.TabName_EN.EditValue)
                __w.Write("""")
                __w.Write(ApplicationDetails.TabName_EN.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.TabName_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.Photo.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Photo""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.Photo.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.Photo.CellAttributes)
                __w.Write("><span id=""el_Photo"">" & vbCrLf & "<div id=""old_x_Photo"">" & vbCrLf)
                If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(ApplicationDetails.Photo.LinkAttributes) Then
                    If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                        __w.Write(vbCrLf & "<a")
                        __w.Write(ApplicationDetails.Photo.LinkAttributes)
                        __w.Write(">")
                        __w.Write(ApplicationDetails.Photo.EditValue)
                        __w.Write("</a>" & vbCrLf)
                    End If
                Else
                    If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                        __w.Write(ApplicationDetails.Photo.EditValue)
                        __w.Write(vbCrLf)
                    End If
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "<div id=""new_x_Photo"">" & vbCrLf)
                If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                    __w.Write(vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""1"" checked=""checked"">")
                    __w.Write(Language.Phrase("Keep"))
                    __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""2"">")
                    __w.Write(Language.Phrase("Remove"))
                    __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""3"">")
                    __w.Write(Language.Phrase("Replace"))
                    __w.Write("</label><br />" & vbCrLf)
                Else
                    __w.Write(vbCrLf & "<input type=""hidden"" name=""a_Photo"" id=""a_Photo"" value=""3"">" & vbCrLf)
                End If
                ApplicationDetails.Photo.EditAttrs("onchange") = "if (this.form.a_Photo[2]) this.form.a_Photo[2].checked=true;"
                __w.Write(vbCrLf & "<input type=""file"" name=""x_Photo"" id=""x_Photo"" size=""30""")
                __w.Write(ApplicationDetails.Photo.EditAttributes)
                __w.Write(">" & vbCrLf & "</div>" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.Photo.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.PhotoCaption_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_PhotoCaption_AR""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.PhotoCaption_AR.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.PhotoCaption_AR.CellAttributes)
                __w.Write("><span id=""el_PhotoCaption_AR"">" & vbCrLf & "<input type=""text"" name=""x_PhotoCaption_AR"" id=""x_PhotoCaption_AR"" size=""85"" value=""")
                __w.Write(ApplicationDetails.PhotoCaption_AR.EditValue)
                __w.Write("""")
                __w.Write(ApplicationDetails.PhotoCaption_AR.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.PhotoCaption_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.PhotoCaption_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_PhotoCaption_EN""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.PhotoCaption_EN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.PhotoCaption_EN.CellAttributes)
                __w.Write("><span id=""el_PhotoCaption_EN"">" & vbCrLf & "<input type=""text"" name=""x_PhotoCaption_EN"" id=""x_PhotoCaption_EN"" size=""85"" value=""")
                __w.Write(ApplicationDetails.PhotoCaption_EN.EditValue)
                __w.Write("""")
                __w.Write(ApplicationDetails.PhotoCaption_EN.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.PhotoCaption_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.Description_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Description_AR""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.Description_AR.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.Description_AR.CellAttributes)
                __w.Write("><span id=""el_Description_AR"">" & vbCrLf & "<textarea name=""x_Description_AR"" id=""x_Description_AR"" cols=""35"" rows=""4""")
                __w.Write(ApplicationDetails.Description_AR.EditAttributes)
                __w.Write(">")
                __w.Write(ApplicationDetails.Description_AR.EditValue)
                __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
                If ApplicationDetails.Description_AR.[ReadOnly] Then
                    __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x_Description_AR', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
                Else
                    Me.WriteUTF8ResourceString(__w, 14418, 269, True)
                End If
                __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.Description_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.Description_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Description_EN""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.Description_EN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.Description_EN.CellAttributes)
                __w.Write("><span id=""el_Description_EN"">" & vbCrLf & "<textarea name=""x_Description_EN"" id=""x_Description_EN"" cols=""35"" rows=""4""")
                __w.Write(ApplicationDetails.Description_EN.EditAttributes)
                __w.Write(">")
                __w.Write(ApplicationDetails.Description_EN.EditValue)
                __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
                If ApplicationDetails.Description_EN.[ReadOnly] Then
                    __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x_Description_EN', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
                Else
                    Me.WriteUTF8ResourceString(__w, 14687, 269, True)
                End If
                __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.Description_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.Sort.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.Sort.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.Sort.CellAttributes)
                __w.Write("><span id=""el_Sort"">" & vbCrLf & "<input type=""text"" name=""x_Sort"" id=""x_Sort"" size=""30"" value=""")
                __w.Write(ApplicationDetails.Sort.EditValue)
                __w.Write("""")
                __w.Write(ApplicationDetails.Sort.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.Sort.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If ApplicationDetails.Show.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Show""")
                __w.Write(ApplicationDetails.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ApplicationDetails.Show.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ApplicationDetails.Show.CellAttributes)
                __w.Write("><span id=""el_Show"">" & vbCrLf)
                If AspNetMaker9_Travel_System_Centralized.ew_SameStr(ApplicationDetails.Show.CurrentValue, "1") Then
                    selwrk = " checked=""checked"""
                Else
                    selwrk = ""
                End If
                __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show"" id=""x_Show"" value=""1""")
                __w.Write(selwrk)
                __w.Write(ApplicationDetails.Show.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(ApplicationDetails.Show.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("AddBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ApplicationDetails_add.ShowPageFooter()
            Me.WriteUTF8ResourceString(__w, 14956, 270, True)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As ApplicationDetailsadd)
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -320245332
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
