Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' The page class for BloodBankSearch.aspx. It builds patient, bag and donor/camp search blocks
    ''' and one shared results panel with a paged grid for each. It also writes the surrounding page
    ''' markup and script from a string resource.
    ''' </summary>
    Public Class bloodbank_bloodbanksearch_aspx
        Inherits Global.BloodBank_BloodBankSearch
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every page object in the application domain. It turns True only as the last
        ''' step of the constructor's setup block, after both other shared fields hold their values.
        ''' From then on, each new instance skips that block.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource once per application domain. FrameworkInitialize points
        ''' each instance at it. Every CreateResourceBasedLiteralControl and WriteUTF8ResourceString
        ''' call then reads a slice of it by character offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' The wrapped form of the two virtual paths built in the constructor. The same object is
        ''' handed to AddWrappedFileDependencies on every request instead of being rebuilt.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' The shared fields are filled by the first instance in the application domain. Every
        ''' later instance reuses the same resource and dependency objects.
        ''' </summary>
        Public Sub New()
            ' Set on each instance, outside the one-time block, because it is per-object state. It
            ' names the page file this object serves, as an application-relative path beginning
            ' with ~.
            Me.AppRelativeVirtualPath = "~/BloodBank/BloodBankSearch.aspx"
            If Not __initialized Then
                ' Read once and cached in the shared field. Later instances never call
                ' ReadStringResource again.
                __stringResource = Me.ReadStringResource()
                ' Editing either listed file makes ASP.NET discard this page type and rebuild it.
                Dim dependencies(1) As String
                ' VB array bounds are inclusive, so the declaration above makes two slots, 0 and
                ' 1, and both are filled here. A third dependency would need the bound raised to
                ' 2.
                dependencies(0) = "~/BloodBank/BloodBankSearch.aspx"
                dependencies(1) = "~/BloodBank/BloodBankSearch.aspx.vb"
                ' Converts the path array into the dependency object kept in the shared field, so
                ' the conversion happens once per application domain, not once per request.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is set after the assignments above. If the constructor throws part-way,
                ' the flag stays False and the next instance repeats the whole setup.
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False means handlers named like Page_Load are not wired by name. Page events
        ''' have to be attached explicitly, for example with Handles.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Builds the title bar. It is added directly to the page, outside the form, and the render
        ''' method writes it first as Controls(0).
        ''' </summary>
        Private Function __BuildControldivPatientTitle() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            ' Every builder here assigns the page field before configuring the control. The field
            ' and the tree therefore hold the same object.
            Me.divPatientTitle = ctrl
            Dim attrs As IAttributeAccessor = ctrl
            ' IAttributeAccessor writes the class as a raw attribute on the div, because
            ' HtmlGenericControl has no CssClass property of its own.
            attrs.SetAttribute("class", "TitleDisplay")
            ctrl.ID = "divPatientTitle"
            Dim parser As IParserAccessor = ctrl
            ' The title text becomes a literal child. The div renders its opening tag, this text
            ' and its closing tag, in that order.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        Blood Bank - Search" & vbCrLf & "    "))
            Return ctrl
        End Function

        Private Function __BuildControlScriptManager2() As ScriptManager
            Dim ctrl As New ScriptManager()
            Me.ScriptManager2 = ctrl
            ctrl.ID = "ScriptManager2"
            Return ctrl
        End Function

        ''' <summary>
        ''' Runs only from the UpdatePanel1 template body, so the patient ID box exists once that
        ''' template is instantiated. The render script later finds it in the browser as
        ''' #txtSearchPatientID, so the rendered id has to stay equal to that string.
        ''' </summary>
        Private Function __BuildControltxtSearchPatientID() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtSearchPatientID = ctrl
            ' TemplateControl ties the control to this page, which owns the template the control
            ' came from. The other template-built controls below do the same.
            ctrl.TemplateControl = Me
            ' HtmlInputControl ignores assignments to Name, and the posted field name is the
            ' UniqueID. txtBloodBag gives the same Name, but the two fields still post separately.
            ctrl.Name = "txtPatientID"
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "text")
            ctrl.ID = "txtSearchPatientID"
            ' ValidAlphabet filters keys as they are pressed. Pasted text bypasses a keypress
            ' filter.
            attrs.SetAttribute("onkeypress", "return ValidAlphabet(event);")
            attrs.SetAttribute("placeholder", "PatientID")
            attrs.SetAttribute("class", "AppSearchText EnableSelection")
            attrs.SetAttribute("style", "width: 20%")
            Return ctrl
        End Function

        ''' <summary>
        ''' Unlike the ID box, it has no keypress handler, so any typed character is accepted. The
        ''' render script fills it by id when the search label is Patient Name.
        ''' </summary>
        Private Function __BuildControltxtSearchName() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtSearchName = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "text")
            ctrl.ID = "txtSearchName"
            attrs.SetAttribute("placeholder", "Name")
            attrs.SetAttribute("class", "AppSearchText")
            attrs.SetAttribute("style", "width: 20%;")
            Return ctrl
        End Function

        ''' <summary>
        ''' No items are added here, so the list renders empty unless items are bound or added
        ''' before render. The render script selects an entry in it by id #DRPbloodGroups, using
        ''' SearchValue.
        ''' </summary>
        Private Function __BuildControlDRPbloodGroups() As DropDownList
            Dim ctrl As New DropDownList()
            Me.DRPbloodGroups = ctrl
            ctrl.TemplateControl = Me
            ' The stylesheet skin is applied before the settings below, so CssClass and Width set
            ' here override the theme.
            ctrl.ApplyStyleSheetSkin(Me)
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("name", "cmbBloodGroups")
            ctrl.CssClass = "bldCmb"
            attrs.SetAttribute("size", "1")
            ctrl.ID = "DRPbloodGroups"
            ' 103 px is an absolute width, unlike the percentage widths of the two text boxes
            ' beside it, so the list does not grow or shrink with the search bar.
            ctrl.Width = New Unit(103, UnitType.Pixel)
            Return ctrl
        End Function

        ''' <summary>
        ''' Starts with no value. Whatever client script writes into it is posted with the form and
        ''' loaded into Value on the next postback.
        ''' </summary>
        Private Function __BuildControlhidBgCode() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            Me.hidBgCode = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "hidden")
            ctrl.ID = "hidBgCode"
            Return ctrl
        End Function

        ''' <summary>
        ''' The patient search submit button. UpdatePanel2 names it as an async trigger on its
        ''' ServerClick event, so a click here refreshes the results panel.
        ''' </summary>
        Private Function __BuildControlbtnSearch() As HtmlButton
            Dim ctrl As New HtmlButton()
            Me.btnSearch = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            ' A submit button inside UpdatePanel1, so its postback goes through the panel
            ' asynchronously.
            attrs.SetAttribute("type", "submit")
            ctrl.ID = "btnSearch"
            attrs.SetAttribute("title", "Click to search")
            ' The bag and donor search buttons reuse Alt+R and Alt+C. When several elements share
            ' a key, browsers differ in which one they activate.
            attrs.SetAttribute("accesskey", "R")
            ' The leading space in the class value does no harm, because browsers split class
            ' lists on whitespace. The other Search buttons carry the same leading space.
            attrs.SetAttribute("class", " NewButton")
            attrs.SetAttribute("style", "width: 104px;")
            Dim parser As IParserAccessor = ctrl
            ' The label text tells the user the access key set above.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            Search [Alt+R]"))
            Return ctrl
        End Function

        ''' <summary>
        ''' Named as UpdatePanel2's second async trigger, also on ServerClick. HtmlButton writes its
        ''' own postback script only when a ServerClick handler is attached, so without one this
        ''' button posts nothing.
        ''' </summary>
        Private Function __BuildControlbtnClear() As HtmlButton
            Dim ctrl As New HtmlButton()
            Me.btnClear = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            ' type "button" does not submit the form by itself.
            attrs.SetAttribute("type", "button")
            ctrl.ID = "btnClear"
            attrs.SetAttribute("title", "Click to clear")
            attrs.SetAttribute("accesskey", "C")
            attrs.SetAttribute("class", "NewButton")
            attrs.SetAttribute("style", "")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            Clear [Alt+C]" & vbCrLf & "                        "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of UpdatePanel1, called when the panel instantiates its ContentTemplate.
        ''' Each builder call creates a control and assigns its page field. The order of the adds is
        ''' the render order: ID box, name box, blood group list, hidden code, Search, Clear, with
        ''' whitespace literals between them.
        ''' </summary>
        Private Sub __BuildControl__control2(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControltxtSearchPatientID())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControltxtSearchName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlDRPbloodGroups())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlhidBgCode())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlbtnSearch())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlbtnClear())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        End Sub

        ''' <summary>
        ''' The content is created from a template. Fields such as txtSearchPatientID stay Nothing
        ''' until the panel instantiates that template.
        ''' </summary>
        Private Function __BuildControlUpdatePanel1() As UpdatePanel
            ' One panel per search block. This one has no triggers of its own. With the default
            ' settings, any postback from a control inside it is asynchronous and refreshes it.
            Dim ctrl As New UpdatePanel()
            Me.UpdatePanel1 = ctrl
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control2))
            ctrl.ID = "UpdatePanel1"
            Return ctrl
        End Function

        ''' <summary>
        ''' Outer block of the patient search. The heading and the update panel are its only
        ''' children, so the block shows or hides as one unit when its display changes.
        ''' </summary>
        Private Function __BuildControlAppSearch() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.AppSearch = ctrl
            ctrl.ID = "AppSearch"
            Dim attrs As IAttributeAccessor = ctrl
            ' Starts hidden. It shows only when page script changes its display.
            attrs.SetAttribute("style", "display: none; width: 100%; box-sizing: border-box; background: none;" & vbCrLf & "                background-color: rgb(240,240,240);")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <h3 style=""color: rgb(0, 118, 221);"">" & vbCrLf & "                    Patient Search</h3>" & vbCrLf & "                "))
            parser.AddParsedSubObject(__BuildControlUpdatePanel1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Bag number box for the bag search. It has the same key handler and classes as the
        ''' patient ID box, but it is 90 percent wide because it fills a table cell rather than the
        ''' whole bar.
        ''' </summary>
        Private Function __BuildControltxtBloodBag() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtBloodBag = ctrl
            ctrl.TemplateControl = Me
            ' As with the patient ID box, this Name is ignored. The field posts under its
            ' UniqueID.
            ctrl.Name = "txtPatientID"
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "text")
            ctrl.ID = "txtBloodBag"
            attrs.SetAttribute("onkeypress", "return ValidAlphabet(event);")
            attrs.SetAttribute("placeholder", "Blood Bag")
            attrs.SetAttribute("class", "AppSearchText EnableSelection")
            attrs.SetAttribute("style", "width: 90%")
            Return ctrl
        End Function

        Private Function __BuildControl__control4() As ListItem
            Dim item As New ListItem()
            ' The prompt row posts "0", which differs from every component code below (FFP, CRYO,
            ' PLC, RBC).
            item.Value = "0"
            item.Text = "--Select Component--"
            Return item
        End Function

        ''' <summary>
        ''' Value is the code posted with the form, and Text is what the user sees. The same split
        ''' holds for each item below and for the issue status items.
        ''' </summary>
        Private Function __BuildControl__control5() As ListItem
            Dim item As New ListItem()
            item.Value = "FFP"
            item.Text = "Fresh Frozen Plasma"
            Return item
        End Function

        Private Function __BuildControl__control6() As ListItem
            Dim item As New ListItem()
            item.Value = "CRYO"
            item.Text = "Cryoprecipitate"
            Return item
        End Function

        Private Function __BuildControl__control7() As ListItem
            Dim item As New ListItem()
            item.Value = "PLC"
            item.Text = "Platelet Concentrates"
            Return item
        End Function

        Private Function __BuildControl__control8() As ListItem
            Dim item As New ListItem()
            item.Value = "RBC"
            item.Text = "Red blood cells"
            Return item
        End Function

        ''' <summary>
        ''' No option is marked selected, so a browser shows and posts the first one, the prompt
        ''' with value 0, until the user picks another.
        ''' </summary>
        Private Function __BuildControlcmb_Component() As HtmlSelect
            Dim ctrl As New HtmlSelect()
            Me.cmb_Component = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "cmb_Component"
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("style", "width: 95%;")
            Dim parser As IParserAccessor = ctrl
            ' Options render in the order they are added: prompt, FFP, CRYO, PLC, RBC. The
            ' browser's default choice follows from this order.
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControl__control8())
            Return ctrl
        End Function

        Private Function __BuildControl__control9() As ListItem
            Dim item As New ListItem()
            ' The prompt row posts "0". Real choices post Y, N or D.
            item.Value = "0"
            item.Text = "--Select Issued Status--"
            Return item
        End Function

        Private Function __BuildControl__control10() As ListItem
            Dim item As New ListItem()
            item.Value = "Y"
            item.Text = "Issued"
            Return item
        End Function

        Private Function __BuildControl__control11() As ListItem
            Dim item As New ListItem()
            item.Value = "N"
            item.Text = "Not Issued"
            Return item
        End Function

        Private Function __BuildControl__control12() As ListItem
            Dim item As New ListItem()
            item.Value = "D"
            item.Text = "Marked As Damage"
            Return item
        End Function

        ''' <summary>
        ''' As with the component list, nothing is preselected, so an untouched list posts the
        ''' prompt value 0. Picking Marked As Damage posts D, and picking Issued posts Y.
        ''' </summary>
        Private Function __BuildControlcmb_issueStatus() As HtmlSelect
            Dim ctrl As New HtmlSelect()
            Me.cmb_issueStatus = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "cmb_issueStatus"
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("style", "width: 95%")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControl__control12())
            Return ctrl
        End Function

        ''' <summary>
        ''' No options are declared for the rack list. Its entries come from whatever fills it at
        ''' run time.
        ''' </summary>
        Private Function __BuildControlcmbrack() As HtmlSelect
            Dim ctrl As New HtmlSelect()
            Me.cmbrack = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "cmbrack"
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("style", "width: 95%")
            Return ctrl
        End Function

        ''' <summary>
        ''' Start of the expiry-date range for the bag search. Users fill it through the calendar
        ''' popup that the click handler opens, not by typing.
        ''' </summary>
        Private Function __BuildControltxtFrmExpiry() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtFrmExpiry = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "text")
            attrs.SetAttribute("style", "width: 90%")
            ctrl.ID = "txtFrmExpiry"
            ' readonly only stops typing. The value NewCal writes is still posted.
            attrs.SetAttribute("readonly", "readonly")
            ' The calendar writes the date day first ('ddmmyyyy'), so server parsing has to use
            ' that order, not the server culture's default.
            attrs.SetAttribute("onclick", "javascript: NewCal('txtFrmExpiry', 'ddmmyyyy')")
            attrs.SetAttribute("placeholder", "Expiry From")
            Return ctrl
        End Function

        Private Function __BuildControltxtToExpiry() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtToExpiry = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "text")
            attrs.SetAttribute("style", "width: 90%")
            ctrl.ID = "txtToExpiry"
            attrs.SetAttribute("readonly", "readonly")
            ' Same day-first format as the from-date. The two dates arrive as separate strings, so
            ' their order is not checked here.
            attrs.SetAttribute("onclick", "javascript: NewCal('txtToExpiry', 'ddmmyyyy')")
            attrs.SetAttribute("placeholder", "Expiry To")
            Return ctrl
        End Function

        ''' <summary>
        ''' Segment number box with no key filter and no length limit. When the search label is
        ''' Segment No, the render script fills it by id #txtSegNo with SearchValue, trimmed and
        ''' upper-cased.
        ''' </summary>
        Private Function __BuildControltxtSegNo() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtSegNo = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "text")
            ctrl.ID = "txtSegNo"
            attrs.SetAttribute("style", "width: 90%")
            attrs.SetAttribute("placeholder", "Segment#")
            Return ctrl
        End Function

        ''' <summary>
        ''' The bag search submit button. All three Search buttons share the same title, label text
        ''' and access key, so only their IDs tell them apart.
        ''' </summary>
        Private Function __BuildControlbtnBagSearch() As HtmlButton
            Dim ctrl As New HtmlButton()
            Me.btnBagSearch = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            ' Submits from inside UpdatePanel3, so the postback is asynchronous. It is not among
            ' UpdatePanel2's triggers.
            attrs.SetAttribute("type", "submit")
            ctrl.ID = "btnBagSearch"
            attrs.SetAttribute("title", "Click to search")
            attrs.SetAttribute("accesskey", "R")
            attrs.SetAttribute("class", " NewButton")
            attrs.SetAttribute("style", "width: 95px; float: left;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        Search [Alt+R]"))
            Return ctrl
        End Function

        ''' <summary>
        ''' Clears the bag search. It is a plain button, like the other Clear buttons, and is not in
        ''' UpdatePanel2's trigger list.
        ''' </summary>
        Private Function __BuildControlbtnBagClear() As HtmlButton
            Dim ctrl As New HtmlButton()
            Me.btnBagClear = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "button")
            ctrl.ID = "btnBagClear"
            attrs.SetAttribute("title", "Click to clear")
            attrs.SetAttribute("accesskey", "C")
            attrs.SetAttribute("class", "NewButton")
            attrs.SetAttribute("style", "width: 90px; margin-left: 3px;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        Clear [Alt+C]" & vbCrLf & "                                    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of UpdatePanel3. The bag fields sit in one table row of eight cells: bag
        ''' number, component, issue status, rack, expiry from, expiry to, segment number, and the
        ''' two buttons sharing the last cell.
        ''' </summary>
        Private Sub __BuildControl__control3(container As Control)
            Dim parser As IParserAccessor = container
            ' The table opened in this literal is closed in the literal after the Clear button.
            ' The two literals have to change together.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        <table>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControltxtBloodBag())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 13%"">" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControlcmb_Component())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 13%;"">" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControlcmb_issueStatus())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 10%;"">" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControlcmbrack())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td>" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControltxtFrmExpiry())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td>" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControltxtToExpiry())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td>" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControltxtSegNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 21%;"">" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControlbtnBagSearch())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControlbtnBagClear())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    "))
        End Sub

        ''' <summary>
        ''' The bag search fields are assigned only once this template is instantiated.
        ''' </summary>
        Private Function __BuildControlUpdatePanel3() As UpdatePanel
            ' Same template arrangement as UpdatePanel1, with no triggers of its own.
            Dim ctrl As New UpdatePanel()
            Me.UpdatePanel3 = ctrl
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control3))
            ctrl.ID = "UpdatePanel3"
            Return ctrl
        End Function

        ''' <summary>
        ''' Outer block of the bag search. Its heading and UpdatePanel3 are its only children, shown
        ''' or hidden together.
        ''' </summary>
        Private Function __BuildControlBlodBagSearh() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.BlodBagSearh = ctrl
            ctrl.ID = "BlodBagSearh"
            Dim attrs As IAttributeAccessor = ctrl
            ' Hidden at first, like the patient search block, with a fixed 64px height.
            attrs.SetAttribute("style", "display: none; height: 64px; box-sizing: border-box;" & vbCrLf & "                width: 100%; background: none; background-color: rgb(240,240,240);")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <h3 style=""color: rgb(0, 118, 221);"">" & vbCrLf & "                    Blood Bag Search</h3>" & vbCrLf & "                "))
            parser.AddParsedSubObject(__BuildControlUpdatePanel3())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Donor name box. It has the same key handler and classes as the patient ID box and takes
        ''' 20 percent of the bar.
        ''' </summary>
        Private Function __BuildControltxtDonar() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtDonar = ctrl
            ctrl.TemplateControl = Me
            ctrl.Name = "txtDonar"
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "text")
            ctrl.ID = "txtDonar"
            attrs.SetAttribute("onkeypress", "return ValidAlphabet(event);")
            attrs.SetAttribute("placeholder", "Donor")
            attrs.SetAttribute("class", "AppSearchText EnableSelection")
            attrs.SetAttribute("style", "width: 20%")
            Return ctrl
        End Function

        ''' <summary>
        ''' Declared with no options. The blood group list is filled at run time.
        ''' </summary>
        Private Function __BuildControlcmb_bloodgroup() As HtmlSelect
            Dim ctrl As New HtmlSelect()
            Me.cmb_bloodgroup = ctrl
            ctrl.TemplateControl = Me
            ' No style is set, so the list takes its width from its options.
            ctrl.ID = "cmb_bloodgroup"
            Return ctrl
        End Function

        ''' <summary>
        ''' Declared with no options. The camp list is filled at run time.
        ''' </summary>
        Private Function __BuildControlcmb_Camp() As HtmlSelect
            Dim ctrl As New HtmlSelect()
            Me.cmb_Camp = ctrl
            ctrl.TemplateControl = Me
            ' The render script selects an entry here by id #cmb_Camp, using SearchValue, when the
            ' search label is Camp. jQuery's val selects only an option whose value matches, so
            ' the list must already hold that value when the script runs.
            ctrl.ID = "cmb_Camp"
            Return ctrl
        End Function

        ''' <summary>
        ''' Mobile number search box. Browsers visit elements with a positive tabindex, such as 17,
        ''' before elements without one, so this box comes ahead of the unnumbered fields in the tab
        ''' order.
        ''' </summary>
        Private Function __BuildControltxtMobileSearch() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtMobileSearch = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "text")
            attrs.SetAttribute("style", "margin-left: 5px; width: 20%;")
            ' maxlength limits typing in the browser only. A posted value can be longer than 30
            ' characters.
            ctrl.MaxLength = 30
            attrs.SetAttribute("tabindex", "17")
            ctrl.ID = "txtMobileSearch"
            attrs.SetAttribute("placeholder", "Mobile")
            Return ctrl
        End Function

        ''' <summary>
        ''' Camp place box. It uses the same key handler as the ID boxes, and its title repeats the
        ''' placeholder text as a hover hint.
        ''' </summary>
        Private Function __BuildControltxtCampPlace() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtCampPlace = ctrl
            ctrl.TemplateControl = Me
            ctrl.Name = "txtCampPlace"
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "text")
            ctrl.ID = "txtCampPlace"
            attrs.SetAttribute("onkeypress", "return ValidAlphabet(event);")
            ' The 25-character limit is client-side only. The server can still receive longer
            ' text.
            ctrl.MaxLength = 25
            attrs.SetAttribute("title", "Camp Place")
            attrs.SetAttribute("placeholder", "Camp Place")
            attrs.SetAttribute("class", "AppSearchText")
            attrs.SetAttribute("style", "width: 20%")
            Return ctrl
        End Function

        Private Function __BuildControlbtnSearchDonCamp() As HtmlButton
            Dim ctrl As New HtmlButton()
            Me.btnSearchDonCamp = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            ' Submits from inside UpdatePanel4 as an async postback. It is not listed in
            ' UpdatePanel2's triggers.
            attrs.SetAttribute("type", "submit")
            ctrl.ID = "btnSearchDonCamp"
            attrs.SetAttribute("title", "Click to search")
            attrs.SetAttribute("accesskey", "R")
            attrs.SetAttribute("class", " NewButton")
            attrs.SetAttribute("style", "")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            Search [Alt+R]"))
            Return ctrl
        End Function

        ''' <summary>
        ''' Clears the donor/camp search. It is type button, like the other Clear buttons.
        ''' </summary>
        Private Function __BuildControlbtnClearDonCamp() As HtmlButton
            Dim ctrl As New HtmlButton()
            Me.btnClearDonCamp = ctrl
            ctrl.TemplateControl = Me
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("type", "button")
            ctrl.ID = "btnClearDonCamp"
            attrs.SetAttribute("title", "Click to clear")
            attrs.SetAttribute("accesskey", "C")
            attrs.SetAttribute("class", "NewButton")
            attrs.SetAttribute("style", "")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            Clear [Alt+C]" & vbCrLf & "                        "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of UpdatePanel4. Unlike the bag block, there is no table. The seven
        ''' controls flow inline in the order added: donor, blood group, camp, mobile, camp place,
        ''' Search, Clear.
        ''' </summary>
        Private Sub __BuildControl__control13(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControltxtDonar())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlcmb_bloodgroup())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlcmb_Camp())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControltxtMobileSearch())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControltxtCampPlace())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlbtnSearchDonCamp())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlbtnClearDonCamp())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        End Sub

        ''' <summary>
        ''' The donor/camp fields are assigned only once this template is instantiated.
        ''' </summary>
        Private Function __BuildControlUpdatePanel4() As UpdatePanel
            ' Same template arrangement as the other search panels. The donor/camp page fields
            ' stay Nothing until this template runs.
            Dim ctrl As New UpdatePanel()
            Me.UpdatePanel4 = ctrl
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control13))
            ctrl.ID = "UpdatePanel4"
            Return ctrl
        End Function

        ''' <summary>
        ''' Outer block of the donor/camp search. Its class and ID carry the same text, so
        ''' stylesheet rules can target it either way.
        ''' </summary>
        Private Function __BuildControlDivDonorCamp() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.DivDonorCamp = ctrl
            ctrl.ID = "DivDonorCamp"
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("class", "DivDonorCamp")
            ' Hidden at first. Page script decides when it shows.
            attrs.SetAttribute("style", "display: none; box-sizing: border-box;" & vbCrLf & "                width: 100%; background: none; background-color: rgb(240,240,240);")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <h3 style=""color: rgb(0, 118, 221);"">" & vbCrLf & "                    Donor/Camp Search</h3>" & vbCrLf & "                "))
            parser.AddParsedSubObject(__BuildControlUpdatePanel4())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the progress control. The message is built once per request and stays
        ''' in the page. The progress control's client script shows and hides it.
        ''' </summary>
        Private Sub __BuildControl__control14(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""divNormalMessage"" style=""width: 97%;"">" & vbCrLf & "                        Processing.. Please Wait...</div>" & vbCrLf & "                "))
        End Sub

        ''' <summary>
        ''' No AssociatedUpdatePanelID is set, so the progress message shows during any async
        ''' postback on the page.
        ''' </summary>
        Private Function __BuildControlUpdateProgress1() As UpdateProgress
            ' UpdateProgress waits DisplayAfter, 500 ms by default, before it shows. A postback
            ' that finishes sooner never shows the message.
            Dim ctrl As New UpdateProgress()
            Me.UpdateProgress1 = ctrl
            ctrl.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control14))
            ctrl.ID = "UpdateProgress1"
            Return ctrl
        End Function

        ''' <summary>
        ''' Row styles for the patient grid. Alternating rows get this class and plain rows get the
        ''' next method's class, and both share DocRow.
        ''' </summary>
        Private Sub __BuildControl__control16(style As TableItemStyle)
            style.CssClass = "grdAltItemStyle DocRow"
        End Sub

        Private Sub __BuildControl__control17(style As TableItemStyle)
            style.CssClass = "grdItemStyle DocRow"
        End Sub

        Private Sub __BuildControl__control18(style As TableItemStyle)
            style.CssClass = "grdHeader"
        End Sub

        ''' <summary>
        ''' NumericFirstLast renders numbered page links, PageButtonCount at a time (10 by default),
        ''' plus First and Last links. With 45 rows at 10 per page there are 5 pages, numbered 1 to
        ''' 5.
        ''' </summary>
        Private Sub __BuildControl__control19(settings As PagerSettings)
            settings.Mode = PagerButtons.NumericFirstLast
            ' These texts replace the default arrow glyphs on the First and Last links.
            settings.FirstPageText = "First"
            settings.NextPageText = "Next"
            settings.PreviousPageText = "Prev."
            settings.LastPageText = "Last"
        End Sub

        Private Sub __BuildControl__control20(style As TableItemStyle)
            style.CssClass = "pgr"
        End Sub

        ''' <summary>
        ''' Two static strings and one data-bound slot. The control renders static 0, then bound
        ''' slot 0, then static 1, so each row's number sits between the two whitespace strings.
        ''' </summary>
        Private Function __BuildControl__control24() As DataBoundLiteralControl
            Dim ctrl As New DataBoundLiteralControl(2, 1)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbCrLf & "                                            ")
            ctrl.SetStaticString(1, vbCrLf & "                                        ")
            ' The number is filled in when the row data-binds, not when the control is created.
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control24
            Return ctrl
        End Function

        ''' <summary>
        ''' Runs once for each data row as the grid binds it, after the row's index properties are
        ''' set.
        ''' </summary>
        Public Sub __DataBind__control24(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' BindingContainer is the nearest naming container, which is the GridViewRow, and that
            ' row implements IDataItemContainer. The table cell between them is not a naming
            ' container.
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            ' The number counts across the whole data source, not just the current page. With
            ' PageSize 10, the first row of page 2 shows 11.
            target.SetDataBoundString(0, Convert.ToString(__RowNumber(container), CultureInfo.CurrentCulture))
        End Sub

        ''' <summary>
        ''' The row's number across the grid's pages. Mono's GridView restarts DataItemIndex on each
        ''' page (IIS counts it across the data source), so the number comes from the page instead.
        ''' </summary>
        Private Shared Function __RowNumber(container As IDataItemContainer) As Integer
            ' The row's NamingContainer is the grid itself, because the row sits inside the grid's
            ' child table, which is not a naming container. For the third row on page index 2 with
            ' PageSize 10: 2*10 + 2 + 1 = 23.
            Dim grid As GridView = CType(CType(container, Control).NamingContainer, GridView)
            Return grid.PageIndex * grid.PageSize + container.DisplayIndex + 1
        End Function

        ''' <summary>
        ''' Item template body for the Sl# column. It runs once per data row, so each row gets its
        ''' own literal and its own DataBinding handler.
        ''' </summary>
        Private Sub __BuildControl__control23(container As Control)
            Dim literal As DataBoundLiteralControl = __BuildControl__control24()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        Private Sub __BuildControl__control25(style As TableItemStyle)
            ' A 12px header keeps the Sl# column narrow. Each row shows its index plus one.
            style.Width = New Unit(12, UnitType.Pixel)
        End Sub

        ''' <summary>
        ''' Row cells of the Sl# column align left.
        ''' </summary>
        Private Sub __BuildControl__control26(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' The second argument of CompiledBindableTemplateBuilder, the value extractor, is Nothing,
        ''' so this column takes part in no two-way binding.
        ''' </summary>
        Private Function __BuildControl__control22() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control23), Nothing)
            field.HeaderText = "Sl#"
            __BuildControl__control25(field.HeaderStyle)
            __BuildControl__control26(field.ItemStyle)
            Return field
        End Function

        ''' <summary>
        ''' BoundField HTML-encodes values by default, so markup stored in pt_no shows as plain
        ''' text. EnableSelection is the same class the search text boxes use.
        ''' </summary>
        Private Function __BuildControl__control27() As BoundField
            Dim field As New BoundField()
            field.DataField = "pt_no"
            field.HeaderText = "Patient ID"
            field.ItemStyle.CssClass = "EnableSelection"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control28() As BoundField
            Dim field As New BoundField()
            field.DataField = "Salutation"
            field.HeaderText = "Salutation"
            ' Wrap True lets long salutations break across lines. The Sex column below sets Wrap
            ' False to keep its value on one line.
            field.ItemStyle.Wrap = True
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control29() As BoundField
            Dim field As New BoundField()
            field.DataField = "FIRSTNAME"
            field.HeaderText = "Patient Name"
            field.ItemStyle.Wrap = True
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control30() As BoundField
            Dim field As New BoundField()
            ' No DataFormatString is set. If DOB holds DateTime values, each shows in its default
            ' string form for the current culture, with the time part included.
            field.DataField = "DOB"
            field.HeaderText = "DOB"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control31() As BoundField
            Dim field As New BoundField()
            field.DataField = "PTC_SEX"
            field.HeaderText = "Sex"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.Wrap = False
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control32() As BoundField
            Dim field As New BoundField()
            field.DataField = "ADDRESS"
            field.HeaderText = "Address"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control33() As BoundField
            Dim field As New BoundField()
            field.DataField = "PTC_PRPHONE"
            field.HeaderText = "Phone"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control34() As BoundField
            Dim field As New BoundField()
            field.DataField = "MOBILE"
            field.HeaderText = "Mobile"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control35() As BoundField
            Dim field As New BoundField()
            field.DataField = "BLOODGROUP"
            field.HeaderText = "Blood Group"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        ''' <summary>
        ''' The order of the adds is the left-to-right column order, and each row's Cells follow it.
        ''' Sl# is cell 0, Patient ID is cell 1, and Blood Group is cell 9 of the ten.
        ''' </summary>
        Private Sub __BuildControl__control21(columns As DataControlFieldCollection)
            columns.Add(__BuildControl__control22())
            columns.Add(__BuildControl__control27())
            columns.Add(__BuildControl__control28())
            columns.Add(__BuildControl__control29())
            columns.Add(__BuildControl__control30())
            columns.Add(__BuildControl__control31())
            columns.Add(__BuildControl__control32())
            columns.Add(__BuildControl__control33())
            columns.Add(__BuildControl__control34())
            columns.Add(__BuildControl__control35())
        End Sub

        ''' <summary>
        ''' Results grid for the patient search. Only its columns and styling are set here; no data
        ''' source is assigned in this method.
        ''' </summary>
        Private Function __BuildControlgrdPatients() As GridView
            Dim grid As New GridView()
            Me.grdPatients = grid
            ' The skin goes on first, so the grid settings below override the theme.
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "grdPatients"
            grid.CssClass = "grdDetails"
            ' Only the declared columns render. Each DataField or Eval name used in the columns
            ' must exist in the bound data, or binding throws.
            grid.AutoGenerateColumns = False
            grid.BorderStyle = BorderStyle.None
            grid.CellSpacing = 1
            ' With paging on and no data source control, a page click raises PageIndexChanging.
            ' That event must be handled, or GridView throws HttpException.
            grid.AllowPaging = True
            ' Ten rows per page also sets the step of the Sl# numbering: page 3 starts at 21.
            grid.PageSize = 10
            __BuildControl__control16(grid.AlternatingRowStyle)
            __BuildControl__control17(grid.RowStyle)
            __BuildControl__control18(grid.HeaderStyle)
            __BuildControl__control19(grid.PagerSettings)
            __BuildControl__control20(grid.PagerStyle)
            __BuildControl__control21(grid.Columns)
            Return grid
        End Function

        ''' <summary>
        ''' Wraps the patient grid inside the results panel. Its opening markup comes from the
        ''' resource, then the grid, then a closing tag.
        ''' </summary>
        Private Function __BuildControlSearchListDiv() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.SearchListDiv = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "SearchListDiv"
            Dim attrs As IAttributeAccessor = ctrl
            ' The results container starts hidden. Its "No Patient Found" sibling, infodiv, is
            ' also hidden, so neither shows until script changes it.
            attrs.SetAttribute("style", "display: none; width: 100%; box-sizing: border-box;" & vbCrLf & "                        height: 100%; margin-top: 2px;")
            Dim parser As IParserAccessor = ctrl
            ' Opening markup comes from the resource slice at offset 0, length 271. The "</div>"
            ' in the literal after the grid closes markup opened in that slice, so the two must
            ' change together.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 271, True))
            parser.AddParsedSubObject(__BuildControlgrdPatients())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Same row, header and pager styling as the patient grid, repeated for the bag grid.
        ''' </summary>
        Private Sub __BuildControl__control36(style As TableItemStyle)
            style.CssClass = "grdAltItemStyle DocRow"
        End Sub

        Private Sub __BuildControl__control37(style As TableItemStyle)
            style.CssClass = "grdItemStyle DocRow"
        End Sub

        Private Sub __BuildControl__control38(style As TableItemStyle)
            style.CssClass = "grdHeader"
        End Sub

        Private Sub __BuildControl__control39(settings As PagerSettings)
            settings.Mode = PagerButtons.NumericFirstLast
            settings.FirstPageText = "First"
            settings.NextPageText = "Next"
            settings.PreviousPageText = "Prev."
            settings.LastPageText = "Last"
        End Sub

        Private Sub __BuildControl__control40(style As TableItemStyle)
            style.CssClass = "pgr"
        End Sub

        ''' <summary>
        ''' Same two-static, one-bound layout as the patient grid's Sl# literal.
        ''' </summary>
        Private Function __BuildControl__control44() As DataBoundLiteralControl
            Dim ctrl As New DataBoundLiteralControl(2, 1)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbCrLf & "                                            ")
            ctrl.SetStaticString(1, vbCrLf & "                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control44
            Return ctrl
        End Function

        Public Sub __DataBind__control44(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            ' Same numbering as the patient grid: the index counts across pages, plus one.
            target.SetDataBoundString(0, Convert.ToString(__RowNumber(container), CultureInfo.CurrentCulture))
        End Sub

        Private Sub __BuildControl__control43(container As Control)
            Dim literal As DataBoundLiteralControl = __BuildControl__control44()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        Private Sub __BuildControl__control45(style As TableItemStyle)
            style.Width = New Unit(12, UnitType.Pixel)
        End Sub

        Private Sub __BuildControl__control46(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Sl# column of the bag grid, built the same way as the patient grid's, with the same 12
        ''' px header.
        ''' </summary>
        Private Function __BuildControl__control42() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control43), Nothing)
            field.HeaderText = "Sl#"
            __BuildControl__control45(field.HeaderStyle)
            __BuildControl__control46(field.ItemStyle)
            Return field
        End Function

        ''' <summary>
        ''' The header is supplied as a template, so the column has no HeaderText. The label element
        ''' carries no for attribute and points at no control.
        ''' </summary>
        Private Sub __BuildControl__control48(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            <label>" & vbCrLf & "                                                Bag#</label>" & vbCrLf & "                                        "))
        End Sub

        ''' <summary>
        ''' One label per row, inside the row's naming container, so lblBgNo repeats across rows
        ''' without clashing.
        ''' </summary>
        Private Function __BuildControl__control50() As Label
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            ' The skin is applied before binding. Any Text a skin supplies is replaced when the
            ' row binds.
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblBgNo"
            ' The label's text is set only when its row binds. On postbacks without rebinding, it
            ' comes back from view state.
            AddHandler lbl.DataBinding, AddressOf __DataBinding__control50
            Return lbl
        End Function

        Public Sub __DataBinding__control50(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            ' Eval throws if BCSD_FINALBAGNO is not a column of the bound row. A DBNull value
            ' shows as empty text.
            lbl.Text = Convert.ToString(Me.Eval("BCSD_FINALBAGNO"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub __BuildControl__control49(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControl__control50())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        End Sub

        ''' <summary>
        ''' Bag# column: a header template with the label and an item template with lblBgNo. Neither
        ''' HeaderText nor a value extractor is set.
        ''' </summary>
        Private Function __BuildControl__control47() As TemplateField
            Dim field As New TemplateField()
            field.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control48))
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control49), Nothing)
            Return field
        End Function

        Private Function __BuildControl__control51() As BoundField
            Dim field As New BoundField()
            field.DataField = "BCSD_BLOODVOLUME"
            field.HeaderText = "Volume"
            field.ItemStyle.Wrap = True
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control52() As BoundField
            Dim field As New BoundField()
            field.DataField = "BGC_ALIAS"
            field.HeaderText = "Blood Group"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control53() As BoundField
            Dim field As New BoundField()
            ' As with DOB in the patient grid, no format is set, so a DateTime expiry shows with
            ' its time part.
            field.DataField = "BCSH_EXPIRYDATE"
            field.HeaderText = "Expiry Date"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control54() As BoundField
            Dim field As New BoundField()
            field.DataField = "BCSD_EXPIRYPERIODDAYS"
            field.HeaderText = "Expiry Days"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.Wrap = False
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control55() As BoundField
            Dim field As New BoundField()
            ' The rescreening checkbox's binding also reads ExStatus and compares it with
            ' Available. The shown text and that test come from the same column.
            field.DataField = "ExStatus"
            field.HeaderText = "Expire Status"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.Wrap = False
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control56() As BoundField
            Dim field As New BoundField()
            field.DataField = "BCSH_PROCESSDATE"
            field.HeaderText = "Process Date"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control57() As BoundField
            Dim field As New BoundField()
            field.DataField = "processedby"
            field.HeaderText = "Processed By"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control58() As BoundField
            Dim field As New BoundField()
            ' IssuedStatus is the displayed status. The row's hidden field holds the separate
            ' BCSD_ISSUEDSTATUS column.
            field.DataField = "IssuedStatus"
            field.HeaderText = "Issued Status"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control59() As BoundField
            Dim field As New BoundField()
            field.DataField = "Remarks"
            field.HeaderText = "Remark"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control60() As BoundField
            Dim field As New BoundField()
            field.DataField = "Component"
            field.HeaderText = "Component"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control61() As BoundField
            Dim field As New BoundField()
            field.DataField = "BBRC_RACKNAME"
            field.HeaderText = "Rack"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control62() As BoundField
            Dim field As New BoundField()
            field.DataField = "BCSD_SEGMENTNO"
            field.HeaderText = "Segment#"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control63() As BoundField
            Dim field As New BoundField()
            field.DataField = "BCSH_LOTNO"
            field.HeaderText = "Lot#"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control64() As BoundField
            Dim field As New BoundField()
            ' The checkbox binding also reads screening and compares it with Screened.
            field.DataField = "screening"
            field.HeaderText = "Screening Status"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control65() As BoundField
            Dim field As New BoundField()
            ' The bag grid's patient ID column is BR_PATIENTID, not pt_no as in the patient grid,
            ' so each grid expects its own data shape.
            field.DataField = "BR_PATIENTID"
            field.HeaderText = "Patient ID"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control66() As BoundField
            Dim field As New BoundField()
            field.DataField = "PTC_PTNAME"
            field.HeaderText = "Patient Name"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        ''' <summary>
        ''' Select-all box in the header row. No DataBinding or server event handler is attached
        ''' here.
        ''' </summary>
        Private Function __BuildControl__control69() As HtmlInputCheckBox
            Dim chk As New HtmlInputCheckBox()
            chk.TemplateControl = Me
            Dim attrs As IAttributeAccessor = chk
            attrs.SetAttribute("type", "checkbox")
            ' The header box has class ALL and each row box has class SUB. Client code pairs them
            ' by these class names.
            attrs.SetAttribute("class", "ALL")
            chk.ID = "chkALL"
            attrs.SetAttribute("title", "Select All")
            Return chk
        End Function

        Private Sub __BuildControl__control68(container As Control)
            Dim parser As IParserAccessor = container
            ' The for attribute names the client ID "grdBldBag_chkALL". Renaming the grid or the
            ' checkbox, or rendering client IDs another way, leaves the label pointing at nothing.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            <label for=""grdBldBag_chkALL"">" & vbCrLf & "                                                Re Screening</label>" & vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControl__control69())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        End Sub

        ''' <summary>
        ''' Row checkbox for rescreening. Whether it renders depends on the test in its DataBinding
        ''' handler.
        ''' </summary>
        Private Function __BuildControl__control71() As HtmlInputCheckBox
            Dim chk As New HtmlInputCheckBox()
            chk.TemplateControl = Me
            ' Each row gets its own chkReSc inside the row's naming container, so the same ID
            ' repeats without clashing.
            chk.ID = "chkReSc"
            Dim attrs As IAttributeAccessor = chk
            attrs.SetAttribute("type", "checkbox")
            attrs.SetAttribute("style", "margin-left: 25px;")
            attrs.SetAttribute("class", "SUB")
            attrs.SetAttribute("title", "Check To Rescreening")
            AddHandler chk.DataBinding, AddressOf __DataBinding__control71
            Return chk
        End Function

        ''' <summary>
        ''' For example, with Visible "True", ExStatus "Available" and screening "Pending", the
        ''' outer two tests pass but the innermost IIf yields False, so that row shows no box.
        ''' </summary>
        Public Sub __DataBinding__control71(sender As Object, e As EventArgs)
            Dim chk As HtmlInputCheckBox = CType(sender, HtmlInputCheckBox)
            ' The checkbox renders only when Visible is "True", ExStatus is "Available" and
            ' screening is "Screened". IIf evaluates all of its arguments, so all three columns
            ' are read for every row. Each one must exist in the bound data, or Eval throws. Rows
            ' that fail the test render no box, so anything selecting the SUB class finds only
            ' eligible rows.
            chk.Visible = CBool(IIf(Me.Eval("Visible") = "True", IIf(Me.Eval("ExStatus") = "Available", IIf(Me.Eval("screening") = "Screened", True, False), False), False))
        End Sub

        ''' <summary>
        ''' Built for each row beside the checkbox, inside the row's naming container.
        ''' </summary>
        Private Function __BuildControl__control72() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hidden.TemplateControl = Me
            Dim attrs As IAttributeAccessor = hidden
            attrs.SetAttribute("type", "hidden")
            ' Carries the row's issued status next to its checkbox, so the row can be judged
            ' without another lookup.
            hidden.ID = "hdnStatus"
            AddHandler hidden.DataBinding, AddressOf __DataBinding__control72
            Return hidden
        End Function

        ''' <summary>
        ''' This handler has no condition, so it sets the value on every row, including rows whose
        ''' checkbox is hidden.
        ''' </summary>
        Public Sub __DataBinding__control72(sender As Object, e As EventArgs)
            Dim hidden As HtmlInputHidden = CType(sender, HtmlInputHidden)
            ' Convert.ToString turns a DBNull issued status into an empty string, so the hidden
            ' value is never missing.
            hidden.Value = Convert.ToString(Me.Eval("BCSD_ISSUEDSTATUS"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Item template body of the rescreening column: the checkbox, then the hidden status, with
        ''' whitespace literals between them.
        ''' </summary>
        Private Sub __BuildControl__control70(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControl__control71())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControl__control72())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        End Sub

        ''' <summary>
        ''' Rescreening column. No HeaderText is set, because the header template supplies the label
        ''' and the select-all box.
        ''' </summary>
        Private Function __BuildControl__control67() As TemplateField
            Dim field As New TemplateField()
            field.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control68))
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control70), Nothing)
            Return field
        End Function

        ''' <summary>
        ''' Nineteen columns in render order. Sl# is cell 0, Bag# is cell 1, and the rescreening
        ''' column is cell 18.
        ''' </summary>
        Private Sub __BuildControl__control41(columns As DataControlFieldCollection)
            columns.Add(__BuildControl__control42())
            columns.Add(__BuildControl__control47())
            columns.Add(__BuildControl__control51())
            columns.Add(__BuildControl__control52())
            columns.Add(__BuildControl__control53())
            columns.Add(__BuildControl__control54())
            columns.Add(__BuildControl__control55())
            columns.Add(__BuildControl__control56())
            columns.Add(__BuildControl__control57())
            columns.Add(__BuildControl__control58())
            columns.Add(__BuildControl__control59())
            columns.Add(__BuildControl__control60())
            columns.Add(__BuildControl__control61())
            columns.Add(__BuildControl__control62())
            columns.Add(__BuildControl__control63())
            columns.Add(__BuildControl__control64())
            columns.Add(__BuildControl__control65())
            columns.Add(__BuildControl__control66())
            columns.Add(__BuildControl__control67())
        End Sub

        ''' <summary>
        ''' Results grid for the bag search. It is 100 percent wide, unlike the patient grid, which
        ''' sets no width.
        ''' </summary>
        Private Function __BuildControlgrdBldBag() As GridView
            Dim grid As New GridView()
            Me.grdBldBag = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "grdBldBag"
            grid.Width = New Unit(100, UnitType.Percentage)
            grid.CssClass = "grdDetails"
            grid.AutoGenerateColumns = False
            grid.BorderStyle = BorderStyle.None
            grid.CellSpacing = 1
            ' Same paging rule as the patient grid: PageIndexChanging needs a handler.
            grid.AllowPaging = True
            grid.PageSize = 10
            __BuildControl__control36(grid.AlternatingRowStyle)
            __BuildControl__control37(grid.RowStyle)
            __BuildControl__control38(grid.HeaderStyle)
            __BuildControl__control39(grid.PagerSettings)
            __BuildControl__control40(grid.PagerStyle)
            __BuildControl__control41(grid.Columns)
            Return grid
        End Function

        ''' <summary>
        ''' Rescreening button placed after the bag grid. Absolute positioning takes it out of the
        ''' flow, and the 90 percent left margin puts it near the right edge of the results area.
        ''' </summary>
        Private Function __BuildControlbtnRescreening() As HtmlInputButton
            Dim btn As New HtmlInputButton()
            Me.btnRescreening = btn
            Dim attrs As IAttributeAccessor = btn
            ' A plain button: the browser sends no form post for it on its own.
            attrs.SetAttribute("type", "button")
            attrs.SetAttribute("style", "position: absolute; margin-left: 90%; margin-top: 5px;")
            attrs.SetAttribute("title", "Click to re-screeing")
            btn.ID = "btnRescreening"
            attrs.SetAttribute("class", "NewButton")
            ' For an input button, Value is the visible label.
            btn.Value = "Re Screening"
            Return btn
        End Function

        ''' <summary>
        ''' Bag results block. It holds resource markup, the grid, a closing tag, then the
        ''' Rescreening button, all hidden together until script shows the block.
        ''' </summary>
        Private Function __BuildControlDivBagSearchResult() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.DivBagSearchResult = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "DivBagSearchResult"
            Dim attrs As IAttributeAccessor = ctrl
            ' Hidden at first. overflow auto lets the 19-column grid scroll instead of widening
            ' the page.
            attrs.SetAttribute("style", "display: none; overflow: auto;" & vbCrLf & "                        width: 100%; height: 100%; box-sizing: border-box;")
            Dim parser As IParserAccessor = ctrl
            ' This slice starts at 271, where the previous one ended (0+271). Its markup is closed
            ' by the "</div>" literal after the grid.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(271, 294, True))
            parser.AddParsedSubObject(__BuildControlgrdBldBag())
            ' This closing tag ends markup opened in the resource slice above. The Rescreening
            ' button comes after it, outside that inner element.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                        " & vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlbtnRescreening())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Same styling as the other two grids, repeated for the donor grid.
        ''' </summary>
        Private Sub __BuildControl__control73(style As TableItemStyle)
            style.CssClass = "grdAltItemStyle DocRow"
        End Sub

        Private Sub __BuildControl__control74(style As TableItemStyle)
            style.CssClass = "grdItemStyle DocRow"
        End Sub

        Private Sub __BuildControl__control75(style As TableItemStyle)
            style.CssClass = "grdHeader"
        End Sub

        Private Sub __BuildControl__control76(settings As PagerSettings)
            settings.Mode = PagerButtons.NumericFirstLast
            settings.FirstPageText = "First"
            settings.NextPageText = "Next"
            settings.PreviousPageText = "Prev."
            settings.LastPageText = "Last"
        End Sub

        Private Sub __BuildControl__control77(style As TableItemStyle)
            style.CssClass = "pgr"
        End Sub

        ''' <summary>
        ''' Same layout as the other Sl# literals.
        ''' </summary>
        Private Function __BuildControl__control81() As DataBoundLiteralControl
            Dim ctrl As New DataBoundLiteralControl(2, 1)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbCrLf & "                                            ")
            ctrl.SetStaticString(1, vbCrLf & "                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control81
            Return ctrl
        End Function

        Public Sub __DataBind__control81(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            ' Same numbering rule as the other two grids.
            target.SetDataBoundString(0, Convert.ToString(__RowNumber(container), CultureInfo.CurrentCulture))
        End Sub

        Private Sub __BuildControl__control80(container As Control)
            Dim literal As DataBoundLiteralControl = __BuildControl__control81()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        Private Sub __BuildControl__control82(style As TableItemStyle)
            style.Width = New Unit(12, UnitType.Pixel)
        End Sub

        Private Sub __BuildControl__control83(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Sl# column of the donor grid, built like the other two.
        ''' </summary>
        Private Function __BuildControl__control79() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control80), Nothing)
            field.HeaderText = "Sl#"
            __BuildControl__control82(field.HeaderStyle)
            __BuildControl__control83(field.ItemStyle)
            Return field
        End Function

        ''' <summary>
        ''' Donor name column. It is selectable through the EnableSelection class, like the patient
        ''' ID column.
        ''' </summary>
        Private Function __BuildControl__control84() As BoundField
            Dim field As New BoundField()
            field.DataField = "DNC_NAME"
            field.HeaderText = "Donor Name"
            field.ItemStyle.CssClass = "EnableSelection"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control85() As BoundField
            Dim field As New BoundField()
            ' BGC_ALIAS is the same column name the bag grid uses for blood group.
            field.DataField = "BGC_ALIAS"
            field.HeaderText = "Blood Group"
            field.ItemStyle.Wrap = True
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control86() As BoundField
            Dim field As New BoundField()
            ' COUNT is read as a column name, and the header shows it as Bleeded Count.
            field.DataField = "COUNT"
            field.HeaderText = "Bleeded Count"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        ''' <summary>
        ''' One label per row for the mobile number, filled when the row binds.
        ''' </summary>
        Private Function __BuildControl__control89() As Label
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblMobile"
            AddHandler lbl.DataBinding, AddressOf __DataBinding__control89
            Return lbl
        End Function

        ''' <summary>
        ''' For a DataRowView row whose MOBILE is DBNull, Convert.ToString gives an empty string, so
        ''' the label renders empty.
        ''' </summary>
        Public Sub __DataBinding__control89(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            Dim container As IDataItemContainer = CType(lbl.BindingContainer, IDataItemContainer)
            ' This indexes the data item by column name instead of calling Eval. The grid must
            ' therefore be bound to rows with a string indexer, such as DataRowView; plain objects
            ' fail here at run time.
            lbl.Text = Convert.ToString(container.DataItem("MOBILE"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Item template body of the Mobile column: a single label between whitespace literals.
        ''' </summary>
        Private Sub __BuildControl__control88(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControl__control89())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        End Sub

        Private Sub __BuildControl__control90(style As TableItemStyle)
            ' Fixes the Mobile header at 12px and aligns it left.
            style.Width = New Unit(12, UnitType.Pixel)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        Private Sub __BuildControl__control91(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Mobile column. Unlike the other text columns, it uses a template with a label rather
        ''' than a BoundField.
        ''' </summary>
        Private Function __BuildControl__control87() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control88), Nothing)
            field.HeaderText = "Mobile"
            __BuildControl__control90(field.HeaderStyle)
            __BuildControl__control91(field.ItemStyle)
            Return field
        End Function

        Private Function __BuildControl__control92() As BoundField
            Dim field As New BoundField()
            field.DataField = "ADDRESS"
            field.HeaderText = "Address"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.Wrap = True
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control93() As BoundField
            Dim field As New BoundField()
            ' Donor sex comes from SEX, where the patient grid reads PTC_SEX.
            field.DataField = "SEX"
            field.HeaderText = "Sex"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control94() As BoundField
            Dim field As New BoundField()
            field.DataField = "AGE"
            field.HeaderText = "Age"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control95() As BoundField
            Dim field As New BoundField()
            field.DataField = "WEIGHT"
            field.HeaderText = "Weight"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control96() As BoundField
            Dim field As New BoundField()
            ' DOB has no format set here either, like the patient grid's.
            field.DataField = "DOB"
            field.HeaderText = "DOB"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control97() As BoundField
            Dim field As New BoundField()
            field.DataField = "NCC_NATION"
            field.HeaderText = "Nationality"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control98() As BoundField
            Dim field As New BoundField()
            field.DataField = "MARRIED"
            field.HeaderText = "Married Status"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control99() As BoundField
            Dim field As New BoundField()
            field.DataField = "BDTC_NAME"
            field.HeaderText = "Donor Type"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control100() As BoundField
            Dim field As New BoundField()
            field.DataField = "CAMPC_NAME"
            field.HeaderText = "Camp Name"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control101() As BoundField
            Dim field As New BoundField()
            ' CAMPDATE has no format set, like the other date columns.
            field.DataField = "CAMPDATE"
            field.HeaderText = "Camp Date"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        Private Function __BuildControl__control102() As BoundField
            Dim field As New BoundField()
            field.DataField = "CAMPC_PLACE"
            field.HeaderText = "Camp Place"
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        ''' <summary>
        ''' Static header label. It has no binding handler, so its text stays Send Sms.
        ''' </summary>
        Private Function __BuildControl__control105() As Label
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblHead"
            lbl.Text = "Send Sms"
            Return lbl
        End Function

        ''' <summary>
        ''' Select-all box of the SMS column, inside the header row's naming container.
        ''' </summary>
        Private Function __BuildControl__control106() As HtmlInputCheckBox
            Dim chk As New HtmlInputCheckBox()
            chk.TemplateControl = Me
            Dim attrs As IAttributeAccessor = chk
            attrs.SetAttribute("type", "checkbox")
            ' The header box uses Chk_SMSALL and the row boxes use Chk_SMSIND. Select-all
            ' behaviour depends on both names staying in step.
            attrs.SetAttribute("class", "Chk_SMSALL")
            chk.ID = "chk_SendSmsAll"
            Return chk
        End Function

        ''' <summary>
        ''' Header template body: the label, then the select-all box.
        ''' </summary>
        Private Sub __BuildControl__control104(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControl__control105())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControl__control106())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        End Sub

        ''' <summary>
        ''' Row checkbox for sending SMS. No DataBinding handler is attached, so it renders on every
        ''' row, unlike the rescreening box.
        ''' </summary>
        Private Function __BuildControl__control108() As HtmlInputCheckBox
            Dim chk As New HtmlInputCheckBox()
            chk.TemplateControl = Me
            Dim attrs As IAttributeAccessor = chk
            attrs.SetAttribute("type", "checkbox")
            attrs.SetAttribute("class", "Chk_SMSIND")
            ' One per row inside the row's naming container. The ID is unique only within that
            ' row.
            chk.ID = "chk_SendSms"
            Return chk
        End Function

        ''' <summary>
        ''' Item template body: one SMS box per row.
        ''' </summary>
        Private Sub __BuildControl__control107(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControl__control108())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        End Sub

        Private Sub __BuildControl__control109(style As TableItemStyle)
            ' The send-SMS header is 12px wide and centred. Its row boxes are centred as well.
            style.Width = New Unit(12, UnitType.Pixel)
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        ''' <summary>
        ''' Row cells of the SMS column are centred.
        ''' </summary>
        Private Sub __BuildControl__control110(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        Private Function __BuildControl__control103() As TemplateField
            Dim field As New TemplateField()
            ' A header template takes precedence over HeaderText. This header therefore shows the
            ' Send Sms label and the select-all box, not "Sl#".
            field.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control104))
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control107), Nothing)
            field.HeaderText = "Sl#"
            __BuildControl__control109(field.HeaderStyle)
            __BuildControl__control110(field.ItemStyle)
            Return field
        End Function

        ''' <summary>
        ''' Seventeen columns. Sl# is cell 0, Mobile is cell 4, and the SMS column is cell 16.
        ''' </summary>
        Private Sub __BuildControl__control78(columns As DataControlFieldCollection)
            columns.Add(__BuildControl__control79())
            columns.Add(__BuildControl__control84())
            columns.Add(__BuildControl__control85())
            columns.Add(__BuildControl__control86())
            columns.Add(__BuildControl__control87())
            columns.Add(__BuildControl__control92())
            columns.Add(__BuildControl__control93())
            columns.Add(__BuildControl__control94())
            columns.Add(__BuildControl__control95())
            columns.Add(__BuildControl__control96())
            columns.Add(__BuildControl__control97())
            columns.Add(__BuildControl__control98())
            columns.Add(__BuildControl__control99())
            columns.Add(__BuildControl__control100())
            columns.Add(__BuildControl__control101())
            columns.Add(__BuildControl__control102())
            columns.Add(__BuildControl__control103())
        End Sub

        ''' <summary>
        ''' Results grid for the donor/camp search, with the same width, styling and paging as the
        ''' bag grid.
        ''' </summary>
        Private Function __BuildControlgrdDonarCamp() As GridView
            Dim grid As New GridView()
            Me.grdDonarCamp = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "grdDonarCamp"
            grid.Width = New Unit(100, UnitType.Percentage)
            grid.CssClass = "grdDetails"
            grid.AutoGenerateColumns = False
            grid.BorderStyle = BorderStyle.None
            grid.CellSpacing = 1
            ' Same paging rule: PageIndexChanging needs a handler.
            grid.AllowPaging = True
            grid.PageSize = 10
            __BuildControl__control73(grid.AlternatingRowStyle)
            __BuildControl__control74(grid.RowStyle)
            __BuildControl__control75(grid.HeaderStyle)
            __BuildControl__control76(grid.PagerSettings)
            __BuildControl__control77(grid.PagerStyle)
            __BuildControl__control78(grid.Columns)
            Return grid
        End Function

        ''' <summary>
        ''' Checkbox placed just before the divSMS block, with no label, class or handler set here.
        ''' </summary>
        Private Function __BuildControlChk_VisibleSmSDet() As HtmlInputCheckBox
            Dim chk As New HtmlInputCheckBox()
            Me.Chk_VisibleSmSDet = chk
            Dim attrs As IAttributeAccessor = chk
            attrs.SetAttribute("type", "checkbox")
            chk.ID = "Chk_VisibleSmSDet"
            Return chk
        End Function

        ''' <summary>
        ''' SMS text area inside divSMS. HtmlTextArea posts its text, which loads into Value on
        ''' postback.
        ''' </summary>
        Private Function __BuildControltxt_SMSContent() As HtmlTextArea
            Dim area As New HtmlTextArea()
            Me.txt_SMSContent = area
            Dim attrs As IAttributeAccessor = area
            attrs.SetAttribute("style", "width: 50%; resize: none;")
            ' The inline width of 50% governs layout. Cols and Rows set only the default size and
            ' the 3-line height.
            area.Cols = 5
            area.Rows = 3
            attrs.SetAttribute("title", "SMS Text")
            area.ID = "txt_SMSContent"
            Return area
        End Function

        ''' <summary>
        ''' ImageButton always submits the form. "~" in ImageUrl resolves against the application
        ''' root.
        ''' </summary>
        Private Function __BuildControlbtnSendSMS() As ImageButton
            Dim btn As New ImageButton()
            Me.btnSendSMS = btn
            btn.ApplyStyleSheetSkin(Me)
            ' ToolTip renders as the title attribute of the image input.
            btn.ToolTip = "Click To Send SMS"
            btn.ID = "btnSendSMS"
            btn.ImageUrl = "~/img/sms.png"
            btn.CssClass = "NewButton"
            Return btn
        End Function

        ''' <summary>
        ''' Donor results block. Unlike the other two, it has two resource slices around the grid,
        ''' with the SMS controls after them.
        ''' </summary>
        Private Function __BuildControldivDonarCamp() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.divDonarCamp = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "divDonarCamp"
            Dim attrs As IAttributeAccessor = ctrl
            attrs.SetAttribute("class", "")
            ' Hidden at first, like the other result blocks.
            attrs.SetAttribute("style", "display: none; height: 100%;" & vbCrLf & "                        box-sizing: border-box; width: 100%;")
            Dim parser As IParserAccessor = ctrl
            ' This slice starts at 565 (271+294). The next slice runs 859 to 1131, and the render
            ' method picks up at 1131.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(565, 294, True))
            parser.AddParsedSubObject(__BuildControlgrdDonarCamp())
            ' 565+294=859. The 272 characters here end exactly where the render method's first
            ' slice begins.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(859, 272, True))
            parser.AddParsedSubObject(__BuildControlChk_VisibleSmSDet())
            ' divSMS is plain markup, not a server control. Only client script can reach it by
            ' this ID.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <div id=""divSMS"" style=""display: none;"">" & vbCrLf & "                                "))
            parser.AddParsedSubObject(__BuildControltxt_SMSContent())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            parser.AddParsedSubObject(__BuildControlbtnSendSMS())
            ' Closes divSMS first. The second tag closes markup opened in the resource slices,
            ' because the block's own tag is written by the control.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </div>" & vbCrLf & "                        </div>" & vbCrLf & "                    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Content template of the shared results panel, UpdatePanel2. It holds the three result
        ''' blocks, each followed by its empty-result note, in the order patient, bag, donor.
        ''' </summary>
        Private Sub __BuildControl__control15(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    " & vbCrLf & "                    "))
            parser.AddParsedSubObject(__BuildControlSearchListDiv())
            ' These empty-result notes are plain markup with fixed IDs: infodiv, divBagEmpty and
            ' divEmptyDonarCamp. The server cannot set them directly, and the IDs must match
            ' whatever toggles them.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""cssNoContent"" id=""infodiv"" style=""margin-top: 15px; display: none"">" & vbCrLf & "                        No Patient Found !</div>" & vbCrLf & "                    " & vbCrLf & "                    " & vbCrLf & "                    "))
            parser.AddParsedSubObject(__BuildControlDivBagSearchResult())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""cssNoContent"" id=""divBagEmpty"" style=""margin-top: 15px; display: none"">" & vbCrLf & "                        No Bag Found !</div>" & vbCrLf & "                    " & vbCrLf & "                    " & vbCrLf & "                    "))
            parser.AddParsedSubObject(__BuildControldivDonarCamp())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""cssNoContent"" id=""divEmptyDonarCamp"" style=""margin-top: 59px; display: none"">" & vbCrLf & "                        No Donor Found !</div>" & vbCrLf & "                    " & vbCrLf & "                "))
        End Sub

        ''' <summary>
        ''' Both triggers name buttons that live in UpdatePanel1, outside the panel they refresh.
        ''' </summary>
        Private Function __BuildControl__control112() As AsyncPostBackTrigger
            Dim trigger As New AsyncPostBackTrigger()
            ' The trigger finds its control by ID when the panel loads. Renaming btnSearch or
            ' btnClear without changing it here makes the page throw InvalidOperationException.
            trigger.ControlID = "btnSearch"
            ' EventName must name an event of the target control. ServerClick is HtmlButton's
            ' server click event, and an unknown name throws when the trigger initialises.
            trigger.EventName = "ServerClick"
            Return trigger
        End Function

        Private Function __BuildControl__control113() As AsyncPostBackTrigger
            Dim trigger As New AsyncPostBackTrigger()
            trigger.ControlID = "btnClear"
            trigger.EventName = "ServerClick"
            Return trigger
        End Function

        ''' <summary>
        ''' Adds the patient Search and Clear triggers, in that order.
        ''' </summary>
        Private Sub __BuildControl__control111(triggers As UpdatePanelTriggerCollection)
            triggers.Add(__BuildControl__control112())
            triggers.Add(__BuildControl__control113())
        End Sub

        ''' <summary>
        ''' UpdateMode stays at its default of Always. This results panel therefore also refreshes
        ''' on every other async postback, such as the bag and donor searches, not only on the two
        ''' triggers.
        ''' </summary>
        Private Function __BuildControlUpdatePanel2() As UpdatePanel
            Dim ctrl As New UpdatePanel()
            Me.UpdatePanel2 = ctrl
            ' The content is a template, so the result blocks and grids are built only when this
            ' panel instantiates it.
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control15))
            ctrl.ID = "UpdatePanel2"
            ' Mono's UpdatePanel does not implement IAttributeAccessor, so CObj keeps the check for run time;
            ' the style is set where it does.
            Dim attrs As IAttributeAccessor = TryCast(CObj(ctrl), IAttributeAccessor)
            ' Fills 81% of the form's height, below the search blocks.
            If attrs IsNot Nothing Then attrs.SetAttribute("style", "width: 100%; box-sizing: border-box; height: 81%;")
            __BuildControl__control111(ctrl.Triggers)
            Return ctrl
        End Function

        ''' <summary>
        ''' The page's single server form. All server controls except the title div are built inside
        ''' it.
        ''' </summary>
        Private Function __BuildControlPatientSelect() As HtmlForm
            Dim form As New HtmlForm()
            Me.PatientSelect = form
            form.ID = "PatientSelect"
            form.Name = "PatientSelect"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            ' Added first in the form. UpdatePanel and UpdateProgress need a ScriptManager on the
            ' page, and it must appear before any control that needs it.
            parser.AddParsedSubObject(__BuildControlScriptManager2())
            ' AppLeftDiv is plain markup. It wraps all three search blocks, the progress message
            ' and the results panel.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div style=""width: 100%; height: 91%; box-sizing: border-box; margin-top: 40px; top: 0px;" & vbCrLf & "            left: 0px;"" id=""AppLeftDiv"">" & vbCrLf & "            " & vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlAppSearch())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            " & vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlBlodBagSearh())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlDivDonorCamp())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            " & vbCrLf & "            "))
            ' The progress message sits between the search blocks and the results panel, outside
            ' every update panel.
            parser.AddParsedSubObject(__BuildControlUpdateProgress1())
            ' divMessage is plain markup inside the form, outside every update panel. Async
            ' postbacks do not replace it.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div id=""divMessage"" class=""divNormalMessage"" style=""display: none"">" & vbCrLf & "            </div>" & vbCrLf & "            "))
            ' The results panel comes last in AppLeftDiv, after the hidden divMessage.
            parser.AddParsedSubObject(__BuildControlUpdatePanel2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        "))
            Return form
        End Function

        ''' <summary>
        ''' Called from FrameworkInitialize with Me as the page. It builds the page's two direct
        ''' children, title then form, and installs the render method.
        ''' </summary>
        Private Sub __BuildControlTree(page As bloodbank_bloodbanksearch_aspx)
            ' Culture is set before any control exists, so the Sl# numbers, formatted with
            ' CurrentCulture, follow the request culture.
            Me.InitializeCulture()
            Dim title As HtmlGenericControl = __BuildControldivPatientTitle()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(title)
            Dim form As HtmlForm = __BuildControlPatientSelect()
            parser.AddParsedSubObject(form)
            ' With a render delegate set, the children appear only where __Render__control1
            ' renders them, not through the default child loop.
            page.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control1))
        End Sub

        ''' <summary>
        ''' Writes the page markup around the two top-level children. Resource slices and literal
        ''' writes alternate, and the slices sit end to end: 1131+1955=3086, 3086+319=3405,
        ''' 3405+325=3730 and 3730+8904=12634. Making one slice longer or shorter therefore shifts
        ''' every offset after it.
        ''' </summary>
        Private Sub __Render__control1(writer As HtmlTextWriter, parameterContainer As Control)
            ' First resource slice, characters 1131 to 3085. It starts right after the last slice
            ' the control builders read (859+272=1131) and leads into the script that the SearchBy
            ' value completes.
            Me.WriteUTF8ResourceString(writer, 1131, 1955, False)
            ' Request looks in the query string, form, cookies and server variables in that order,
            ' so SearchBy can come from any of them. JavaScriptStringEncode escapes quotes,
            ' backslashes and angle brackets, which keeps the value inside the single-quoted
            ' script literal that the next write closes. A missing parameter gives Nothing, which
            ' encodes to an empty literal.
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("SearchBy")))
            ' Closes the quoted SearchBy literal, then writes script that checks ptSearch against
            ' Patient ID, Patient Name and Blood Group. For Patient ID, the box gets SearchValue
            ' trimmed and upper-cased, so ab12 becomes AB12.
            writer.Write("'" & vbCrLf & vbCrLf & "            if (($.trim(ptSearch) == ""Patient ID"") || ($.trim(ptSearch) == ""Patient Name"") || ($.trim(ptSearch) == ""Blood Group"")) {" & vbCrLf & "                if ($.trim(ptSearch) == ""Patient ID"") {" & vbCrLf & "                    $('#txtSearchPatientID').val($.trim('")
            ' Each SearchValue write lands inside a quoted script string, so every occurrence has
            ' to go through the same encoder.
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("SearchValue")))
            ' Patient Name branch. The name box gets the same trimmed, upper-cased SearchValue.
            writer.Write("').toUpperCase());" & vbCrLf & "                } else if ($.trim(ptSearch) == ""Patient Name"") {" & vbCrLf & "                    $('#txtSearchName').val($.trim('")
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("SearchValue")))
            ' Blood Group branch. It sets the list by id #DRPbloodGroups, and the quoted value
            ' opened here is closed by the resource slice that follows.
            writer.Write("').toUpperCase());" & vbCrLf & "                } else if ($.trim(ptSearch) == ""Blood Group"") {" & vbCrLf & "                    $('#DRPbloodGroups').val('")
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("SearchValue")))
            ' Characters 3086 to 3404, starting where the first slice ended (1131+1955=3086). The
            ' slice ends inside another quoted script string that the next SearchValue fills.
            Me.WriteUTF8ResourceString(writer, 3086, 319, True)
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("SearchValue")))
            ' Closes that string with trim and upper-casing, then writes the Segment No test,
            ' which fills #txtSegNo.
            writer.Write("').toUpperCase());" & vbCrLf & "                }" & vbCrLf & "                if ($.trim(ptSearch) == ""Segment No"") {" & vbCrLf & "                    $('#txtSegNo').val($.trim('")
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("SearchValue")))
            ' Characters 3405 to 3729. Like the previous slice, it ends inside an open script
            ' string that SearchValue fills.
            Me.WriteUTF8ResourceString(writer, 3405, 325, True)
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("SearchValue")))
            ' Camp branch. It sets #cmb_Camp by value, and the string opened here is closed by the
            ' long slice that follows.
            writer.Write("').toUpperCase());" & vbCrLf & "                } else if ($.trim(ptSearch) == ""Camp"") {" & vbCrLf & "                    $('#cmb_Camp').val('")
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("SearchValue")))
            ' The longest slice, 8904 characters from 3730. It runs up to the point where the
            ' title div is rendered.
            Me.WriteUTF8ResourceString(writer, 3730, 8904, True)
            ' Controls(0) is the title div and Controls(1) is the form, in the order
            ' __BuildControlTree adds them. Reordering or removing either add changes what renders
            ' here, or makes the index fail.
            parameterContainer.Controls(0).RenderControl(writer)
            ' Opens PGBorder between the title and the form, so the form's markup renders inside
            ' it.
            writer.Write(vbCrLf & "    <div id=""PGBorder"">" & vbCrLf & "        ")
            parameterContainer.Controls(1).RenderControl(writer)
            ' Last slice, 486 characters from 12634, ending at 13120 after the form.
            Me.WriteUTF8ResourceString(writer, 12634, 486, True)
        End Sub

        ''' <summary>
        ''' Builds the page on each request in a fixed order: base setup, resource pointer, control
        ''' tree, file dependencies, then request validation.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' This must run before the tree is built, because the resource-based literals and the
            ' render method both read slices of this shared resource.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Registers the two file dependencies with this request, reusing the shared wrapped
            ' object.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation for this request. Values are checked when a collection
            ' is first read, so a flagged SearchValue throws HttpRequestValidationException at
            ' that read during render, not here.
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' This fixed value is mixed into view state validation. Changing it makes view state
        ''' posted from pages rendered before the change fail to load.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1961111549
        End Function

        ''' <summary>
        ''' Passes straight to the base Page, which runs the life cycle that calls
        ''' FrameworkInitialize and then the render method.
        ''' </summary>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
