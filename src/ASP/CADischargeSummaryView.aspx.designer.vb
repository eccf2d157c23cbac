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
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlMeta
        Dim meta As New HtmlMeta()
        DirectCast(meta, IAttributeAccessor).SetAttribute("http-equiv", "Content-Type")
        meta.Content = "text/html; charset=utf-8"
        Return meta
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlTitle
        Dim pageTitle As New HtmlTitle()
        Dim parser As IParserAccessor = pageTitle
        parser.AddParsedSubObject(New LiteralControl("Discharge Summary"))
        Return pageTitle
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../css/EMRStyle.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../css/EMRPatientRecord.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlHead
        Dim head As New HtmlHead("head")
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(__BuildControl__control3())
        parser.AddParsedSubObject(__BuildControl__control4())
        parser.AddParsedSubObject(__BuildControl__control5())
        parser.AddParsedSubObject(__BuildControl__control6())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 359, True))
        parser.AddParsedSubObject(__BuildControl__control7())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(359, 2424, True))
        Return head
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlscriptmanager1() As ScriptManager
        Dim manager As New ScriptManager()
        scriptmanager1 = manager
        manager.ID = "scriptmanager1"
        Return manager
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlimgPdfPrint() As HtmlImage
        Dim image As New HtmlImage()
        imgPdfPrint = image
        image.Src = "../Img/Icon_Print.jpg"
        image.Alt = "Print"
        DirectCast(image, IAttributeAccessor).SetAttribute("title", "Print Report")
        DirectCast(image, IAttributeAccessor).SetAttribute("style", "border: none;")
        image.ID = "imgPdfPrint"
        Return image
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtprint() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btprint = button
        DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btprint"
        DirectCast(button, IAttributeAccessor).SetAttribute("class", "NewButton")
        button.Value = "Print"
        DirectCast(button, IAttributeAccessor).SetAttribute("style", "display: none;")
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnExport() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btnExport = button
        DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btnExport"
        DirectCast(button, IAttributeAccessor).SetAttribute("class", "NewButton")
        button.Value = "Export"
        DirectCast(button, IAttributeAccessor).SetAttribute("style", "display: none;")
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldivTools1() As HtmlGenericControl
        Dim toolsDiv As New HtmlGenericControl("div")
        divTools1 = toolsDiv
        toolsDiv.ID = "divTools1"
        DirectCast(toolsDiv, IAttributeAccessor).SetAttribute("class", "tblReportTools")
        DirectCast(toolsDiv, IAttributeAccessor).SetAttribute("style", "vertical-align: middle; right: 7px;" & vbCrLf & "        position: fixed;")
        Dim parser As IParserAccessor = toolsDiv
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <a href=""javascript:PrintDSpdf();"" class='aPrintpdf'>" & vbCrLf & "            "))
        parser.AddParsedSubObject(__BuildControlimgPdfPrint())
        parser.AddParsedSubObject(New LiteralControl("</a>" & vbCrLf & "        "))
        parser.AddParsedSubObject(__BuildControlbtprint())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        parser.AddParsedSubObject(__BuildControlbtnExport())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return toolsDiv
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlDivDischarge() As HtmlGenericControl
        Dim dischargeDiv As New HtmlGenericControl("div")
        DivDischarge = dischargeDiv
        dischargeDiv.ID = "DivDischarge"
        DirectCast(dischargeDiv, IAttributeAccessor).SetAttribute("style", "width: 98%; padding: 0px; margin-top: 40px;")
        Dim parser As IParserAccessor = dischargeDiv
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return dischargeDiv
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlfrmDisSummary() As HtmlForm
        Dim form As New HtmlForm()
        frmDisSummary = form
        form.ID = "frmDisSummary"
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        parser.AddParsedSubObject(__BuildControlscriptmanager1())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2783, 267, True))
        parser.AddParsedSubObject(__BuildControldivTools1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div class=""Clear"">" & vbCrLf & "    </div>" & vbCrLf & "    "))
        parser.AddParsedSubObject(__BuildControlDivDischarge())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return form
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As casualty_cadischargesummaryview_aspx)
        InitializeCulture()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & "<html>" & vbCrLf))
        parser.AddParsedSubObject(__BuildControl__control2())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        parser.AddParsedSubObject(__BuildControlfrmDisSummary())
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
        Return 977323306
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
