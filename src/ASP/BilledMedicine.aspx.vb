' Builds and renders the billed-medicine page on top of the EMR_BilledMedicine base class.
' FrameworkInitialize points the instance at a shared string resource, and then __BuildControlTree
' assembles the control tree from the top down. The head has a custom renderer that writes three
' stylesheet links, resource text and the PtNo request value. The form holds a ScriptManager, a
' progress notice and UpdatePanel2, whose content template lays out a filter row (patient ID,
' Both/IP/OP choice, date-wise checkbox, from and to dates, Show and Clear) above a hidden details
' div and the Rptrpatientlist repeater. Each repeater row binds its cells from the current data
' item, and a BMC_SLNO of "NEW" decides whether the row shows bill date and doctor or serial
' number and quantity.
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Each builder stores the control that later code reaches by name (Head1, txtPatientNo,
    ''' rbtnIPOP, Rptrpatientlist, UpdatePanel2 and so on) into a member inherited from
    ''' EMR_BilledMedicine. The base class therefore sees the same instances this tree renders.
    ''' Controls built inside the repeater's item template are never stored this way, because every
    ''' row gets its own copy of them.
    ''' </summary>
    Public Class emr_billedmedicine_aspx
        Inherits Global.EMR_BilledMedicine

        ''' <summary>
        ''' These shared fields are filled once per application domain. The first constructor call
        ''' reads the resource and the dependency list and then sets this flag, so every later
        ''' instance reuses the stored values instead of reading them again.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource. FrameworkInitialize points each instance at it. Every
        ''' WriteUTF8ResourceString and CreateResourceBasedLiteralControl call then takes its text
        ''' from this resource by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the two file paths gathered in the constructor. Each instance registers
        ''' it again in FrameworkInitialize through AddWrappedFileDependencies.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/EMR/BilledMedicine.aspx"
            ' Only an instance that finds the flag still False reads the resource and builds the
            ' dependency list. Every later instance skips this block and uses the shared values as
            ' they are.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' In VB, Dim dependencies(1) gives an upper bound of 1, so the array has exactly
                ' two slots: the markup file at index 0 and its code file at index 1.
                Dim dependencies(1) As String
                dependencies(0) = "~/EMR/BilledMedicine.aspx"
                dependencies(1) = "~/EMR/BilledMedicine.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False stops handlers such as Page_Load from being hooked up by their names.
        ''' Any page event handlers the base class needs must be attached by the base class itself,
        ''' for example with Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As HtmlLink
            ' Each link is built on its own and handed back unattached. __BuildControlHead1 then
            ' adds the links to the head in the order that its render method later depends on.
            Dim link As New HtmlLink()
            link.Href = "../css/EMRStyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As HtmlLink
            Dim link As New HtmlLink()
            ' Unlike the other two links, this one gets only a rel attribute and no type
            ' attribute.
            link.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return link
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control4() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/EMRPatientRecord.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlHead1() As HtmlHead
            ' The head is stored in Head1 before it is filled, so base-class code can reach it.
            ' __BuildControlTree adds it to the page later.
            Dim head As New HtmlHead("head")
            Me.Head1 = head
            head.ID = "Head1"
            Dim styleLink As HtmlLink = Me.__BuildControl__control2()
            Dim jqueryUiLink, recordLink As HtmlLink
            Dim parser As IParserAccessor = head
            ' The add order fixes the child indexes: styleLink is Controls(0), jqueryUiLink is
            ' Controls(1) and recordLink is Controls(2). __RenderHead1 renders the links by these
            ' indexes, so reordering or inserting a child here changes which link it writes in
            ' each slot.
            parser.AddParsedSubObject(styleLink)
            jqueryUiLink = Me.__BuildControl__control3()
            parser.AddParsedSubObject(jqueryUiLink)
            recordLink = Me.__BuildControl__control4()
            parser.AddParsedSubObject(recordLink)
            ' With a render delegate set, the head's children are written only by __RenderHead1,
            ' not by the head's normal child loop. Setting the delegate also makes Head1's
            ' Controls collection read-only, so later code that tries to add to it (a link or a
            ' title, for example) throws an HttpException about code blocks.
            head.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderHead1))
            Return head
        End Function

        ''' <summary>
        ''' Replaces the head's default rendering of its children. It writes the three links first,
        ''' then the rest of the head from resource text, with the encoded PtNo placed at two
        ''' points.
        ''' </summary>
        Private Sub __RenderHead1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' The links are written in the order __BuildControlHead1 added them, before any
            ' resource text, so the three stylesheets come first in the head's output.
            parameterContainer.Controls(0).RenderControl(__w)
            parameterContainer.Controls(1).RenderControl(__w)
            parameterContainer.Controls(2).RenderControl(__w)
            ' Resource chunks are cut by offset and length, and each one starts where the previous
            ' ended: 0+1845=1845, 1845+1695=3540, 3540+5974=9514. Changing any length shifts every
            ' later offset, including those of the list's header and of the panel and form markup.
            Me.WriteUTF8ResourceString(__w, 0, 1845, True)
            ' PtNo is read from the request and written into a script block.
            ' JavaScriptStringEncode escapes quotes, backslashes and control characters, so the
            ' value cannot close the script string literal it sits in. Because request validation
            ' is switched on in FrameworkInitialize, a PtNo containing markup-like text throws here instead of
            ' rendering.
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("PtNo")))
            Me.WriteUTF8ResourceString(__w, 1845, 1695, True)
            ' The same PtNo value, encoded the same way, goes into a second place in the head's
            ' script. When the request has no PtNo, JavaScriptStringEncode returns an empty
            ' string, so both places render empty.
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("PtNo")))
            ' 3540+5974=9514 closes the head's resource text. That is also where the next resource
            ' read starts, in the list's header template.
            Me.WriteUTF8ResourceString(__w, 3540, 5974, True)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlScriptManager1() As ScriptManager
            ' ScriptManager1 is the first server control added to the form, ahead of
            ' updateProgress1 and UpdatePanel2. Both of those controls require a ScriptManager
            ' that appears before them in the page and throw during initialisation without one.
            Dim manager As New ScriptManager()
            Me.ScriptManager1 = manager
            manager.ID = "ScriptManager1"
            ' Partial rendering lets UpdatePanel2 refresh by itself. With it off, the Show trigger
            ' falls back to full postbacks.
            manager.EnablePartialRendering = True
            Return manager
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControl__control5(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' This markup is the whole progress template. updateProgress1 shows it on the client
            ' while an async postback is running, and the fixed top: 40px style sets where it
            ' appears.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div class=""divLoadStatus"" style=""top: 40px"">" & vbCrLf & "                Working...Please Wait...</div>" & vbCrLf & "        "))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlupdateProgress1() As UpdateProgress
            Dim progress As New UpdateProgress()
            Me.updateProgress1 = progress
            ' No AssociatedUpdatePanelID is set, so the notice appears during an async postback
            ' from any update panel on the page, not just UpdatePanel2.
            progress.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control5))
            progress.ID = "updateProgress1"
            Return progress
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControllblCapPatient() As HtmlGenericControl
            Dim label As New HtmlGenericControl("label")
            Me.lblCapPatient = label
            label.ID = "lblCapPatient"
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        Patient ID"))
            Return label
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltdCapPatientNo() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Me.tdCapPatientNo = cell
            cell.TemplateControl = Me
            CType(cell, IAttributeAccessor).SetAttribute("style", "text-align: center; width: 10%;")
            cell.ID = "tdCapPatientNo"
            Dim captionLabel As HtmlGenericControl
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            captionLabel = Me.__BuildControllblCapPatient()
            parser.AddParsedSubObject(captionLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Return cell
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtPatientNo() As HtmlInputText
            Dim input As New HtmlInputText()
            ' Stored in txtPatientNo. On a postback, its Value holds whatever the user typed. It
            ' has no MaxLength, unlike the two date inputs.
            Me.txtPatientNo = input
            CType(input, IAttributeAccessor).SetAttribute("type", "text")
            input.ID = "txtPatientNo"
            CType(input, IAttributeAccessor).SetAttribute("style", "width:70px;")
            Return input
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltdPatientNo() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Me.tdPatientNo = cell
            cell.TemplateControl = Me
            cell.ID = "tdPatientNo"
            CType(cell, IAttributeAccessor).SetAttribute("style", "width: 10%;")
            Dim patientInput As HtmlInputText
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    " & vbCrLf & "                                    "))
            patientInput = Me.__BuildControltxtPatientNo()
            parser.AddParsedSubObject(patientInput)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Return cell
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control8() As ListItem
            Dim item As New ListItem()
            item.Value = "B"
            ' Because B is preselected, the list's SelectedValue is "B" on the first load. After a
            ' postback, the choice the user posted takes over.
            item.Selected = True
            item.Text = "Both"
            Return item
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control9() As ListItem
            Dim item As New ListItem()
            item.Value = "IP"
            item.Text = "IP"
            Return item
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control10() As ListItem
            Dim item As New ListItem()
            item.Value = "OP"
            item.Text = "OP"
            Return item
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControl__control7(ByVal __ctrl As ListItemCollection)
            ' The items are added in the order Both, IP, OP. Because RepeatDirection is
            ' Horizontal, this is also the left-to-right order of the radio buttons.
            Dim bothItem As ListItem = Me.__BuildControl__control8()
            __ctrl.Add(bothItem)
            Dim ipItem As ListItem = Me.__BuildControl__control9()
            __ctrl.Add(ipItem)
            Dim opItem As ListItem = Me.__BuildControl__control10()
            __ctrl.Add(opItem)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlrbtnIPOP() As RadioButtonList
            Dim list As New RadioButtonList()
            Me.rbtnIPOP = list
            list.TemplateControl = Me
            ' ApplyStyleSheetSkin applies any matching skin from the page's StyleSheetTheme before
            ' the ID and items are set. Properties set after this call override the skin's values.
            list.ApplyStyleSheetSkin(Me)
            list.ID = "rbtnIPOP"
            list.RepeatDirection = RepeatDirection.Horizontal
            ' Items are added straight into the list's own Items collection, so the list already
            ' holds all three when it is returned to __BuildControl__control6.
            Me.__BuildControl__control7(list.Items)
            Return list
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlchkDatewise() As HtmlInputCheckBox
            ' HtmlInputCheckBox posts a value only when it is ticked. On a postback, Checked is
            ' False both when the box was left unticked and when no value arrived for it.
            Dim check As New HtmlInputCheckBox()
            Me.chkDatewise = check
            check.TemplateControl = Me
            CType(check, IAttributeAccessor).SetAttribute("type", "checkbox")
            check.ID = "chkDatewise"
            Return check
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControllbldate() As HtmlGenericControl
            Dim label As New HtmlGenericControl("label")
            Me.lbldate = label
            label.TemplateControl = Me
            label.ID = "lbldate"
            CType(label, IAttributeAccessor).SetAttribute("style", "font-weight: bold; margin-left: 10px;")
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        From Date" & vbCrLf & "                                    "))
            Return label
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtReqFrom() As HtmlInputText
            Dim input As New HtmlInputText()
            Me.txtReqFrom = input
            input.TemplateControl = Me
            input.Name = "txtReqFrom"
            CType(input, IAttributeAccessor).SetAttribute("type", "text")
            input.ID = "txtReqFrom"
            ' The limit of 10 is the length of the dd/mm/yyyy placeholder: 2 + 1 + 2 + 1 + 4. The
            ' browser enforces it only as maxlength; nothing here checks a posted value against
            ' the length or the date format.
            input.MaxLength = 10
            CType(input, IAttributeAccessor).SetAttribute("placeholder", "dd/mm/yyyy")
            CType(input, IAttributeAccessor).SetAttribute("style", "margin-top: 3px; width: 70px;")
            Return input
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLabel1() As HtmlGenericControl
            Dim label As New HtmlGenericControl("label")
            Me.Label1 = label
            label.TemplateControl = Me
            label.ID = "Label1"
            CType(label, IAttributeAccessor).SetAttribute("style", "font-weight: bold; margin-left: 20px;")
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        To Date" & vbCrLf & "                                    "))
            Return label
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtReqTo() As HtmlInputText
            Dim input As New HtmlInputText()
            Me.txtReqTo = input
            input.TemplateControl = Me
            input.Name = "txtReqTo"
            CType(input, IAttributeAccessor).SetAttribute("type", "text")
            input.ID = "txtReqTo"
            ' This matches txtReqFrom's MaxLength, so both bounds take one dd/mm/yyyy date.
            input.MaxLength = 10
            CType(input, IAttributeAccessor).SetAttribute("placeholder", "dd/mm/yyyy")
            CType(input, IAttributeAccessor).SetAttribute("style", "margin-top: 3px; width: 70px;")
            Return input
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnShow() As Button
            Dim button As New Button()
            Me.btnShow = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnShow"
            button.CssClass = "NewButton"
            ' The caption names Alt+R, which matches AccessKey "r". Changing one without the other
            ' leaves the caption wrong.
            button.Text = "Show [Alt+R]"
            CType(button, IAttributeAccessor).SetAttribute("Style", "margin-top: 0px; margin-left: 45px; width: 90px; margin-bottom: 2px;")
            ' With UseSubmitBehavior False, the button renders as type=button and posts back
            ' through a __doPostBack call instead of submitting the form. Its Click is the event
            ' the async trigger on UpdatePanel2 listens for.
            button.UseSubmitBehavior = False
            button.AccessKey = "r"
            Return button
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnClear() As Button
            Dim button As New Button()
            Me.btnClear = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnClear"
            button.CssClass = "NewButton"
            button.Text = "Clear"
            CType(button, IAttributeAccessor).SetAttribute("Style", "margin-top: 0px; margin-left: 45px; width: 90px; margin-bottom: 2px;")
            ' Clear posts back the same way as Show. It has no trigger of its own, but it sits
            ' inside UpdatePanel2's content template and ChildrenAsTriggers defaults to true, so
            ' with partial rendering on, its postback also refreshes only the panel.
            button.UseSubmitBehavior = False
            button.AccessKey = "c"
            Return button
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControldivPatDetails() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            Me.divPatDetails = div
            div.TemplateControl = Me
            div.ID = "divPatDetails"
            CType(div, IAttributeAccessor).SetAttribute("class", "LGBorder")
            ' display:none hides the div from the first render, and the only content placed in it
            ' here is whitespace.
            CType(div, IAttributeAccessor).SetAttribute("style", "width: 100%;" & vbCrLf & "                    background-color: rgb(240,240,240); box-sizing: border-box; color: black;height:70px;display:none;")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Return div
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControl__control11(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' This continues the resource chain: 9514+2041=11555, the offset used next by the panel markup.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(9514, 2041, True))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlhidBillDate() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hidden.TemplateControl = Me
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ID = "hidBillDate"
            ' Every data-bound row control below follows one pattern. The builder attaches a
            ' DataBinding handler, and the handler finds its row through BindingContainer, which
            ' is the RepeaterItem the template was instantiated in. Used outside the repeater's
            ' item template, the cast to RepeaterItem would fail.
            AddHandler hidden.DataBinding, AddressOf Me.__DataBindinghidBillDate
            Return hidden
        End Function

        Public Sub __DataBindinghidBillDate(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
            Container = CType(target.BindingContainer, RepeaterItem)
            ' The hidden field keeps the raw BMD_DATE in the server's current culture, not the
            ' dd/MM/yyyy text shown in lblBillDate. Code that reads it back must parse it in that culture.
            ' A database null yields an empty string.
            target.Value = Convert.ToString(Container.DataItem("BMD_DATE"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control15() As DataBoundLiteralControl
            ' DataBoundLiteralControl(1, 1) holds one static string and one bound string and
            ' renders them in that order. The output is therefore the line break and indent,
            ' followed by the formatted date.
            Dim literal As New DataBoundLiteralControl(1, 1)
            literal.SetStaticString(0, vbCrLf & "                                                ")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control15
            Return literal
        End Function

        Public Sub __DataBind__control15(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            ' Formatting with InvariantCulture keeps "/" as the separator whatever the current
            ' culture is, and dd and MM always give two digits, so the text is always ten
            ' characters long. CDate throws on a null BMD_DATE, and that exception escapes the
            ' repeater's DataBind call.
            target.SetDataBoundString(0, Convert.ToString(CDate(Container.DataItem("BMD_DATE")).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControllblBillDate() As HtmlGenericControl
            Dim label As New HtmlGenericControl("label")
            label.TemplateControl = Me
            label.ID = "lblBillDate"
            CType(label, IAttributeAccessor).SetAttribute("class", "clsBold")
            Dim dateLiteral As DataBoundLiteralControl = Me.__BuildControl__control15()
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(dateLiteral)
            AddHandler label.DataBinding, AddressOf Me.__DataBindinglblBillDate
            Return label
        End Function

        Public Sub __DataBindinglblBillDate(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As HtmlGenericControl = CType(sender, HtmlGenericControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            ' A row whose BMC_SLNO is "NEW" shows the bill date and doctor. Every other row hides
            ' them and shows the serial number and quantity instead (see the serial and quantity labels). The four
            ' checks must stay complementary, or a row shows both sets or neither.
            target.Visible = CBool(IIf(Container.DataItem("BMC_SLNO") = "NEW", True, False))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlhidDoCode() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hidden.TemplateControl = Me
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ID = "hidDoCode"
            AddHandler hidden.DataBinding, AddressOf Me.__DataBindinghidDoCode
            Return hidden
        End Function

        Public Sub __DataBindinghidDoCode(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
            Container = CType(target.BindingContainer, RepeaterItem)
            ' DO_CODE and DOC_NAME are copied into hidden fields on every row. This includes
            ' non-"NEW" rows where the visible doctor label is hidden, so both values post back
            ' with every row.
            target.Value = Convert.ToString(Container.DataItem("DO_CODE"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlhidDocName() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hidden.TemplateControl = Me
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ID = "hidDocName"
            AddHandler hidden.DataBinding, AddressOf Me.__DataBindinghidDocName
            Return hidden
        End Function

        Public Sub __DataBindinghidDocName(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
            Container = CType(target.BindingContainer, RepeaterItem)
            target.Value = Convert.ToString(Container.DataItem("DOC_NAME"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control19() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(1, 1)
            ' The static prefix "Dr." is written straight before the bound name with no space. A
            ' DOC_NAME of X renders as Dr.X, and a null name renders as just Dr. because
            ' Convert.ToString turns a database null into an empty string.
            literal.SetStaticString(0, vbCrLf & "                                                Dr.")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control19
            Return literal
        End Function

        Public Sub __DataBind__control19(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            target.SetDataBoundString(0, Convert.ToString(Container.DataItem("DOC_NAME"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControllblDocName() As HtmlGenericControl
            Dim label As New HtmlGenericControl("label")
            label.TemplateControl = Me
            label.ID = "lblDocName"
            CType(label, IAttributeAccessor).SetAttribute("class", "clsBold")
            Dim nameLiteral As DataBoundLiteralControl = Me.__BuildControl__control19()
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(nameLiteral)
            AddHandler label.DataBinding, AddressOf Me.__DataBindinglblDocName
            Return label
        End Function

        Public Sub __DataBindinglblDocName(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As HtmlGenericControl = CType(sender, HtmlGenericControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            ' This uses the same rule as lblBillDate, so on a "NEW" row the bill date and the
            ' doctor appear together.
            target.Visible = CBool(IIf(Container.DataItem("BMC_SLNO") = "NEW", True, False))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control21() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(1, 1)
            ' Two spaces come before the bound slno. They render only when the serial label is
            ' visible.
            literal.SetStaticString(0, "  ")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control21
            Return literal
        End Function

        Public Sub __DataBind__control21(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            ' slno and BMC_SLNO are different columns. Here BMC_SLNO only decides which labels are
            ' visible, while slno is the number actually written.
            target.SetDataBoundString(0, Convert.ToString(Container.DataItem("slno"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control20() As HtmlGenericControl
            ' No ID is set on this label, and none on the quantity Label either. Neither can be
            ' found with FindControl under a fixed name.
            Dim label As New HtmlGenericControl("label")
            label.TemplateControl = Me
            Dim serialLiteral As DataBoundLiteralControl = Me.__BuildControl__control21()
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(serialLiteral)
            AddHandler label.DataBinding, AddressOf Me.__DataBinding__control20
            Return label
        End Function

        Public Sub __DataBinding__control20(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As HtmlGenericControl = CType(sender, HtmlGenericControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            ' This is the inverse of lblBillDate and lblDocName. Non-"NEW" rows show the serial number.
            target.Visible = CBool(IIf(Container.DataItem("BMC_SLNO") = "NEW", False, True))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control22() As DataBoundLiteralControl
            ' The four static strings and three bound strings render interleaved, ending with
            ' static 3. Each static string closes one cell and opens the next, so this one literal
            ' yields the IP/OP, CMC_DESC and ITC_DESC cells and opens the cell that the quantity
            ' label fills.
            Dim literal As New DataBoundLiteralControl(4, 3)
            literal.TemplateControl = Me
            literal.SetStaticString(0, "  " & vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            ")
            literal.SetStaticString(1, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            ")
            literal.SetStaticString(2, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            ")
            literal.SetStaticString(3, vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            ")
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control22
            Return literal
        End Function

        ''' <summary>
        ''' This literal sits outside the serial label and has no Visible rule of its own. BMC_IPOP,
        ''' CMC_DESC and ITC_DESC therefore show on every row, whether or not it is a "NEW" row.
        ''' </summary>
        Public Sub __DataBind__control22(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            ' Bound index 0 goes between static strings 0 and 1. The indexes must stay in step
            ' with the static strings.
            target.SetDataBoundString(0, Convert.ToString(Container.DataItem("BMC_IPOP"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, Convert.ToString(Container.DataItem("CMC_DESC"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(2, Convert.ToString(Container.DataItem("ITC_DESC"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control24() As DataBoundLiteralControl
            ' SetStaticString is never called, so static slot 0 stays empty and the literal
            ' renders only the bound BDN_QTY text.
            Dim literal As New DataBoundLiteralControl(1, 1)
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control24
            Return literal
        End Function

        Public Sub __DataBind__control24(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Container = CType(target.BindingContainer, RepeaterItem)
            target.SetDataBoundString(0, Convert.ToString(Container.DataItem("BDN_QTY"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control23() As Label
            ' Unlike the row's other labels, which are HTML label elements, this is a web-control
            ' Label, which renders as a span when AssociatedControlID is empty.
            Dim label As New Label()
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            Dim quantityLiteral As DataBoundLiteralControl = Me.__BuildControl__control24()
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(quantityLiteral)
            AddHandler label.DataBinding, AddressOf Me.__DataBinding__control23
            Return label
        End Function

        Public Sub __DataBinding__control23(ByVal sender As Object, ByVal e As EventArgs)
            Dim Container As RepeaterItem
            Dim target As Label = CType(sender, Label)
            Container = CType(target.BindingContainer, RepeaterItem)
            ' The quantity follows the same rule as the serial number. It is hidden on
            ' "NEW" rows.
            target.Visible = CBool(IIf(Container.DataItem("BMC_SLNO") = "NEW", False, True))
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControl__control12(ByVal __ctrl As Control)
            Dim hidBillDate As HtmlInputHidden
            Dim lblBillDate As HtmlGenericControl
            Dim hidDoCode, hidDocName As HtmlInputHidden
            Dim lblDocName, lblSerial As HtmlGenericControl
            Dim detailLiteral As DataBoundLiteralControl
            Dim lblQuantity As Label
            Dim parser As IParserAccessor = __ctrl
            ' Each row writes eight cells in this order: an empty cell, the bill date, the doctor,
            ' the serial number, then IP/OP, CMC_DESC, ITC_DESC and the quantity. The literals
            ' between controls carry the td tags, so a control moved across one of them lands in a
            ' different cell.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <tr class=""RwData"">" & vbCrLf & "                                    <td></td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            "))
            hidBillDate = Me.__BuildControlhidBillDate()
            parser.AddParsedSubObject(hidBillDate)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            lblBillDate = Me.__BuildControllblBillDate()
            parser.AddParsedSubObject(lblBillDate)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            "))
            hidDoCode = Me.__BuildControlhidDoCode()
            parser.AddParsedSubObject(hidDoCode)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                             "))
            hidDocName = Me.__BuildControlhidDocName()
            parser.AddParsedSubObject(hidDocName)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            lblDocName = Me.__BuildControllblDocName()
            parser.AddParsedSubObject(lblDocName)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                        "))
            lblSerial = Me.__BuildControl__control20()
            parser.AddParsedSubObject(lblSerial)
            detailLiteral = Me.__BuildControl__control22()
            parser.AddParsedSubObject(detailLiteral)
            lblQuantity = Me.__BuildControl__control23()
            parser.AddParsedSubObject(lblQuantity)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                "))
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControl__control25(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' The footer writes the closing tbody and table tags, so they appear only after the
            ' last row. The item template never opens a table, so the rows depend on markup opened
            ' before the first row.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </tbody> </table>" & vbCrLf & "                                "))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlRptrpatientlist() As Repeater
            Dim repeater As New Repeater()
            ' The repeater is stored in Rptrpatientlist so the base class can give it a data
            ' source. No method in this class binds it.
            Me.Rptrpatientlist = repeater
            repeater.TemplateControl = Me
            ' Each template wraps a build method, so its controls are created fresh for the
            ' header, for every row and for the footer when the repeater instantiates them, not
            ' once here.
            repeater.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control11))
            repeater.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control12))
            repeater.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control25))
            repeater.ID = "Rptrpatientlist"
            Return repeater
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSave1() As HtmlInputButton
            Dim button As New HtmlInputButton()
            Me.btnSave1 = button
            button.TemplateControl = Me
            ' Being type=button and styled display:none, btnSave1 neither submits the form nor
            ' shows on the first render.
            CType(button, IAttributeAccessor).SetAttribute("type", "button")
            button.ID = "btnSave1"
            CType(button, IAttributeAccessor).SetAttribute("class", "NewButton")
            CType(button, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return button
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControl__control6(ByVal __ctrl As Control)
            Dim capPatientCell As HtmlTableCell
            Dim clearButton As Button
            Dim patDetailsDiv As HtmlGenericControl
            Dim patientRepeater As Repeater
            Dim saveButton As HtmlInputButton
            Dim patientCell As HtmlTableCell
            Dim ipopList As RadioButtonList
            Dim datewiseCheck As HtmlInputCheckBox
            Dim fromLabel As HtmlGenericControl
            Dim fromInput As HtmlInputText
            Dim toLabel As HtmlGenericControl
            Dim toInput As HtmlInputText
            Dim showButton As Button
            Dim parser As IParserAccessor = __ctrl
            ' 11555+368=11923, the start of the chunk after chkDatewise. The chain continues as
            ' 11923+256=12179, 12179+261=12440 and 12440+341=12781.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(11555, 368, True))
            ' The cells are added in markup order, with short literals carrying the tags between
            ' them. A new control has to go at the matching point among these literals, or the
            ' surrounding td tags will no longer enclose it.
            capPatientCell = Me.__BuildControltdCapPatientNo()
            parser.AddParsedSubObject(capPatientCell)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            patientCell = Me.__BuildControltdPatientNo()
            parser.AddParsedSubObject(patientCell)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                <td style=""width: 12%;"">" & vbCrLf & "                                    "))
            ipopList = Me.__BuildControlrbtnIPOP()
            parser.AddParsedSubObject(ipopList)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 8%;"">" & vbCrLf & "                                    "))
            datewiseCheck = Me.__BuildControlchkDatewise()
            parser.AddParsedSubObject(datewiseCheck)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(11923, 256, True))
            fromLabel = Me.__BuildControllbldate()
            parser.AddParsedSubObject(fromLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 17%"">" & vbCrLf & "                                    "))
            fromInput = Me.__BuildControltxtReqFrom()
            parser.AddParsedSubObject(fromInput)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 9%;"">" & vbCrLf & "                                    "))
            toLabel = Me.__BuildControlLabel1()
            parser.AddParsedSubObject(toLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 15%"">" & vbCrLf & "                                    "))
            toInput = Me.__BuildControltxtReqTo()
            parser.AddParsedSubObject(toInput)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 5%"">" & vbCrLf & "                                    "))
            showButton = Me.__BuildControlbtnShow()
            parser.AddParsedSubObject(showButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 5%"">" & vbCrLf & "                                    "))
            clearButton = Me.__BuildControlbtnClear()
            parser.AddParsedSubObject(clearButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </tbody>" & vbCrLf & "                    </table>" & vbCrLf & "                </div>" & vbCrLf & "                "))
            patDetailsDiv = Me.__BuildControldivPatDetails()
            parser.AddParsedSubObject(patDetailsDiv)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12179, 261, True))
            patientRepeater = Me.__BuildControlRptrpatientlist()
            parser.AddParsedSubObject(patientRepeater)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12440, 341, True))
            saveButton = Me.__BuildControlbtnSave1()
            parser.AddParsedSubObject(saveButton)
            ' The Close button is plain markup inside a literal, not a server control, so server
            ' code cannot reach it by ID. Its accesskey O matches the Alt+O in its caption.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <button type=""button"" id=""btnwindowClose"" accesskey=""O"" style=""width: 100px"" class=""NewButton"">" & vbCrLf & "                        Close [Alt+O]</button>" & vbCrLf & "                </div>" & vbCrLf & "            "))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control27() As AsyncPostBackTrigger
            Dim trigger As New AsyncPostBackTrigger()
            ' This must match the ID set in __BuildControlbtnShow. Renaming btnShow without updating this makes the
            ' UpdatePanel fail when it resolves its triggers.
            trigger.ControlID = "btnShow"
            ' Click is the Button's server-side click event, and the trigger fires on it from
            ' btnShow.
            trigger.EventName = "Click"
            Return trigger
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControl__control26(ByVal __ctrl As UpdatePanelTriggerCollection)
            Dim showTrigger As AsyncPostBackTrigger = Me.__BuildControl__control27()
            __ctrl.Add(showTrigger)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlUpdatePanel2() As UpdatePanel
            Dim panel As New UpdatePanel()
            Me.UpdatePanel2 = panel
            ' The filter row, the hidden details div, the repeater and the save button all live in
            ' this content template, so a partial refresh re-renders all of them together.
            panel.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control6))
            panel.ID = "UpdatePanel2"
            ' UpdateMode is left at its default, Always. The panel therefore re-renders on every
            ' async postback on the page, not only on btnShow's click.
            Me.__BuildControl__control26(panel.Triggers)
            Return panel
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlfrmEmrreqAproval() As HtmlForm
            Dim form As New HtmlForm()
            Me.frmEmrreqAproval = form
            form.ID = "frmEmrreqAproval"
            Dim scriptManager As ScriptManager
            Dim progress As UpdateProgress
            Dim panel As UpdatePanel
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            scriptManager = Me.__BuildControlScriptManager1()
            parser.AddParsedSubObject(scriptManager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            progress = Me.__BuildControlupdateProgress1()
            parser.AddParsedSubObject(progress)
            ' This is the highest resource offset in the page. The chunk runs from 12781 to
            ' 12781+869=13650 and is written between the progress notice and UpdatePanel2.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12781, 869, True))
            panel = Me.__BuildControlUpdatePanel2()
            parser.AddParsedSubObject(panel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    "))
            Return form
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As emr_billedmedicine_aspx)
            ' InitializeCulture runs before any control is built. A culture it sets is the
            ' CurrentCulture that the row bindings later use in their Convert.ToString calls.
            Me.InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            ' Everything outside the head and the form is static literal text. At the top level,
            ' only Head1 and the form are server controls.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = Me.__BuildControlHead1()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = Me.__BuildControlfrmEmrreqAproval()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before __BuildControlTree runs. The resource-based
            ' literals created during the build, and the head's render method, both read from it.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' ValidateInput checks nothing at this point. It switches on lazy validation, so Form,
            ' QueryString and Cookies are each checked when first read, such as when __RenderHead1
            ' reads PtNo.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed constant instead of computing a hash at run time.
            Return -1882356340
        End Function

        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' The base call initialises the page through FrameworkInitialize and then runs the
            ' page life cycle for this request.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
