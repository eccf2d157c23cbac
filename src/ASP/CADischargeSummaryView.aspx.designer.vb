Option Strict On
Option Explicit On

Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
<CompilerGlobalScope()>
Public Class casualty_cadischargesummaryview_aspx
    Inherits Global.Casualty_CADischargeSummaryView
    Implements Global.System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Casualty/CADischargeSummaryView.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/Casualty/CADischargeSummaryView.aspx"
            dependencies(1) = "~/Casualty/CADischargeSummaryView.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Dim result As Boolean = False
            Return result
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlMeta
        Dim result As HtmlMeta
        Dim meta As New HtmlMeta()
        DirectCast(meta, IAttributeAccessor).SetAttribute("http-equiv", "Content-Type")
        meta.Content = "text/html; charset=utf-8"
        result = meta
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlTitle
        Dim result As HtmlTitle
        Dim pageTitle As New HtmlTitle()
        Dim parser As IParserAccessor = pageTitle
        parser.AddParsedSubObject(New LiteralControl("Discharge Summary"))
        result = pageTitle
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlLink
        Dim result As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../css/EMRStyle.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
        result = link
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As HtmlLink
        Dim result As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../css/EMRPatientRecord.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
        result = link
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As HtmlLink
        Dim result As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        result = link
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlHead
        Dim result As HtmlHead
        Dim head As New HtmlHead("head")
        Dim meta As HtmlMeta = __BuildControl__control3()
        Dim pageTitle As HtmlTitle
        Dim styleLink, recordLink, jqueryLink As HtmlLink
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(meta)
        pageTitle = __BuildControl__control4()
        parser.AddParsedSubObject(pageTitle)
        styleLink = __BuildControl__control5()
        parser.AddParsedSubObject(styleLink)
        recordLink = __BuildControl__control6()
        parser.AddParsedSubObject(recordLink)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 359, True))
        jqueryLink = __BuildControl__control7()
        parser.AddParsedSubObject(jqueryLink)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(359, 2424, True))
        result = head
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlscriptmanager1() As ScriptManager
        Dim result As ScriptManager
        Dim manager As New ScriptManager()
        scriptmanager1 = manager
        manager.ID = "scriptmanager1"
        result = manager
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlimgPdfPrint() As HtmlImage
        Dim result As HtmlImage
        Dim image As New HtmlImage()
        imgPdfPrint = image
        image.Src = "../Img/Icon_Print.jpg"
        image.Alt = "Print"
        DirectCast(image, IAttributeAccessor).SetAttribute("title", "Print Report")
        DirectCast(image, IAttributeAccessor).SetAttribute("style", "border: none;")
        image.ID = "imgPdfPrint"
        result = image
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtprint() As HtmlInputButton
        Dim result As HtmlInputButton
        Dim button As New HtmlInputButton()
        btprint = button
        DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btprint"
        DirectCast(button, IAttributeAccessor).SetAttribute("class", "NewButton")
        button.Value = "Print"
        DirectCast(button, IAttributeAccessor).SetAttribute("style", "display: none;")
        result = button
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnExport() As HtmlInputButton
        Dim result As HtmlInputButton
        Dim button As New HtmlInputButton()
        btnExport = button
        DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btnExport"
        DirectCast(button, IAttributeAccessor).SetAttribute("class", "NewButton")
        button.Value = "Export"
        DirectCast(button, IAttributeAccessor).SetAttribute("style", "display: none;")
        result = button
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldivTools1() As HtmlGenericControl
        Dim result As HtmlGenericControl
        Dim toolsDiv As New HtmlGenericControl("div")
        divTools1 = toolsDiv
        toolsDiv.ID = "divTools1"
        DirectCast(toolsDiv, IAttributeAccessor).SetAttribute("class", "tblReportTools")
        DirectCast(toolsDiv, IAttributeAccessor).SetAttribute("style", "vertical-align: middle; right: 7px;" & vbCrLf & "        position: fixed;")
        Dim printImage As HtmlImage
        Dim printButton, exportButton As HtmlInputButton
        Dim parser As IParserAccessor = toolsDiv
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <a href=""javascript:PrintDSpdf();"" class='aPrintpdf'>" & vbCrLf & "            "))
        printImage = __BuildControlimgPdfPrint()
        parser.AddParsedSubObject(printImage)
        parser.AddParsedSubObject(New LiteralControl("</a>" & vbCrLf & "        "))
        printButton = __BuildControlbtprint()
        parser.AddParsedSubObject(printButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        exportButton = __BuildControlbtnExport()
        parser.AddParsedSubObject(exportButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        result = toolsDiv
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlDivDischarge() As HtmlGenericControl
        Dim result As HtmlGenericControl
        Dim dischargeDiv As New HtmlGenericControl("div")
        DivDischarge = dischargeDiv
        dischargeDiv.ID = "DivDischarge"
        DirectCast(dischargeDiv, IAttributeAccessor).SetAttribute("style", "width: 98%; padding: 0px; margin-top: 40px;")
        Dim parser As IParserAccessor = dischargeDiv
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        result = dischargeDiv
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlfrmDisSummary() As HtmlForm
        Dim result As HtmlForm
        Dim form As New HtmlForm()
        frmDisSummary = form
        form.ID = "frmDisSummary"
        Dim manager As ScriptManager
        Dim toolsDiv, dischargeDiv As HtmlGenericControl
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        manager = __BuildControlscriptmanager1()
        parser.AddParsedSubObject(manager)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2783, 267, True))
        toolsDiv = __BuildControldivTools1()
        parser.AddParsedSubObject(toolsDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div class=""Clear"">" & vbCrLf & "    </div>" & vbCrLf & "    "))
        dischargeDiv = __BuildControlDivDischarge()
        parser.AddParsedSubObject(dischargeDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        result = form
        Return result
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As casualty_cadischargesummaryview_aspx)
        InitializeCulture()
        Dim head As HtmlHead
        Dim form As HtmlForm
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & "<html>" & vbCrLf))
        head = __BuildControl__control2()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        form = __BuildControlfrmDisSummary()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Dim result As Integer = 977323306
        Return result
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
