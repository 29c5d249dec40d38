' Builds the control tree and markup for the full-screen TV display page at
' ~/TV/TVFullScreen.aspx, on top of the DisplaySystem_TVFullScreen base class. The first
' constructed instance loads a shared string resource and the file dependency list, and
' FrameworkInitialize then points the page at that resource before __BuildControlTree assembles
' the head, a form, and an audio block after the form. The form holds a header, a token and media
' area, and two news tickers, mostly inside partial-refresh UpdatePanels. Each builder stores its
' control in the field of the same name so other page code can reach it. The head is written by
' __Render__control2, which emits its children by index, mixed with literal script tags and
' resource slices, so the order of children in __BuildControl__control2 must match those indexes.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' The page class for this address. IRequiresSessionState gives each request read and write
    ''' access to session state, and DebuggerNonUserCode on the builders below lets the debugger
    ''' step over them.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class tv_tvfullscreen_aspx
        Inherits DisplaySystem_TVFullScreen
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance of the page type. It is set once the first constructor has
        ''' loaded the resource and dependencies, and later instances then reuse that data instead
        ''' of reading it again.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource block. WriteUTF8ResourceString and
        ''' CreateResourceBasedLiteralControl copy slices of it, each given as an offset and a
        ''' length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped list of the page's source files, read once and added to every instance in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every instance before anything else, because the resource read and the
            ' dependency paths below are resolved against this page.
            Me.AppRelativeVirtualPath = "~/TV/TVFullScreen.aspx"
            ' Only the first instance loads the resource. The flag is set only after both loads
            ' finish, so if either one throws, the next instance tries again.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' Editing either file makes ASP.NET rebuild the page.
                __fileDependencies = GetWrappedFileDependencies(New String() {"~/TV/TVFullScreen.aspx", "~/TV/TVFullScreen.aspx.vb"})
                __initialized = True
            End If
            ' ScriptTimeout is given in seconds. It is set again on every instance, so each
            ' request to this page gets the same limit.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off automatic wiring of handlers by name, such as Page_Load. Any
        ''' lifecycle handler must be attached explicitly to run.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlTitle
            ' An empty title, kept as child 0 of the head so the render method can write it first.
            Return New HtmlTitle()
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlMeta
            ' A refresh meta tag with Content 900, which asks the browser to reload every 900
            ' seconds (15 minutes). __Render__control2 writes this tag, child 1, between "<!--"
            ' and "-->", so the browser receives it only as an HTML comment and does not act on
            ' it.
            Dim ctrl As New HtmlMeta()
            CType(ctrl, IAttributeAccessor).SetAttribute("http-equiv", "refresh")
            ctrl.Content = "900"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlLink
            ' Child 2 of the head, the page's main stylesheet, rendered straight after the
            ' commented-out refresh tag.
            Dim ctrl As New HtmlLink()
            ctrl.Href = "css/style.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As HtmlLink
            ' Child 3 of the head, the favicon link.
            Dim ctrl As New HtmlLink()
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
            ctrl.Href = "Img/favicon.ico"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As HtmlLink
            ' Child 4 of the head, rendered just before the first resource slice (offset 0, length
            ' 424).
            Dim ctrl As New HtmlLink()
            ctrl.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As HtmlLink
            ' Child 5 of the head, rendered after the first resource slice and before the two
            ' literal script tags. It points at the same stylesheet address as child 4.
            Dim ctrl As New HtmlLink()
            ctrl.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As HtmlLink
            ' Child 6, rendered between the table and clock scripts and the ticker script tag.
            Dim ctrl As New HtmlLink()
            ctrl.Href = "../jqueryui/css/ClockStyle.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As HtmlLink
            ' Child 7. It and child 8 are written back to back just before the second resource
            ' slice.
            Dim ctrl As New HtmlLink()
            ctrl.Href = "js/style.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As HtmlLink
            ' Child 8, the last indexed head child. __Render__control2 reads no index above this.
            Dim ctrl As New HtmlLink()
            ctrl.Href = "js/theme.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlHead
            ' Because this is an HtmlHead, the page exposes it as Page.Header, so stylesheets or
            ' title text set from code land here.
            Dim ctrl As New HtmlHead("head")
            Dim parser As IParserAccessor = ctrl
            ' The order of these nine calls fixes Controls(0) to Controls(8) as used in
            ' __Render__control2. Adding, removing or reordering a child here shifts those
            ' indexes, and the render method would then write the wrong tag or fail on a missing
            ' index.
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControl__control11())
            ' Replaces the head's normal child-by-child rendering with __Render__control2, so only
            ' what that method writes reaches the output.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control2))
            Return ctrl
        End Function

        ''' <summary>
        ''' Writes the head's contents in a fixed order: the title, the refresh tag inside an HTML
        ''' comment, three links, a resource slice, another link, two script tags, the clock
        ''' stylesheet, the ticker script tag, two more stylesheets, and then a run of resource
        ''' slices with the "type" request value between them.
        ''' </summary>
        Private Sub __Render__control2(writer As HtmlTextWriter, parameterContainer As Control)
            parameterContainer.Controls(0).RenderControl(writer)
            ' The comment opened here and closed after Controls(1) is what stops the browser from
            ' acting on the refresh meta tag.
            writer.Write(vbCrLf & vbCrLf & "    <!--")
            parameterContainer.Controls(1).RenderControl(writer)
            writer.Write("-->" & vbCrLf & "    ")
            parameterContainer.Controls(2).RenderControl(writer)
            parameterContainer.Controls(3).RenderControl(writer)
            parameterContainer.Controls(4).RenderControl(writer)
            ' Copies bytes 0 to 423 of the page resource (offset 0, length 424). The True argument
            ' marks that slice as ASCII only.
            Me.WriteUTF8ResourceString(writer, 0, 424, True)
            parameterContainer.Controls(5).RenderControl(writer)
            writer.Write(vbCrLf & "    <script type=""text/javascript"" src=""../jqueryui/js/jquery.dataTables.js""></script>" & vbCrLf & "    <script src=""../jqueryui/js/Clock_Plug_in.min.js"" type=""text/javascript""></script>" & vbCrLf & "    ")
            parameterContainer.Controls(6).RenderControl(writer)
            writer.Write(vbCrLf & "    <script src=""js/jquery.tickerNews.min.js"" type=""text/javascript""></script>" & vbCrLf & "    ")
            parameterContainer.Controls(7).RenderControl(writer)
            parameterContainer.Controls(8).RenderControl(writer)
            ' Starts at 424, where the previous slice ended, and takes 1533 bytes, so it ends at
            ' 1956. The next slice begins at 424 + 1533 = 1957. Offsets must stay contiguous like
            ' this or markup would be skipped or repeated.
            Me.WriteUTF8ResourceString(writer, 424, 1533, True)
            ' Request("type") looks the key up across the query string, form, cookies and server
            ' variables. The value is HTML-encoded before it goes into the head markup between the
            ' two resource slices.
            writer.Write(HttpUtility.HtmlEncode(Request("type")))
            ' Covers offsets 1957 to 10224 (1957 + 8268 = 10225). The False argument means this
            ' slice is not marked ASCII only and is written as UTF-8. The tree's closing literal
            ' picks up at 10225.
            Me.WriteUTF8ResourceString(writer, 1957, 8268, False)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptManger1() As ScriptManager
            ' A ScriptManager is needed by the UpdatePanels and the UpdateProgress on this page,
            ' and it is placed as the form's first control so it comes before all of them.
            Dim ctrl As New ScriptManager()
            ScriptManger1 = ctrl
            ctrl.ID = "ScriptManger1"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivTitle() As HtmlGenericControl
            ' Static heading text inside divhead, placed between the logo and the time panel.
            Dim ctrl As New HtmlGenericControl("div")
            divTitle = ctrl
            ctrl.ID = "divTitle"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                Queue Management System" & vbCrLf & "            "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(container As Control)
            Dim parser As IParserAccessor = container
            ' Adds the time block as plain literal markup. The spnServerDate span is left empty on
            ' the server, so any text in it is set after rendering.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div id=""divTime"" style="""">" & vbCrLf & "                <span id=""spnServerDate"" class=""ServerDate"" style=""font-size: 16px; padding-right: 10px;"">" & vbCrLf & "                </span>" & vbCrLf & "            </div>" & vbCrLf & "            "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlUpdatePanel2() As UpdatePanel
            ' Holds only the time block. With Conditional mode it is re-rendered only when its own
            ' triggers fire or its Update method is called, not on every partial postback.
            Dim ctrl As New UpdatePanel()
            UpdatePanel2 = ctrl
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control12))
            ctrl.ID = "UpdatePanel2"
            ctrl.UpdateMode = UpdatePanelUpdateMode.Conditional
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivhead() As HtmlGenericControl
            ' The page header: a floated logo image, then divTitle, then UpdatePanel2 with the
            ' time, in that order.
            Dim ctrl As New HtmlGenericControl("div")
            divhead = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "divHead")
            ctrl.ID = "divhead"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div style=""float: left;"">" & vbCrLf & "                <img src=""../img/HospitalLogo.png"" class=""HeaderLogo"" />" & vbCrLf & "            </div>" & vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControldivTitle())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlUpdatePanel2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control13(container As Control)
            Dim parser As IParserAccessor = container
            ' The progress template holds only commented-out markup, so while a partial postback
            ' runs nothing visible is shown.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <!--  <div class=""divLoadStatus"">" & vbCrLf & "                 Processing.. Please Wait...  " & vbCrLf & vbCrLf & "                </div>-->" & vbCrLf & "            "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlUpdateProgess1() As UpdateProgress
            ' No AssociatedUpdatePanelID is set, so this progress control reacts to partial
            ' postbacks from any panel on the page.
            Dim ctrl As New UpdateProgress()
            UpdateProgess1 = ctrl
            ctrl.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control13))
            ctrl.ID = "UpdateProgess1"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtslnos() As HtmlInputHidden
            ' Lies outside every UpdatePanel, so a value changed on the server reaches the browser
            ' only on a full page load, not through a partial refresh.
            Dim ctrl As New HtmlInputHidden()
            txtslnos = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "txtslnos"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivItemSelection() As HtmlGenericControl
            ' The main content box inside updPanel1, with a fixed 500px height. Like every control
            ' built from that panel's template, its field is filled only when the panel creates
            ' its template contents.
            Dim ctrl As New HtmlGenericControl("div")
            divItemSelection = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "divItemSelection"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGBorder")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "height: 500px;" & vbCrLf & "                        overflow: none; margin-right: 10px; margin-left: 5px; margin-top: 1%;" & vbCrLf & "                        border: none;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnrefreshs() As HtmlInputButton
            ' A hidden input of type button. It does not submit the form by itself and has no
            ' handler attached here.
            Dim ctrl As New HtmlInputButton()
            btnrefreshs = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnrefreshs"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtmsgslno() As HtmlInputHidden
            ' This and the hidden inputs after it sit inside updPanel1's template, so their values
            ' are posted with the form and are re-rendered whenever updPanel1 refreshes.
            Dim ctrl As New HtmlInputHidden()
            txtmsgslno = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "txtmsgslno"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtvdeoslno() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            txtvdeoslno = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "txtvdeoslno"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlprvNRToken() As HtmlInputHidden
            ' Each hidden input sets TemplateControl to this page, as does every other control in
            ' updPanel1's template, the PlaceHolder, the second ticker and the audio token block.
            Dim ctrl As New HtmlInputHidden()
            prvNRToken = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "prvNRToken"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlprvRVToken() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            prvRVToken = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "prvRVToken"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlprvBRToken() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            prvBRToken = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "prvBRToken"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlPCN_SLNO() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            PCN_SLNO = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "PCN_SLNO"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlprvPtid() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            prvPtid = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "prvPtid"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnvideoheight() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnvideoheight = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnvideoheight"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnvideowidth() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnvideowidth = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnvideowidth"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnfontperc() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnfontperc = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnfontperc"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnvideopos() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnvideopos = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnvideopos"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnvideodispyn() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnvideodispyn = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnvideodispyn"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnscrollnews() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnscrollnews = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnscrollnews"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnnewsduration() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnnewsduration = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnnewsduration"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdndrleaveduration() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdndrleaveduration = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdndrleaveduration"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnOldMsg() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnOldMsg = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnOldMsg"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnNewMsg() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnNewMsg = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnNewMsg"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnCallTime() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnCallTime = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnCallTime"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnPcnSlno() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnPcnSlno = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnPcnSlno"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnPtno() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnPtno = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnPtno"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlinfodiv() As HtmlGenericControl
            ' Hidden by its inline style and holding only an HTML comment, so it shows nothing
            ' until its style or content is changed.
            Dim ctrl As New HtmlGenericControl("div")
            infodiv = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "cssNoContent")
            ctrl.ID = "infodiv"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-top: 59px; display: none")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        <!--  No Token Found ! -->" & vbCrLf & "                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(container As Control)
            ' Whitespace placed between the controls so the rendered markup keeps its line breaks
            ' and indentation.
            Dim indent As String = vbCrLf & "                    "
            Dim parser As IParserAccessor = container
            ' Builds updPanel1's content in a fixed order: the content box, the hidden button, the
            ' seventeen hidden inputs, then infodiv. It runs each time the panel creates its
            ' template, and the field assignments in the called builders happen at that point.
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControldivItemSelection())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlbtnrefreshs())
            parser.AddParsedSubObject(New LiteralControl(indent & indent))
            parser.AddParsedSubObject(__BuildControltxtmsgslno())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControltxtvdeoslno())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlprvNRToken())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlprvRVToken())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlprvBRToken())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlPCN_SLNO())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlprvPtid())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnvideoheight())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnvideowidth())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnfontperc())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnvideopos())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnvideodispyn())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnscrollnews())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnnewsduration())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdndrleaveduration())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnOldMsg())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnNewMsg())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnCallTime())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnPcnSlno())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlhdnPtno())
            parser.AddParsedSubObject(New LiteralControl(indent))
            parser.AddParsedSubObject(__BuildControlinfodiv())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlupdPanel1() As UpdatePanel
            ' The main refreshable area holding the content box and hidden state fields.
            ' Conditional mode means it re-renders only when explicitly updated or triggered.
            Dim ctrl As New UpdatePanel()
            updPanel1 = ctrl
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control14))
            ctrl.ID = "updPanel1"
            ctrl.UpdateMode = UpdatePanelUpdateMode.Conditional
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlmediaWindow() As HtmlGenericControl
            ' An empty box with hidden overflow, placed after updPanel1 inside MedTable. It is not
            ' in an UpdatePanel, so server-side content changes show only on a full page load.
            Dim ctrl As New HtmlGenericControl("div")
            mediaWindow = ctrl
            ctrl.ID = "mediaWindow"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGBorder mwindow")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                overflow: hidden;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlMedTable() As HtmlGenericControl
            ' Spans the full width and one viewport height (100vh) and holds updPanel1 followed by
            ' mediaWindow.
            Dim ctrl As New HtmlGenericControl("div")
            MedTable = ctrl
            ctrl.ID = "MedTable"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "InnTable")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "padding: 0px; overflow: hidden;" & vbCrLf & "            width: 100%; height: 100vh;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlupdPanel1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlmediaWindow())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivData() As HtmlGenericControl
            ' The empty content target of the first ticker. Its class value has a leading space,
            ' which browsers ignore when matching classes.
            Dim ctrl As New HtmlGenericControl("div")
            divData = ctrl
            ctrl.ID = "divData"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", " ti_news")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivScroller() As HtmlGenericControl
            ' Nests the ticker markup as ti_wrapper, ti_slide, ti_content and then divData. The
            ' literal opening and closing tags on either side of divData must stay paired.
            Dim ctrl As New HtmlGenericControl("div")
            divScroller = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%;")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "TickerNews theme2")
            ctrl.ID = "divScroller"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""ti_wrapper"">" & vbCrLf & "                        <div class=""ti_slide"">" & vbCrLf & "                            <div class=""ti_content"">" & vbCrLf & "                                "))
            parser.AddParsedSubObject(__BuildControldivData())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </div>" & vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlplhldr() As PlaceHolder
            ' Wraps the first ticker. Setting this PlaceHolder's Visible to False hides
            ' divScroller and everything inside it.
            Dim ctrl As New PlaceHolder()
            plhldr = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "plhldr"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControldivScroller())
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control15(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlplhldr())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControluplDetail() As UpdatePanel
            ' Holds the first ticker. Conditional mode, so it refreshes only when told to or
            ' triggered.
            Dim ctrl As New UpdatePanel()
            uplDetail = ctrl
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control15))
            ctrl.ID = "uplDetail"
            ctrl.UpdateMode = UpdatePanelUpdateMode.Conditional
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivData1() As HtmlGenericControl
            ' The content target of the second ticker, with the same structure as divData.
            Dim ctrl As New HtmlGenericControl("div")
            divData1 = ctrl
            ctrl.ID = "divData1"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", " ti_news")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivScroller1() As HtmlGenericControl
            ' A second ticker with the same nested markup as divScroller, kept inside
            ' UpdatePanel1News.
            Dim ctrl As New HtmlGenericControl("div")
            divScroller1 = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%;")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "TickerNews theme2")
            ctrl.ID = "divScroller1"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""ti_wrapper"">" & vbCrLf & "                        <div class=""ti_slide"">" & vbCrLf & "                            <div class=""ti_content"">" & vbCrLf & "                                "))
            parser.AddParsedSubObject(__BuildControldivData1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </div>" & vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control16(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControldivScroller1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "         "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlUpdatePanel1News() As UpdatePanel
            ' UpdateMode is not set, so it keeps the default Always and is re-rendered on every
            ' partial postback, unlike the Conditional panels.
            Dim ctrl As New UpdatePanel()
            UpdatePanel1News = ctrl
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control16))
            ctrl.ID = "UpdatePanel1News"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlVText() As HtmlInputText
            ' A visible-type text box of fixed width inside the hidden Audiotokendiv.
            Dim ctrl As New HtmlInputText()
            VText = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "VText"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:200px;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlAudiotokendiv() As HtmlGenericControl
            ' Hidden with display:none. It holds VText, a voice selector with one option and a
            ' Speak button, all written as literal markup except VText.
            Dim ctrl As New HtmlGenericControl("div")
            Audiotokendiv = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "Audiotokendiv"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("       " & vbCrLf & "     "))
            parser.AddParsedSubObject(__BuildControlVText())
            parser.AddParsedSubObject(New LiteralControl("      " & vbCrLf & "     <select id=""voiceSelect"">     " & vbCrLf & "      <option data-lang=""en-GB"" data-name=""Microsoft Hazel Desktop - English (Great Britain)"">Google English</option>" & vbCrLf & "     </select> " & vbCrLf & "     <button id=""btn"">Speak</button>" & vbCrLf & "       "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "      " & vbCrLf & "     "))
            parser.AddParsedSubObject(__BuildControlAudiotokendiv())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlUpdatePanle1token() As UpdatePanel
            ' Also left at the default update mode, Always, so the audio token block is
            ' re-rendered on every partial postback.
            Dim ctrl As New UpdatePanel()
            UpdatePanle1token = ctrl
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control17))
            ctrl.ID = "UpdatePanle1token"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            ' The page's only server form. Every UpdatePanel and hidden field above is placed
            ' inside it, so their values post back with it.
            Dim ctrl As New HtmlForm()
            form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            ' Comes first in the form so the ScriptManager exists before any UpdatePanel or
            ' UpdateProgress added below.
            parser.AddParsedSubObject(__BuildControlScriptManger1())
            ' This literal opens the ShowDiv container, and the literal added after MedTable
            ' closes it. Any control inserted between them renders inside ShowDiv.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <input type=""button"" id=""btnFullscreen"" class=""NewButton"" style=""display: none;""" & vbCrLf & "        value=""TEST"" />" & vbCrLf & "    <div id=""divtimespan"" style=""display: none;"">" & vbCrLf & "    </div>" & vbCrLf & "    <div id=""ShowDiv"" style=""overflow: hidden;"" class=""SummaryDiv"">" & vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControldivhead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div style=""margin-bottom: 0px;"" class=""clear"">" & vbCrLf & "        </div>" & vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlUpdateProgess1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControltxtslnos())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlMedTable())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    "))
            ' Added after ShowDiv is closed, so both ticker panels and the audio token panel
            ' render below the main display area.
            parser.AddParsedSubObject(__BuildControluplDetail())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "   " & vbCrLf & "   "))
            parser.AddParsedSubObject(__BuildControlUpdatePanel1News())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(__BuildControlUpdatePanle1token())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlAudioDiv() As HtmlGenericControl
            ' Placed after the form. Its autoplay audio element plays the alert sound each time
            ' the full page loads.
            Dim ctrl As New HtmlGenericControl("div")
            AudioDiv = ctrl
            ctrl.ID = "AudioDiv"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <audio class=""audioDemo"" autoplay>" & vbCrLf & "<source src=""../tv/Audio/Alert.wav"" type=""audio/wav"">" & vbCrLf & "        Your browser does not support the audio element. </audio>" & vbCrLf & "    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(target As tv_tvfullscreen_aspx)
            ' Called before any control is created, so a culture set there applies to everything
            ' built below.
            InitializeCulture()
            Dim parser As IParserAccessor = target
            ' Carries the doctype and the opening html tag, which the head control then follows.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(__BuildControl__control2())
            ' Opens the body and calls the client-side function TriggerClick when the page
            ' finishes loading.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body onload=""TriggerClick();"">" & vbCrLf & "    "))
            parser.AddParsedSubObject(__BuildControlform1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "   "))
            parser.AddParsedSubObject(__BuildControlAudioDiv())
            ' Finishes the markup with the resource slice at offset 10225, length 1126. The slice
            ' starts where the last head slice ended (1957 + 8268 = 10225) and ends at 11350.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(10225, 1126, True))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Points this instance at the shared resource loaded in the constructor, starting at
            ' offset 0, which every offset used here is measured from.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Registers the source files so that a change to either one makes the page be rebuilt.
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed number identifying this page type to the framework. It must stay the same
            ' between requests so that view state posted back is matched to this page.
            Return -1495710274
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            ' Runs the standard page lifecycle: initialization, events and rendering, which in
            ' turn call FrameworkInitialize and the render method above.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
