Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports CKEditor.NET

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class emr_dynamictemplatemaster_aspx
    Inherits Global.EMR_DynamicTemplateMaster
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/EMR/DynamicTemplateMaster.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies As String() = New String(1) {}
            dependencies(0) = "~/EMR/DynamicTemplateMaster.aspx"
            dependencies(1) = "~/EMR/DynamicTemplateMaster.aspx.vb"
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

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlTitle() As HtmlTitle
        Dim ctrl As New HtmlTitle()
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlStyleLink() As HtmlLink
        Dim ctrl As New HtmlLink()
        ctrl.Href = "../css/EMRStyle.css"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPatientRecordLink() As HtmlLink
        Dim ctrl As New HtmlLink()
        ctrl.Href = "../css/EMRPatientRecord.css"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlNSStyleLink() As HtmlLink
        Dim ctrl As New HtmlLink()
        ctrl.Href = "../css/NSStyle.css"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlJQueryUILink() As HtmlLink
        Dim ctrl As New HtmlLink()
        ctrl.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlDateTimePickerLink() As HtmlLink
        Dim ctrl As New HtmlLink()
        ctrl.Href = "../CSS/jquery.datetimepicker.css"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPaginationLink() As HtmlLink
        Dim ctrl As New HtmlLink()
        ctrl.Href = "../CSS/jquery-DT-pagination.css"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlHead() As HtmlHead
        Dim head As New HtmlHead("head")
        Dim titleControl As HtmlTitle = __BuildControlTitle()
        Dim styleLink, patientRecordLink, nsStyleLink, jqueryUILink, dateTimePickerLink, paginationLink As HtmlLink
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(titleControl)
        styleLink = __BuildControlStyleLink()
        parser.AddParsedSubObject(styleLink)
        patientRecordLink = __BuildControlPatientRecordLink()
        parser.AddParsedSubObject(patientRecordLink)
        nsStyleLink = __BuildControlNSStyleLink()
        parser.AddParsedSubObject(nsStyleLink)
        jqueryUILink = __BuildControlJQueryUILink()
        parser.AddParsedSubObject(jqueryUILink)
        dateTimePickerLink = __BuildControlDateTimePickerLink()
        parser.AddParsedSubObject(dateTimePickerLink)
        paginationLink = __BuildControlPaginationLink()
        parser.AddParsedSubObject(paginationLink)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 12030, True))
        Return head
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlScriptManager1() As ScriptManager
        Dim ctrl As New ScriptManager()
        ScriptManager1 = ctrl
        ctrl.ID = "ScriptManager1"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlimgBtnCallControlAdd() As ImageButton
        Dim ctrl As New ImageButton()
        imgBtnCallControlAdd = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "imgBtnCallControlAdd"
        ctrl.CssClass = "btnControlEdit BtnMainEditor"
        ctrl.ImageUrl = "../img/hammer.png"
        ctrl.ToolTip = "Settings"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblTemplateName() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("label")
        lblTemplateName = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "lblTemplateName"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "color: #0063C6; font-family: Arial, sans-serif;" & vbCrLf & "                                text-transform: uppercase; font-size: 14px; font-weight: bold;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtSave() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btSave = ctrl
        ctrl.TemplateControl = Me
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btSave"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "font-weight: normal; float: right;" & vbCrLf & "                                display: none")
        ctrl.Value = "Save Template [Alt+S]"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnPageType() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnPageType = ctrl
        ctrl.TemplateControl = Me
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnPageType"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnEcnSlno() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnEcnSlno = ctrl
        ctrl.TemplateControl = Me
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnEcnSlno"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnParentID() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnParentID = ctrl
        ctrl.TemplateControl = Me
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnParentID"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnEcnOrder() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnEcnOrder = ctrl
        ctrl.TemplateControl = Me
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnEcnOrder"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnMoveUp() As Button
        Dim ctrl As New Button()
        btnMoveUp = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnMoveUp"
        ctrl.Text = "btnMoveUp"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("Style", "display: none")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnMoveDown() As Button
        Dim ctrl As New Button()
        btnMoveDown = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnMoveDown"
        ctrl.Text = "btnMoveDown"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("Style", "display: none")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnShowAddCntrl() As Button
        Dim ctrl As New Button()
        btnShowAddCntrl = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnShowAddCntrl"
        ctrl.Text = ""
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("Style", "display: none")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlplsHolderControlDesign() As PlaceHolder
        Dim ctrl As New PlaceHolder()
        plsHolderControlDesign = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "plsHolderControlDesign"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtCkEditor() As CKEditorControl
        Dim ctrl As New CKEditorControl()
        txtCkEditor = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtCkEditor"
        ctrl.ExtraPlugins = "textbox,label,textarea"
        ctrl.Height = New Unit(250.0R, UnitType.Pixel)
        ctrl.BasePath = "~/ckeditor"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlimg_Div_CC_Close() As ImageButton
        Dim ctrl As New ImageButton()
        img_Div_CC_Close = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "img_Div_CC_Close"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("Style", "float: right;" & vbCrLf & "                            margin-top: -1px; width: 16px; height: 16px;")
        ctrl.ImageUrl = "../img/closeBtn.gif"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtControlLabel() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtControlLabel = ctrl
        ctrl.Name = "txtControlLabel"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "txtControlLabel"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "width: 95%;")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("placeholder", "Control Caption")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlWindowOption() As ListItem
        Dim item As New ListItem()
        item.Value = "newdiv"
        item.Text = "WINDOW"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlHtmlOption() As ListItem
        Dim item As New ListItem()
        item.Value = "html"
        item.Text = "HTML"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlOptControlType() As HtmlSelect
        Dim ctrl As New HtmlSelect()
        OptControlType = ctrl
        ctrl.Name = "OptControlType"
        ctrl.ID = "OptControlType"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
        Dim windowOption As ListItem = __BuildControlWindowOption()
        Dim htmlOption As ListItem
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(windowOption)
        htmlOption = __BuildControlHtmlOption()
        parser.AddParsedSubObject(htmlOption)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnShowHtmlEditor() As HtmlImage
        Dim ctrl As New HtmlImage()
        btnShowHtmlEditor = ctrl
        ctrl.Src = "../img/htmlicon.png"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "width: 24px; height: 24px; padding: 0px; margin-top: 0px;" & vbCrLf & "                                        float: right; display: none")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        ctrl.ID = "btnShowHtmlEditor"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnhtmlset() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnhtmlset = ctrl
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnhtmlset"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnAddControl() As Button
        Dim ctrl As New Button()
        btnAddControl = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnAddControl"
        ctrl.CssClass = "NewButton MyButton"
        ctrl.Text = "Add"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 80px")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbbtnRemoveControl() As Button
        Dim ctrl As New Button()
        bbtnRemoveControl = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "bbtnRemoveControl"
        ctrl.CssClass = "NewButton MyButton"
        ctrl.Text = "Remove"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 80px")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnAddChild() As Button
        Dim ctrl As New Button()
        btnAddChild = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnAddChild"
        ctrl.CssClass = "NewButton MyButton"
        ctrl.Text = "Add Sub"
        ctrl.Visible = False
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 80px")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_CreateControl() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_CreateControl = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "div_CreateControl"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "LGBorder LGShadow")
        Dim closeButton As ImageButton
        Dim controlLabelText As HtmlInputText
        Dim controlTypeSelect As HtmlSelect
        Dim htmlEditorImage As HtmlImage
        Dim htmlSetField As HtmlInputHidden
        Dim addControlButton, removeControlButton, addChildButton As Button
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12030, 346, True))
        closeButton = __BuildControlimg_Div_CC_Close()
        parser.AddParsedSubObject(closeButton)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12376, 419, True))
        controlLabelText = __BuildControltxtControlLabel()
        parser.AddParsedSubObject(controlLabelText)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12795, 419, True))
        controlTypeSelect = __BuildControlOptControlType()
        parser.AddParsedSubObject(controlTypeSelect)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 10%"">" & vbCrLf & "                                    "))
        htmlEditorImage = __BuildControlbtnShowHtmlEditor()
        parser.AddParsedSubObject(htmlEditorImage)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        htmlSetField = __BuildControlhdnhtmlset()
        parser.AddParsedSubObject(htmlSetField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td colspan=""3"" style=""text-align: center; padding-top: 15px;"">" & vbCrLf & "                                    "))
        addControlButton = __BuildControlbtnAddControl()
        parser.AddParsedSubObject(addControlButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        removeControlButton = __BuildControlbbtnRemoveControl()
        parser.AddParsedSubObject(removeControlButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        addChildButton = __BuildControlbtnAddChild()
        parser.AddParsedSubObject(addChildButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </tbody>" & vbCrLf & "                    </table>" & vbCrLf & "                "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlUpdatePanelContent(ByVal __ctrl As Control)
        Dim callControlAddButton As ImageButton
        Dim showAddControlButton As Button
        Dim designPlaceHolder As PlaceHolder
        Dim editor As CKEditorControl
        Dim createControlDiv, templateNameLabel As HtmlGenericControl
        Dim saveButton As HtmlInputButton
        Dim pageTypeField, ecnSlnoField, parentIdField, ecnOrderField As HtmlInputHidden
        Dim moveUpButton, moveDownButton As Button
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(13214, 988, True))
        callControlAddButton = __BuildControlimgBtnCallControlAdd()
        parser.AddParsedSubObject(callControlAddButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            " & vbCrLf & "                        </td>" & vbCrLf & "                        <td style=""width: 75%"">" & vbCrLf & "                            "))
        templateNameLabel = __BuildControllblTemplateName()
        parser.AddParsedSubObject(templateNameLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                        <td style=""width: 20%"">" & vbCrLf & "                            "))
        saveButton = __BuildControlbtSave()
        parser.AddParsedSubObject(saveButton)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(14202, 396, True))
        pageTypeField = __BuildControlhdnPageType()
        parser.AddParsedSubObject(pageTypeField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        ecnSlnoField = __BuildControlhdnEcnSlno()
        parser.AddParsedSubObject(ecnSlnoField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        parentIdField = __BuildControlhdnParentID()
        parser.AddParsedSubObject(parentIdField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        ecnOrderField = __BuildControlhdnEcnOrder()
        parser.AddParsedSubObject(ecnOrderField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        moveUpButton = __BuildControlbtnMoveUp()
        parser.AddParsedSubObject(moveUpButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        moveDownButton = __BuildControlbtnMoveDown()
        parser.AddParsedSubObject(moveDownButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        showAddControlButton = __BuildControlbtnShowAddCntrl()
        parser.AddParsedSubObject(showAddControlButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        designPlaceHolder = __BuildControlplsHolderControlDesign()
        parser.AddParsedSubObject(designPlaceHolder)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(14598, 1453, True))
        editor = __BuildControltxtCkEditor()
        parser.AddParsedSubObject(editor)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(16051, 1042, True))
        createControlDiv = __BuildControldiv_CreateControl()
        parser.AddParsedSubObject(createControlDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                " & vbCrLf & "            "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlUpdatePanel1() As UpdatePanel
        Dim ctrl As New UpdatePanel()
        UpdatePanel1 = ctrl
        ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlUpdatePanelContent))
        ctrl.ID = "UpdatePanel1"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtTemplateName() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtTemplateName = ctrl
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "txtTemplateName"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "width: 95%")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnGenTemplate() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btnGenTemplate = ctrl
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnGenTemplate"
        ctrl.Value = "Generate"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "float: right;" & vbCrLf & "                                margin-right: 5px; margin-top: 5px")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnCreateNewTemplate() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btnCreateNewTemplate = ctrl
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnCreateNewTemplate"
        ctrl.Value = "New"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "float: right;" & vbCrLf & "                                margin-right: 5px; margin-top: 5px;")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllstSavedTemplate() As ListBox
        Dim ctrl As New ListBox()
        lstSavedTemplate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lstSavedTemplate"
        ctrl.CssClass = "ClasslstSavedTemplate"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnGetSavedTemplate() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btnGetSavedTemplate = ctrl
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnGetSavedTemplate"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        ctrl.Value = "Edit Template"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "float: right")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivFooterTools() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        divFooterTools = ctrl
        ctrl.ID = "divFooterTools"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "LGBorder LGShadow")
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "position: fixed;" & vbCrLf & "            bottom: -4px; left: 0px; background-color: #f1f1f1; width: 100%; padding: 10px;" & vbCrLf & "            text-align: right; height: 25px;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(17093, 985, True))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim htmlForm As New HtmlForm()
        form1 = htmlForm
        htmlForm.ID = "form1"
        Dim scriptManagerCtrl As ScriptManager
        Dim updatePanelCtrl As UpdatePanel
        Dim templateNameText As HtmlInputText
        Dim genTemplateButton, createNewTemplateButton As HtmlInputButton
        Dim savedTemplateList As ListBox
        Dim getSavedTemplateButton As HtmlInputButton
        Dim footerToolsDiv As HtmlGenericControl
        Dim parser As IParserAccessor = htmlForm
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18078, 763, True))
        scriptManagerCtrl = __BuildControlScriptManager1()
        parser.AddParsedSubObject(scriptManagerCtrl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        updatePanelCtrl = __BuildControlUpdatePanel1()
        parser.AddParsedSubObject(updatePanelCtrl)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18841, 938, True))
        templateNameText = __BuildControltxtTemplateName()
        parser.AddParsedSubObject(templateNameText)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td colspan=""2"">" & vbCrLf & "                            "))
        genTemplateButton = __BuildControlbtnGenTemplate()
        parser.AddParsedSubObject(genTemplateButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        createNewTemplateButton = __BuildControlbtnCreateNewTemplate()
        parser.AddParsedSubObject(createNewTemplateButton)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(19779, 321, True))
        savedTemplateList = __BuildControllstSavedTemplate()
        parser.AddParsedSubObject(savedTemplateList)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(20100, 425, True))
        getSavedTemplateButton = __BuildControlbtnGetSavedTemplate()
        parser.AddParsedSubObject(getSavedTemplateButton)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(20525, 326, True))
        footerToolsDiv = __BuildControldivFooterTools()
        parser.AddParsedSubObject(footerToolsDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        " & vbCrLf & "    </div>" & vbCrLf & "    "))
        Return htmlForm
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As emr_dynamictemplatemaster_aspx)
        Me.InitializeCulture()
        Dim head As HtmlHead
        Dim htmlForm As HtmlForm
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        head = __BuildControlHead()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        htmlForm = __BuildControlform1()
        parser.AddParsedSubObject(htmlForm)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 668283677
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
