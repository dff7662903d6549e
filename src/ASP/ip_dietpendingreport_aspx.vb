Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    Public Class ip_dietpendingreport_aspx
        Inherits Global.IP_dietPendingReport
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' The dependency list is held in shared fields, so only the first instance built in
            ' the application domain computes it; later instances reuse it when
            ' FrameworkInitialize registers it.
            Me.AppRelativeVirtualPath = "~/IP/dietPendingReport.aspx"
            If Not __initialized Then
                Dim dependencies As String() = New String() {"~/IP/dietPendingReport.aspx", "~/IP/dietPendingReport.aspx.vb"}
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False stops methods from being wired up by name, so the base class's Page_Load
        ''' runs only because it is declared with Handles Me.Load.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlLink
            Dim link As New HtmlLink()
            ' The three stylesheet builders differ only in the href; relative "../" paths resolve
            ' against the IP folder the page is served from.
            link.Href = "../CSS/bluestyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/StyleReport.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/EMRPatientRecord.css"
            ' HTML treats rel values case-insensitively, so "Stylesheet" behaves the same as
            ' "stylesheet" above.
            CType(link, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As HtmlLink
            Dim link As New HtmlLink()
            CType(link, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
            link.Href = "../img/favicon.ico"
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As HtmlTitle
            ' The title element is created with no text, so the head always contains an empty
            ' title.
            Dim title As New HtmlTitle()
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlHead
            ' Children are added in a fixed order: the stylesheets at indexes 0 to 2, the favicon
            ' at 3 and the title at 4. __Render__control2 renders by these indexes, so any child
            ' added, removed or reordered here must be matched there.
            Dim head As New HtmlHead("head")
            Dim link1 As HtmlLink = __BuildControl__control3()
            Dim link2, link3, link4 As HtmlLink
            Dim title As HtmlTitle
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(link1)
            link2 = __BuildControl__control4()
            parser.AddParsedSubObject(link2)
            link3 = __BuildControl__control5()
            parser.AddParsedSubObject(link3)
            link4 = __BuildControl__control6()
            parser.AddParsedSubObject(link4)
            title = __BuildControl__control7()
            parser.AddParsedSubObject(title)
            ' The render delegate replaces default child rendering so that literal script blocks
            ' can be written between the child controls.
            head.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control2))
            Return head
        End Function

        ''' <summary>
        ''' Writes the head: the three stylesheets, the jQuery script, the favicon and title, then
        ''' an inline script. jQuery must come before the inline script because that script calls
        ''' $(document).ready and binds handlers with jQuery.
        ''' </summary>
        Private Sub __Render__control2(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            parameterContainer.Controls(0).RenderControl(__w)
            parameterContainer.Controls(1).RenderControl(__w)
            parameterContainer.Controls(2).RenderControl(__w)
            __w.Write(vbCrLf & "   <script type=""text/javascript"" src=""../jqueryui/js/jquery-1.9.0.js""></script>" & vbCrLf & "    ")
            parameterContainer.Controls(3).RenderControl(__w)
            parameterContainer.Controls(4).RenderControl(__w)
            ' The close handler is delegated from body, so it also reaches #imgbtnclose and
            ' #btnDialogClose, which the form writes as plain markup rather than server controls.
            __w.Write(vbCrLf & "    <script type=""text/javascript"">" & vbCrLf & "        $(document).ready(function () {" & vbCrLf & "            //////////////Close dialogbox /////////////////////" & vbCrLf & "            $('body').on('click', '#imgbtnclose,#btnDialogClose', '', function () {" & vbCrLf & "                if ('")
            ' Request("Page") is read from the request collections and JavaScript-string-encoded
            ' before it is placed inside single quotes, so a quote in the value cannot end the
            ' string. A missing value encodes to an empty string. With ?Page=x the test reads 'x'
            ' != '', so Close goes back in history; with no Page value it closes the window.
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Page")))
            __w.Write("' != '') {" & vbCrLf & "                    window.history.back();" & vbCrLf & "                } else {" & vbCrLf & "                    window.close();" & vbCrLf & "                }" & vbCrLf & "            });" & vbCrLf & "            $('#btnPrint').click(function () {" & vbCrLf & "                window.print();" & vbCrLf & "                return false;" & vbCrLf & "            });" & vbCrLf & "        });" & vbCrLf & "    </script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlspTitle() As HtmlGenericControl
            Dim span As New HtmlGenericControl("span")
            ' Assigning the inherited field gives the base class's code a handle on this span.
            ' PrintDietReport later clears the "Print Preview" text.
            spTitle = span
            span.ID = "spTitle"
            Dim parser As IParserAccessor = span
            parser.AddParsedSubObject(New LiteralControl("Print Preview"))
            Return span
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlPrintAreaDiv() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            ' PrintDietReport fills this div with either the finished report HTML or an error
            ' message. Until then it holds only whitespace.
            PrintAreaDiv = div
            div.ID = "PrintAreaDiv"
            CType(div, IAttributeAccessor).SetAttribute("style", "display:block")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return div
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim titleSpan, printDiv As HtmlGenericControl
            Dim parser As IParserAccessor = form
            ' The Print and Close inputs are plain HTML buttons, not server controls, so they
            ' never post back. The script written into the head handles both of them.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div>" & vbCrLf & "        <div class=""TitleDisplay"">"))
            titleSpan = __BuildControlspTitle()
            parser.AddParsedSubObject(titleSpan)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <img id=""imgbtnclose"" src=""../img/close.png"" alt=""Close"" title=""Close"" />" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""ReportArea"">" & vbCrLf & "            <div class=""ButtonBar"">" & vbCrLf & "                <input type=""button"" id=""btnPrint"" value=""Print"" class=""button"" />" & vbCrLf & "                <input type=""button"" id=""btnDialogClose"" value=""Close"" class=""button"" />" & vbCrLf & "            </div>" & vbCrLf & "            "))
            printDiv = __BuildControlPrintAreaDiv()
            parser.AddParsedSubObject(printDiv)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "    </div>" & vbCrLf & "    "))
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As ip_dietpendingreport_aspx)
            ' Culture setup runs before any child control is built.
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = __BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first and the tree is built before Load fires, so
            ' spTitle, PrintAreaDiv and form1 are already assigned when Page_Load uses them.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            ' With validation turned on, values such as IpNo are checked when they are read. In
            ' PrintDietReport that read sits inside the Try, so rejected input ends in its Catch
            ' block.
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 767914419
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
