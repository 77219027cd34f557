' Builds the whole control tree of an appointment-cancellation page at run time. The tree is a
' server form with a script manager, a progress message, a hidden message div, an update panel
' holding the patient details, the cancel-remarks box, three hidden fields and a cancel button,
' and a right-hand block whose second update panel lists slot details. FrameworkInitialize drives
' it: BuildControlTree wraps the form in fixed HTML, and BuildNewAppointment calls the Build
' methods in document order, adding each result to its parent through IParserAccessor. Each Build
' method also stores its control in the page member of the same name. Members built inside the two
' panels are assigned only when a panel instantiates its template.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
''' <summary>
''' Adds control construction and request handling on top of CancelAppointment; members such as
''' txtAE and lblPatient are assigned here but not declared here.
''' </summary>
Public Class dialysis_cancelappointment_aspx
    Inherits CancelAppointment

    ''' <summary>
    ''' Runs before the control tree exists, so it only sets page-level values; the tree is built
    ''' later in FrameworkInitialize.
    ''' </summary>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Dialysis/CancelAppointment.aspx"
        ' ScriptTimeout is in seconds and bounds how long a request may run before the runtime
        ' stops it.
        Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' With False, page event handlers are not bound automatically by method name, so any handler
    ''' must be attached explicitly.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The ScriptManager must sit inside the server form, and it is added first there so the update
    ''' panels and progress control that look it up on the page come after it.
    ''' </summary>
    Private Function BuildScriptManager2() As ScriptManager
        Dim manager As New ScriptManager()
        ScriptManager2 = manager
        manager.ID = "ScriptManager2"
        Return manager
    End Function

    ''' <summary>
    ''' Template body for the progress control: one literal div with the wait text, rebuilt into
    ''' whatever container the UpdateProgress passes in.
    ''' </summary>
    Private Sub BuildLoadMessageTemplate(ByVal container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <div class=""divNormalMessage"" style=""top: 30%; width: 80%; position: absolute;"">" & vbCrLf & "                                Processing.. Please Wait..." & vbCrLf & "                            </div>" & vbCrLf & "                        "))
    End Sub

    Private Function BuildDivLoadMessage() As UpdateProgress
        Dim progress As New UpdateProgress()
        divLoadMessage = progress
        ' No AssociatedUpdatePanelID is set, so this progress template shows during the
        ' asynchronous postback of any update panel on the page.
        progress.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildLoadMessageTemplate))
        progress.ID = "divLoadMessage"
        Return progress
    End Function

    ''' <summary>
    ''' The div begins with display: none and holds only whitespace, so it stays invisible until its
    ''' style and content are changed.
    ''' </summary>
    Private Function BuildDivMessage() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        divMessage = div
        div.ID = "divMessage"
        CType(div, IAttributeAccessor).SetAttribute("class", "divNormalMessage")
        CType(div, IAttributeAccessor).SetAttribute("style", "top: 30%; width: 80%; position: absolute; display: none;")
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        Return div
    End Function

    ''' <summary>
    ''' lblPatient, lblAddress, lblMobile and lblNotes are empty h1 server controls; whatever fills
    ''' them must set their text, since none carries initial content.
    ''' </summary>
    Private Function BuildLblPatient() As HtmlGenericControl
        Dim heading As New HtmlGenericControl("h1")
        lblPatient = heading
        CType(heading, IAttributeAccessor).SetAttribute("style", "margin-left: 0px")
        CType(heading, IAttributeAccessor).SetAttribute("class", "AppStatus")
        heading.ID = "lblPatient"
        Return heading
    End Function

    Private Function BuildLblAddress() As HtmlGenericControl
        Dim heading As New HtmlGenericControl("h1")
        lblAddress = heading
        CType(heading, IAttributeAccessor).SetAttribute("class", "SmallValues")
        heading.ID = "lblAddress"
        Return heading
    End Function

    Private Function BuildLblMobile() As HtmlGenericControl
        Dim heading As New HtmlGenericControl("h1")
        lblMobile = heading
        CType(heading, IAttributeAccessor).SetAttribute("class", "SmallValues")
        heading.ID = "lblMobile"
        Return heading
    End Function

    Private Function BuildLblNotes() As HtmlGenericControl
        Dim heading As New HtmlGenericControl("h1")
        lblNotes = heading
        CType(heading, IAttributeAccessor).SetAttribute("class", "SmallValues")
        heading.ID = "lblNotes"
        Return heading
    End Function

    ''' <summary>
    ''' The remarks box is a server textarea, so its Value comes back on postback.
    ''' </summary>
    Private Function BuildTxtCancelRemarks() As HtmlTextArea
        Dim textArea As New HtmlTextArea()
        txtCancelRemarks = textArea
        textArea.ID = "txtCancelRemarks"
        CType(textArea, IAttributeAccessor).SetAttribute("class", "AppSearchText Mandatory")
        CType(textArea, IAttributeAccessor).SetAttribute("placeholder", "Enter your remarks here..")
        textArea.Rows = 3
        ' maxlength is only an HTML attribute the browser applies while typing; a posted value is
        ' not limited to 70 characters by this control.
        CType(textArea, IAttributeAccessor).SetAttribute("maxlength", "70")
        CType(textArea, IAttributeAccessor).SetAttribute("style", "margin-left: 10px; width: 90%; margin-bottom: 10px;")
        Return textArea
    End Function

    ''' <summary>
    ''' txtAE, txtBK_SLNO and txtLH_CODE are hidden server inputs: their Value is rendered into the
    ''' page and posted back unchanged unless client script alters it, which lets values survive the
    ''' round trip without showing them.
    ''' </summary>
    Private Function BuildTxtAE() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        txtAE = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "txtAE"
        Return hidden
    End Function

    Private Function BuildTxtBK_SLNO() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        txtBK_SLNO = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "txtBK_SLNO"
        Return hidden
    End Function

    Private Function BuildTxtLH_CODE() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        txtLH_CODE = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "txtLH_CODE"
        Return hidden
    End Function

    ''' <summary>
    ''' The only server-side button in the content panel; its caption is a literal child, so
    ''' replacing InnerText or InnerHtml would drop it.
    ''' </summary>
    Private Function BuildBtnSaveAppointment() As HtmlButton
        Dim button As New HtmlButton()
        btnSaveAppointment = button
        button.ID = "btnSaveAppointment"
        CType(button, IAttributeAccessor).SetAttribute("class", "WhiteButton")
        CType(button, IAttributeAccessor).SetAttribute("style", "float: none; width: 128px")
        Dim parser As IParserAccessor = button
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    Cancel Appointment"))
        Return button
    End Function

    ''' <summary>
    ''' Builds the content panel's body in visual order: patient heading, then label/value pairs for
    ''' address, mobile and notes, the remarks box, the hidden fields, and the two buttons. The
    ''' label headings are plain literal markup with no server object.
    ''' </summary>
    Private Function BuildAppContentDiv() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        AppContentDiv = div
        ' Marks the page as the owner template, so the div and its children resolve relative paths
        ' and naming against this page even though they are built inside a template container.
        div.TemplateControl = Me
        div.ID = "AppContentDiv"
        CType(div, IAttributeAccessor).SetAttribute("style", "padding: 3px;")
        Dim patientLabel, addressLabel, mobileLabel, notesLabel As HtmlGenericControl
        Dim remarksBox As HtmlTextArea
        Dim aeField, bookingField, locationField As HtmlInputHidden
        Dim saveButton As HtmlButton
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "                                "))
        patientLabel = BuildLblPatient()
        parser.AddParsedSubObject(patientLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                <h1 nowrap class=""Label"">Address</h1>" & vbCrLf & "                                "))
        addressLabel = BuildLblAddress()
        parser.AddParsedSubObject(addressLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                <h1 nowrap class=""Label"">Mobile</h1>" & vbCrLf & "                                "))
        mobileLabel = BuildLblMobile()
        parser.AddParsedSubObject(mobileLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                <h1 nowrap class=""Label"">Notes</h1>" & vbCrLf & "                                "))
        notesLabel = BuildLblNotes()
        parser.AddParsedSubObject(notesLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                <h1 nowrap class=""Label"">Reason of Cancellation</h1>" & vbCrLf & "                                "))
        remarksBox = BuildTxtCancelRemarks()
        parser.AddParsedSubObject(remarksBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        aeField = BuildTxtAE()
        parser.AddParsedSubObject(aeField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        bookingField = BuildTxtBK_SLNO()
        parser.AddParsedSubObject(bookingField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        locationField = BuildTxtLH_CODE()
        parser.AddParsedSubObject(locationField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        saveButton = BuildBtnSaveAppointment()
        parser.AddParsedSubObject(saveButton)
        ' The Close button is plain literal markup, not a server control, so the page holds no
        ' object for it and can only reach it from client script by its id.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                <button id=""btnCloseAppointment"" class=""WhiteButton"" style=""float: none; width: 100px"">" & vbCrLf & "                                    Close</button>" & vbCrLf & "                            "))
        Return div
    End Function

    ''' <summary>
    ''' Called through the delegate in BuildUpdatePanel2 each time the panel instantiates its
    ''' content, which is when AppContentDiv and its child members get assigned.
    ''' </summary>
    Private Sub BuildContentTemplate(ByVal container As Control)
        Dim contentDiv As HtmlGenericControl
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        contentDiv = BuildAppContentDiv()
        parser.AddParsedSubObject(contentDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
    End Sub

    Private Function BuildUpdatePanel2() As UpdatePanel
        Dim panel As New UpdatePanel()
        UpdatePanel2 = panel
        ' Wrapping the template method in a CompiledTemplateBuilder defers building the patient
        ' section until the UpdatePanel asks for it, and lets the panel re-render just that
        ' section on a partial postback.
        panel.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildContentTemplate))
        panel.ID = "UpdatePanel2"
        Return panel
    End Function

    ''' <summary>
    ''' Each slot-detail heading starts with a fixed literal as its only child; setting the
    ''' heading's InnerText or InnerHtml replaces that text, and without such a call the fixed text
    ''' is what renders.
    ''' </summary>
    Private Function BuildLblAppDate() As HtmlGenericControl
        Dim heading As New HtmlGenericControl("h1")
        lblAppDate = heading
        heading.TemplateControl = Me
        CType(heading, IAttributeAccessor).SetAttribute("class", "SmallValues")
        heading.ID = "lblAppDate"
        Dim parser As IParserAccessor = heading
        parser.AddParsedSubObject(New LiteralControl("18 Feb 2013"))
        Return heading
    End Function

    Private Function BuildLblAppStartTime() As HtmlGenericControl
        Dim heading As New HtmlGenericControl("h1")
        lblAppStartTime = heading
        heading.TemplateControl = Me
        CType(heading, IAttributeAccessor).SetAttribute("class", "SmallValues")
        heading.ID = "lblAppStartTime"
        Dim parser As IParserAccessor = heading
        parser.AddParsedSubObject(New LiteralControl("09:30"))
        Return heading
    End Function

    Private Function BuildLblAppEndTime() As HtmlGenericControl
        Dim heading As New HtmlGenericControl("h1")
        lblAppEndTime = heading
        heading.TemplateControl = Me
        CType(heading, IAttributeAccessor).SetAttribute("class", "SmallValues")
        heading.ID = "lblAppEndTime"
        Dim parser As IParserAccessor = heading
        parser.AddParsedSubObject(New LiteralControl("09:30"))
        Return heading
    End Function

    Private Function BuildLblAppDuration() As HtmlGenericControl
        Dim heading As New HtmlGenericControl("h1")
        lblAppDuration = heading
        heading.TemplateControl = Me
        CType(heading, IAttributeAccessor).SetAttribute("class", "SmallValues")
        heading.ID = "lblAppDuration"
        Dim parser As IParserAccessor = heading
        parser.AddParsedSubObject(New LiteralControl("(15 Mintues)"))
        Return heading
    End Function

    Private Function BuildLblAppDocName() As HtmlGenericControl
        Dim heading As New HtmlGenericControl("h1")
        lblAppDocName = heading
        heading.TemplateControl = Me
        CType(heading, IAttributeAccessor).SetAttribute("class", "SmallValues")
        heading.ID = "lblAppDocName"
        Dim parser As IParserAccessor = heading
        parser.AddParsedSubObject(New LiteralControl("Dr. Doctor Name"))
        Return heading
    End Function

    ''' <summary>
    ''' A paragraph holding a non-breaking space, used only to add vertical space under the slot
    ''' details; it has no ID and no page member.
    ''' </summary>
    Private Function BuildSpacerParagraph() As HtmlGenericControl
        Dim paragraph As New HtmlGenericControl("p")
        paragraph.TemplateControl = Me
        CType(paragraph, IAttributeAccessor).SetAttribute("class", "SmallValues")
        Dim parser As IParserAccessor = paragraph
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                &nbsp;" & vbCrLf & "                            "))
        Return paragraph
    End Function

    ''' <summary>
    ''' Template body for the slot-details panel: a title, then alternating literal label headings
    ''' and server headings for the blocked date, start, end, duration and machine, and finally the
    ''' spacer paragraph.
    ''' </summary>
    Private Sub BuildSlotDetailsTemplate(ByVal container As Control)
        Dim dateLabel, startLabel, endLabel, durationLabel, machineLabel, spacer As HtmlGenericControl
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <h1 class=""AppStatus"" style=""margin-left: 0px;"">Slot Details</h1>" & vbCrLf & "                            <h1 class=""Label"" style=""padding-bottom: 5px"">Blocked on</h1>" & vbCrLf & "                            "))
        dateLabel = BuildLblAppDate()
        parser.AddParsedSubObject(dateLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <h1 class=""Label"" style=""padding-bottom: 5px"">Start on" & vbCrLf & "                            </h1>" & vbCrLf & "                            "))
        startLabel = BuildLblAppStartTime()
        parser.AddParsedSubObject(startLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <h1 class=""Label"" style=""padding-bottom: 5px"">End at</h1>" & vbCrLf & "                            "))
        endLabel = BuildLblAppEndTime()
        parser.AddParsedSubObject(endLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <h1 class=""Label"" style=""padding-bottom: 5px"">Slot Duration</h1>" & vbCrLf & "                            "))
        durationLabel = BuildLblAppDuration()
        parser.AddParsedSubObject(durationLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <h1 class=""Label"" style=""padding-bottom: 5px"">Blocked for Machine</h1>" & vbCrLf & "                            "))
        ' lblAppDocName is the value shown under the Blocked for Machine label, so changing that
        ' label's meaning only requires changing the literal markup above.
        machineLabel = BuildLblAppDocName()
        parser.AddParsedSubObject(machineLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            " & vbCrLf & "                            "))
        spacer = BuildSpacerParagraph()
        parser.AddParsedSubObject(spacer)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            " & vbCrLf & "                        "))
    End Sub

    ''' <summary>
    ''' Same deferred-template pattern as BuildUpdatePanel2, so UpdatePanel3 refreshes the slot
    ''' details independently of the patient section.
    ''' </summary>
    Private Function BuildUpdatePanel3() As UpdatePanel
        Dim panel As New UpdatePanel()
        UpdatePanel3 = panel
        panel.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildSlotDetailsTemplate))
        panel.ID = "UpdatePanel3"
        Return panel
    End Function

    ''' <summary>
    ''' The fixed height with !important keeps the right block's size stable whatever the slot panel
    ''' contains.
    ''' </summary>
    Private Function BuildAppRightBlockDiv() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        AppRightBlockDiv = div
        div.ID = "AppRightBlockDiv"
        CType(div, IAttributeAccessor).SetAttribute("style", "display: block; right: 10px; top: 10px; width: 265px; padding: 3px;height:293px !important")
        Dim slotPanel As UpdatePanel
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        slotPanel = BuildUpdatePanel3()
        parser.AddParsedSubObject(slotPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Return div
    End Function

    ''' <summary>
    ''' Assembles the server form in page order. The script manager comes first, then the progress
    ''' control, the message div, a literal error div and the content panel inside a left div, and
    ''' finally the right block. Reordering these calls changes both the rendered layout and the
    ''' order controls are initialised.
    ''' </summary>
    Private Function BuildNewAppointment() As HtmlForm
        Dim form As New HtmlForm()
        NewAppointment = form
        form.ID = "NewAppointment"
        form.Name = "NewAppointment"
        Dim manager As ScriptManager
        Dim progress As UpdateProgress
        Dim messageDiv As HtmlGenericControl
        Dim contentPanel As UpdatePanel
        Dim rightBlock As HtmlGenericControl
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        ' Must stay ahead of BuildDivLoadMessage and BuildUpdatePanel2, because those controls
        ' need the script manager already registered on the page when they initialise.
        manager = BuildScriptManager2()
        parser.AddParsedSubObject(manager)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div float=""left"">" & vbCrLf & "                "))
        progress = BuildDivLoadMessage()
        parser.AddParsedSubObject(progress)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        messageDiv = BuildDivMessage()
        parser.AddParsedSubObject(messageDiv)
        ' divErrorMessage is literal markup with no server object, so only client script can fill
        ' it.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div id=""divErrorMessage"">" & vbCrLf & "                    </div>" & vbCrLf & "                    "))
        contentPanel = BuildUpdatePanel2()
        parser.AddParsedSubObject(contentPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "                "))
        rightBlock = BuildAppRightBlockDiv()
        parser.AddParsedSubObject(rightBlock)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        Return form
    End Function

    ''' <summary>
    ''' Builds the page as three parts: the literal document head and body opening, the server form,
    ''' and the literal closing tags. All server controls therefore live inside the one HtmlForm.
    ''' </summary>
    Private Sub BuildControlTree(ByVal pageRoot As dialysis_cancelappointment_aspx)
        ' Applies culture settings before any control is created, so values formatted during
        ' construction use the request's culture.
        InitializeCulture()
        Dim form As HtmlForm
        Dim parser As IParserAccessor = pageRoot
        parser.AddParsedSubObject(New LiteralControl("<!DOCTYPE html>" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf & "<head>" & vbCrLf & "    <title>Appointment info</title>" & vbCrLf & "    <link href=""../css/style.css?v1.0"" rel=""stylesheet"" />" & vbCrLf & "    <link href=""../css/CylazaAppointment.css?v1.1"" rel=""stylesheet"" />" & vbCrLf & "</head>" & vbCrLf & "<body style=""background-color: #E3F2FD"">" & vbCrLf & "    <div style=""width: 100%; padding: 10px; box-sizing: border-box;"">" & vbCrLf & "        "))
        form = BuildNewAppointment()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    ''' <summary>
    ''' The base call must run first to set up the page. The tree is then built before any lifecycle
    ''' event, so every member is assigned, apart from those in unbuilt templates, by the time Init
    ''' runs.
    ''' </summary>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
        ' Turns on request validation, so reading form, query string or cookie values that look
        ' like markup or script raises an exception instead of returning the value.
        Request.ValidateInput()
    End Sub

    ''' <summary>
    ''' Returns a fixed number that identifies this page type; ASP.NET compares it when checking
    ''' posted view state, so a posted view state from a different page type is rejected.
    ''' </summary>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1891498052
    End Function

    ''' <summary>
    ''' Only delegates to the base handler, which runs the whole page lifecycle for this request.
    ''' </summary>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
