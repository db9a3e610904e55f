' Builds the control tree and output for a request-list page: a head with title, stylesheets,
' jQuery scripts and an inline script, then a form holding a ScriptManager and an UpdatePanel
' whose template holds a search box and an empty list container. The first instance loads the
' page's string resource and file dependencies into shared fields, and every later instance reuses
' them. FrameworkInitialize must point the page at that resource before building the tree, because
' the head render method and the resource-based literals read text from it by offset. The inline
' script sets OutCode from the module and oucode query values or from the OutletCode session
' value.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class ns_relieverequestlist_aspx
        Inherits Global.NS_RelieveRequestList

        ''' <summary>
        ''' Shared by all instances and set only after the resource and dependencies are stored, so
        ''' later constructions skip the loading block.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Read by offset through WriteUTF8ResourceString and CreateResourceBasedLiteralControl
        ''' once SetStringResourcePointer hands it to the page.
        ''' </summary>
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/NS/RelieveRequestList.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' A VB upper bound of 1 gives two slots, one each for the markup file and its code
                ' file.
                Dim dependencies(1) As String
                dependencies(0) = "~/NS/RelieveRequestList.aspx"
                dependencies(1) = "~/NS/RelieveRequestList.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers are not bound by method name, so any page event handlers
        ''' have to be attached some other way.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlTitle
            Dim __ctrl As New HtmlTitle()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl("Relieve Request List  "))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlLink
            Dim __ctrl As New HtmlLink()
            __ctrl.Href = "../css/EMRStyle.css"
            CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlLink
            Dim __ctrl As New HtmlLink()
            __ctrl.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlLink
            Dim __ctrl As New HtmlLink()
            __ctrl.Href = "../css/EMRPatientRecord.css"
            CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            Dim __ctrl As New HtmlHead("head")
            ' The field is set before children are added, so Head1 points to this control while
            ' the rest of the head is built.
            Me.Head1 = __ctrl
            __ctrl.ID = "Head1"
            Dim __title As HtmlTitle = Me.__BuildControl__control2()
            Dim __link1, __link2, __link3 As HtmlLink
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__title)
            __link1 = Me.__BuildControl__control3()
            __parser.AddParsedSubObject(__link1)
            __link2 = Me.__BuildControl__control4()
            __parser.AddParsedSubObject(__link2)
            __link3 = Me.__BuildControl__control5()
            __parser.AddParsedSubObject(__link3)
            ' The delegate replaces default child rendering, so output order comes from
            ' __RenderHead1 and not only from the order children were added.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderHead1))
            Return __ctrl
        End Function

        Private Sub __RenderHead1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Indices follow insertion order in __BuildControlHead1: 0 is the title, 1
            ' EMRStyle.css, 2 the jQuery UI stylesheet, 3 EMRPatientRecord.css. Adding or moving a
            ' child shifts these.
            parameterContainer.Controls(0).RenderControl(__w)
            parameterContainer.Controls(1).RenderControl(__w)
            parameterContainer.Controls(2).RenderControl(__w)
            ' The two script tags go between the jQuery UI stylesheet and EMRPatientRecord.css, so
            ' that last stylesheet is written after them.
            __w.Write(vbCrLf & "    <script type=""text/javascript"" src=""../jqueryui/js/jquery-1.9.0.js""></script>" & vbCrLf & "    <script type=""text/javascript"" src=""../jqueryui/js/jquery-ui-1.10.0.custom.js""></script>" & vbCrLf & "    ")
            parameterContainer.Controls(3).RenderControl(__w)
            ' Resource chunks are written back to back. The first runs from 0 to 121, the next
            ' from 121 to 430, and the last from 430 for 484 characters. Inserting or resizing
            ' text shifts every later offset.
            Me.WriteUTF8ResourceString(__w, 0, 121, True)
            ' The query value is encoded for a JavaScript string literal, and the next literal
            ' closes the quote and compares the trimmed value to 'NSPB'. For example,
            ' ?module=NSPB&oucode=X sets OutCode to 'X' and hides btnClose; any other module falls
            ' to the else branch.
            __w.Write(HttpUtility.JavaScriptStringEncode(Me.Request("module")))
            __w.Write("'.trim() == 'NSPB') {" & vbCrLf & "            OutCode = '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Me.Request("oucode")))
            __w.Write("'.trim();" & vbCrLf & "            $('#btnClose').hide();" & vbCrLf & "        }" & vbCrLf & "        else {" & vbCrLf & "            OutCode = '")
            ' Fills the else branch's quoted OutCode string with the session value. The resource
            ' chunk after it continues the script.
            __w.Write(Me.Session("OutletCode"))
            Me.WriteUTF8ResourceString(__w, 121, 309, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Me.Request("module")))
            __w.Write("'.trim() == 'NSPB') {" & vbCrLf & "            OutCode = '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Me.Request("oucode")))
            ' The second block repeats the same NSPB choice but does not hide btnClose.
            __w.Write("'.trim();" & vbCrLf & "        }" & vbCrLf & "        else {" & vbCrLf & "            OutCode = '")
            __w.Write(Me.Session("OutletCode"))
            Me.WriteUTF8ResourceString(__w, 430, 484, True)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlScriptManager1() As ScriptManager
            ' The ScriptManager is added to the form before the UpdatePanel, which needs a
            ' ScriptManager on the page.
            Dim __ctrl As New ScriptManager()
            Me.ScriptManager1 = __ctrl
            __ctrl.ID = "ScriptManager1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtSearch() As HtmlInputText
            Dim __ctrl As New HtmlInputText()
            Me.txtSearch = __ctrl
            ' Pointing TemplateControl at the page lets the control resolve relative paths against
            ' this page even though it is created inside a template.
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text")
            __ctrl.ID = "txtSearch"
            __ctrl.Name = "txtSearch"
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "margin-top: 5px; margin-bottom: 5px; margin-right: 10px; width: 200px;")
            CType(__ctrl, IAttributeAccessor).SetAttribute("placeholder", "")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRequestList() As HtmlGenericControl
            Dim __ctrl As New HtmlGenericControl("div")
            Me.RequestList = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "RequestList"
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%; box-sizing: border-box")
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' The container holds only this whitespace when built.
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal __ctrl As Control)
            Dim __search As HtmlInputText
            Dim __list As HtmlGenericControl
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' Offsets continue from the head script: 914 is 430+484, 1105 is 914+191, and
            ' the closing chunk ends at 1105+37.
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(914, 191, True))
            __search = Me.__BuildControltxtSearch()
            __parser.AddParsedSubObject(__search)
            ' Closes two div elements left open before the search box, then opens the wrapper div
            ' that holds RequestList.
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & vbCrLf & "                    <div style=""margin-left: 0%; width: 100%; box-sizing: border-box"">" & vbCrLf & "                        "))
            __list = Me.__BuildControlRequestList()
            __parser.AddParsedSubObject(__list)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1105, 37, True))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlUpdatePanel1() As UpdatePanel
            Dim __ctrl As New UpdatePanel()
            Me.UpdatePanel1 = __ctrl
            ' The template runs only when the UpdatePanel instantiates it, so txtSearch and
            ' RequestList stay Nothing until then.
            __ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control6))
            __ctrl.ID = "UpdatePanel1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim __ctrl As New HtmlForm()
            Me.form1 = __ctrl
            __ctrl.ID = "form1"
            Dim __scriptManager As ScriptManager
            Dim __updatePanel As UpdatePanel
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' Whitespace literals keep the rendered markup indented as in the page source.
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            __scriptManager = Me.__BuildControlScriptManager1()
            __parser.AddParsedSubObject(__scriptManager)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            __updatePanel = Me.__BuildControlUpdatePanel1()
            __parser.AddParsedSubObject(__updatePanel)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As ns_relieverequestlist_aspx)
            ' Culture is set before any control is created, so controls built below see it.
            Me.InitializeCulture()
            Dim __head As HtmlHead
            Dim __form As HtmlForm
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' The doctype and opening html tag are written before the head. The closing tags come
            ' last, after the form.
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            __head = Me.__BuildControlHead1()
            __parser.AddParsedSubObject(__head)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<body>" & vbCrLf & "    "))
            __form = Me.__BuildControlform1()
            __parser.AddParsedSubObject(__form)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' This has to come before __BuildControlTree, whose resource-based literals read from
            ' the pointer starting at offset 0.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Ties the cached page to both files listed in the constructor, so a change to either
            ' file invalidates it.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so reading form, query or cookie values that look like
            ' markup throws a validation exception. This applies to the Request lookups in
            ' __RenderHead1.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed hash that identifies this page type.
            Return 465237773
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
