Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Web.UI.HtmlControls
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
''' <summary>
''' Page for laying out templates. The template tree comes from DynamicTemplateBLL as a flat
''' DataTable and is rebuilt into nested divs in plsHolderControlDesign on every request. The click
''' handlers each edit one node, passing its keys through hidden fields, and then render the tree
''' again.
''' </summary>
Public Class EMR_DynamicTemplateMaster
    Inherits System.Web.UI.Page

    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents imgBtnCallControlAdd As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblTemplateName As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Holds the key of the template being edited. Page_Load rebuilds the layout from it on each
    ''' postback, so clearing it, as btnCreateNewTemplate does, leaves the design area empty.
    ''' </summary>
    Protected WithEvents hdnPageType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Key of the node that the next load, move or remove applies to. An empty value reaches
    ''' btnAddControl as 0 through Val.
    ''' </summary>
    Protected WithEvents hdnEcnSlno As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Parent node of the control being saved. btnAddChild copies the current node key here, and
    ''' imgBtnCallControlAdd clears it.
    ''' </summary>
    Protected WithEvents hdnParentID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnEcnOrder As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnMoveUp As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnMoveDown As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnShowAddCntrl As Global.System.Web.UI.WebControls.Button
    Protected WithEvents plsHolderControlDesign As Global.System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents txtCkEditor As Global.CKEditor.NET.CKEditorControl
    Protected WithEvents img_Div_CC_Close As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtControlLabel As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents OptControlType As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents btnShowHtmlEditor As Global.System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents hdnhtmlset As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddControl As Global.System.Web.UI.WebControls.Button
    Protected WithEvents bbtnRemoveControl As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnAddChild As Global.System.Web.UI.WebControls.Button
    Protected WithEvents div_CreateControl As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents txtTemplateName As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnGenTemplate As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnCreateNewTemplate As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lstSavedTemplate As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents btnGetSavedTemplate As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divFooterTools As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Shared helper used by every handler's Catch block for logging, and to send client script
    ''' such as error boxes and show/hide calls back with the response.
    ''' </summary>
    Private _genFun As New GenFunction


    ''' <summary>
    ''' Rebuilds the design area from the template tree of the given type. It returns False when the
    ''' type is blank or the tree is Nothing, and True once the outermost container is placed. Rows
    ''' are read in order with their Level column. Level holds the depth at which the next row is
    ''' expected, OuterDiv is the container being filled, and stackTemp keeps the enclosing
    ''' containers. A container joins its parent only when it is popped and nested.
    ''' </summary>
    Private Function CreatePageFor(_PgType As String) As Boolean
        Dim dtTempTree As New DataTable ' To get list for Ctr
        Dim stackTemp As New Stack ' This stack will hold banck the contols that needs to be cleared from


        Dim Level As Integer = 1
        Dim objTemplateBLL As New DynamicTemplateBLL()

        ' A blank or whitespace-only type empties the design area without querying the tree.
        If IsNothing(_PgType) Or String.IsNullOrEmpty(_PgType.Trim) Then
            plsHolderControlDesign.Controls.Clear()
            Return False
        End If


        ' Each row is read for ECC_CONTROLTYPE, ECC_DESC, ECC_CONTROLDATA, ECN_SLNO,
        ' ECN_PARENTSLNO and Level.
        dtTempTree = objTemplateBLL.GenerateTreeForTemplateType(_PgType)

        ' Starting container; sections opened later are nested under it as the stack is folded.
        Dim OuterDiv As New HtmlGenericControl("div")

        Dim _HtmlControl As Object
        Dim _LabelControl As Object
        Dim temp As HtmlGenericControl

        plsHolderControlDesign.Controls.Clear()


        If Not IsNothing(dtTempTree) Then

            For i As Integer = 0 To dtTempTree.Rows.Count - 1
                ' Rows without a control type are skipped entirely, but their null type still
                ' steers the i - 1 checks made for the row that follows.
                If IsDBNull(dtTempTree.Rows(i)("ECC_CONTROLTYPE")) Then Continue For

                ' Reset on each row, so a type other than HTML reaches AddLabelForControl with a
                ' plain Object rather than the previous row's div.
                _LabelControl = New Object()
                _HtmlControl = New Object()

                Select Case dtTempTree.Rows(i)("ECC_CONTROLTYPE")
                    Case "HTML"
                        'Add the html and its label
                        Dim tempDiv As New HtmlGenericControl("div")
                        ' The node key becomes the div id, which AddLabelForControl reads back to
                        ' tag the edit images.
                        tempDiv.Attributes.Add("id", dtTempTree.Rows(i)("ECN_SLNO"))

                        If Not IsDBNull(dtTempTree.Rows(i)("ECN_PARENTSLNO")) Then
                            tempDiv.Attributes.Add("data-parentid", dtTempTree.Rows(i)("ECN_PARENTSLNO"))
                        End If
                        If Not IsDBNull(dtTempTree.Rows(i)("ECC_CONTROLDATA")) Then
                            ' The stored HTML is inserted as markup, not as encoded text.
                            tempDiv.InnerHtml = dtTempTree.Rows(i)("ECC_CONTROLDATA")
                        End If

                        ' Create a div For Label

                        Dim divLbl As New HtmlGenericControl("div")

                        _LabelControl = tempDiv
                    ' A section row closes the current container with a Clear div, parks it on
                    ' stackTemp and opens an accordion section headed by ECC_DESC.
                    Case "NEWDIV"
                        ' In the function we need to Create Div The div for Control is generated
                        ' within the AddLable function

                        ' Add Control Div
                        Dim div_Block As New HtmlGenericControl("div")
                        div_Block.Attributes.Add("class", "Clear")
                        OuterDiv.Controls.Add(div_Block)

                        stackTemp.Push(OuterDiv)
                        OuterDiv = New HtmlGenericControl

                        Dim strAltContrlId As String = ""

                        OuterDiv = CreateNewDiv(dtTempTree.Rows(i)("ECC_DESC"), dtTempTree.Rows(i)("ECN_SLNO"), strAltContrlId, True)

                        ' When the section is at the current depth or deeper, its own row needs
                        ' nothing more, so Level moves one below it for its children. The null
                        ' test here is always true, because null types were skipped above. A
                        ' section shallower than the current depth falls through to the last
                        ' branch below, which unwinds the stack.
                        If Level <= Convert.ToInt32(dtTempTree.Rows(i)("Level")) And Not IsDBNull(dtTempTree.Rows(i)("ECC_CONTROLTYPE")) Then
                            Level = Convert.ToInt32(dtTempTree.Rows(i)("Level")) + 1
                            Continue For
                        End If

                        Dim strIsVisible As String = 1

                End Select

                ' Same depth as expected: the row goes straight into the open container.
                If Level = Convert.ToInt32(dtTempTree.Rows(i)("Level")) Then


                    OuterDiv.Controls.Add(AddLabelForControl(dtTempTree.Rows(i)("ECC_DESC"), _LabelControl, dtTempTree.Rows(i)("ECC_CONTROLTYPE"), _HtmlControl))
                    Level = Convert.ToInt32(dtTempTree.Rows(i)("Level"))

                ElseIf Level < Convert.ToInt32(dtTempTree.Rows(i)("Level")) And IsDBNull(dtTempTree.Rows(i - 1)("ECC_CONTROLTYPE")) Then

                    ' Deeper than expected after a row with no control type: the row is added to
                    ' the open container without opening a new section.
                    OuterDiv.Controls.Add(AddLabelForControl(dtTempTree.Rows(i)("ECC_DESC"), _LabelControl, dtTempTree.Rows(i)("ECC_CONTROLTYPE"), _HtmlControl))
                    Level = Convert.ToInt32(dtTempTree.Rows(i)("Level"))
                ElseIf Level < Convert.ToInt32(dtTempTree.Rows(i)("Level")) And Not IsDBNull(dtTempTree.Rows(i - 1)("ECC_CONTROLTYPE")) Then

                    Dim stralterContrlId As String = ""


                    ' Deeper after a typed row: unless that row was a section, which already
                    ' opened its container, a plain non-accordion section is opened with the
                    ' previous row's caption and key, and the row goes inside it.
                    If dtTempTree.Rows(i - 1)("ECC_CONTROLTYPE") <> "NEWDIV" Then
                        ' Add Control Div
                        Dim div_Block As New HtmlGenericControl("div")
                        div_Block.Attributes.Add("class", "Clear")
                        OuterDiv.Controls.Add(div_Block)

                        stackTemp.Push(OuterDiv)
                        OuterDiv = New HtmlGenericControl

                        OuterDiv = CreateNewDiv(dtTempTree.Rows(i - 1)("ECC_DESC"), dtTempTree.Rows(i - 1)("ECN_SLNO"), stralterContrlId, False)
                    End If
                    OuterDiv.Controls.Add(AddLabelForControl(dtTempTree.Rows(i)("ECC_DESC"), _LabelControl, dtTempTree.Rows(i)("ECC_CONTROLTYPE"), _HtmlControl))
                    Level = Convert.ToInt32(dtTempTree.Rows(i)("Level"))
                ElseIf Level > Convert.ToInt32(dtTempTree.Rows(i)("Level")) And Not IsDBNull(dtTempTree.Rows(i)("ECC_CONTROLTYPE")) Then

                    'the Item control added is of low Level compared to last item added
                    'It will go up into stack till node Level with the Level of the control we need to add


                    If dtTempTree.Rows(i)("ECC_CONTROLTYPE") <> "NEWDIV" Then
                        ' For a shallower row the open container is pushed so it takes part in the
                        ' unwinding. For a section row it was already pushed in the NEWDIV case
                        ' above.
                        stackTemp.Push(OuterDiv)
                    End If

                    Dim tempPrevMasterouterdiv As New HtmlGenericControl()
                    Dim tempPrevOuterDiv As New HtmlGenericControl()
                    Dim intItemsInStack = stackTemp.Count
                    ' Each pass pops the top two containers, nests the upper one inside the lower
                    ' one and pushes the lower one back, so the stack shrinks by one until its
                    ' count equals the row's Level. For example, a stack of 3 and a row at Level 2
                    ' take one pass, leaving 2 entries.
                    While intItemsInStack > Convert.ToInt32(dtTempTree.Rows(i)("Level"))
                        tempPrevOuterDiv = stackTemp.Pop()
                        tempPrevMasterouterdiv = stackTemp.Pop()
                        tempPrevMasterouterdiv.Controls.Add(tempPrevOuterDiv)
                        stackTemp.Push(tempPrevMasterouterdiv)
                        intItemsInStack = stackTemp.Count

                    End While


                    ' Add the control to the top most one and must onle be 
                    If dtTempTree.Rows(i)("ECC_CONTROLTYPE") <> "NEWDIV" Then

                        ' The top container becomes the open one again and receives the row. After
                        ' the unwind the stack held at most Level entries, so it now holds at most
                        ' Level - 1.
                        temp = stackTemp.Pop()
                        temp.Controls.Add(AddLabelForControl(dtTempTree.Rows(i)("ECC_DESC"), _LabelControl, dtTempTree.Rows(i)("ECC_CONTROLTYPE"), _HtmlControl))
                        OuterDiv = New HtmlGenericControl()
                        OuterDiv = temp
                        Level = Convert.ToInt32(dtTempTree.Rows(i)("Level"))
                    End If
                End If
            Next
        Else
            ' A missing tree leaves the design area as cleared above and returns False.
            Return False
        End If

        ' All thelast DIV needs to be added to stack and popped in reverse order

        stackTemp.Push(OuterDiv)
        Dim TopmostDiv As New HtmlGenericControl()
        Dim tempMastrDiv As New HtmlGenericControl()
        ' Final fold: each container is nested into the one beneath it until one remains. Trace
        ' for rows A (NEWDIV, 1), B (HTML, 2), C (NEWDIV, 1), D (HTML, 2): the result is
        ' root[Clear, A[header, B, Clear], C[header, D]]. C arrives at Level 1 while Level is 2,
        ' so it drops into the unwind branch, which nests A into root before D lands in C.
        While stackTemp.Count > 1
            tempMastrDiv = stackTemp.Pop()

            TopmostDiv = stackTemp.Pop()
            TopmostDiv.Controls.Add(tempMastrDiv)
            stackTemp.Push(TopmostDiv)
        End While

        ' Exactly one entry remains here, because the loop runs while the count exceeds 1 and the
        ' open container was pushed just before it.
        plsHolderControlDesign.Controls.Add(stackTemp.Pop())
        Return True
    End Function

    ''' <summary>
    ''' Builds a section container with id "divfor_" plus the node key, the accordion class when
    ''' asked, and a header from CreateDivHeaderLabel. It is hidden only when divVisible is
    ''' "&lt;F&gt;". Both callers here pass an empty string in that position, so their sections are
    ''' shown.
    ''' </summary>
    Private Function CreateNewDiv(labelName As String, Optional _divId As String = "", Optional divVisible As String = "", Optional Accordion As Boolean = False) As HtmlGenericControl

        Dim outerDiv As New HtmlGenericControl("div")

        If Not String.IsNullOrEmpty(_divId) Then
            outerDiv.Attributes.Add("ID", "divfor_" & _divId)
        End If

        If Accordion Then
            outerDiv.Attributes.Add("Class", "DivLabel Accordion  LGBorder LGShadow")
        Else
            outerDiv.Attributes.Add("Class", "DivLabel  LGBorder LGShadow")
        End If

        If divVisible = "<F>" Then
            outerDiv.Attributes.Add("style", "display:none")
        End If

        ' The caption is proper-cased, so "blood pressure" shows as "Blood Pressure".
        outerDiv.Controls.Add(CreateDivHeaderLabel(StrConv(labelName, VbStrConv.ProperCase), _divId))
        Return outerDiv

    End Function

    ''' <summary>
    ''' Returns a one-cell table holding the caption followed by move-up, settings and move-down
    ''' images, each tagged with the node key in data-cntrid. Any exception yields an empty table,
    ''' so the section still renders without a header.
    ''' </summary>
    Private Function CreateDivHeaderLabel(LblName As String, Optional _ControlId As String = "") As HtmlTable
        Try

            Dim HtmlTableHeader As New HtmlTable()
            Dim HtmlTblRowHdr As New HtmlTableRow()
            Dim HTMLCellHdr As New HtmlTableCell()
            Dim HtmlImg As New HtmlGenericControl("img")
            Dim HtmlImgDwn As New HtmlGenericControl("img")
            Dim HtmlImgConfig As New HtmlGenericControl("img")

            HtmlImgDwn.Attributes.Add("class", "btnControlEdit btnControlMoveDown")
            HtmlImg.Attributes.Add("class", "btnControlEdit btnControlMoveUp")
            HtmlImgConfig.Attributes.Add("class", "btnControlEdit btnControlShowAddCntrl")

            HtmlImgDwn.Attributes.Add("src", "../img/ArrowDown.png")
            HtmlImg.Attributes.Add("src", "../img/ArrowUp.png")
            HtmlImgConfig.Attributes.Add("src", "../img/hammer.png")


            HtmlImgDwn.Attributes.Add("title", "Move Down")
            HtmlImg.Attributes.Add("title", "Move Up")
            HtmlImgConfig.Attributes.Add("title", "Settings")

            HtmlImgDwn.Attributes.Add("data-cntrid", _ControlId)
            HtmlImg.Attributes.Add("data-cntrid", _ControlId)
            HtmlImgConfig.Attributes.Add("data-cntrid", _ControlId)


            HtmlTableHeader.Attributes.Add("width", "100%")
            HtmlTableHeader.Attributes.Add("style", "text-align:left;")

            HtmlTblRowHdr.Attributes.Add("style", "background-color: #E7B1B1;")
            HTMLCellHdr.Attributes.Add("Class", "TDisplay")


            ' InnerText is set before the images are added, so the caption text comes first and
            ' the images follow it in the same cell.
            HTMLCellHdr.InnerText = LblName
            HTMLCellHdr.Controls.Add(HtmlImg)
            HTMLCellHdr.Controls.Add(HtmlImgConfig)
            HTMLCellHdr.Controls.Add(HtmlImgDwn)

            HtmlTblRowHdr.Controls.Add(HTMLCellHdr)
            HtmlTableHeader.Controls.Add(HtmlTblRowHdr)

            Return HtmlTableHeader

        Catch ex As Exception
            Dim tempTab As New HtmlTable
            Return tempTab
        End Try

    End Function

    ''' <summary>
    ''' Wraps a control in a "labelDiv" div that holds a one-row table. The edit images take their
    ''' data-cntrid from the id attribute of _htmlObj, read late-bound, so the object must expose
    ''' Attributes. Any exception, such as that lookup failing, returns an empty HtmlTable instead
    ''' of the div.
    ''' </summary>
    Private Function AddLabelForControl(LblName As String, _htmlObj As Object, _ControlType As String, _HtmlAltObj As Object) As Object
        Try
            'Create The Master Div
            Dim OutDiv As New HtmlGenericControl("div")
            OutDiv.Attributes.Add("class", "labelDiv")


            Dim HtmlTable As New HtmlTable()
            Dim htmlRow As New HtmlTableRow()
            Dim htmlCell As New HtmlTableCell()


            Dim HtmlImg As New HtmlGenericControl("img")
            Dim HtmlImgDwn As New HtmlGenericControl("img")
            Dim HtmlImgConfig As New HtmlGenericControl("img")


            HtmlImgDwn.Attributes.Add("class", "btnControlEdit btnControlMoveDown")
            HtmlImg.Attributes.Add("class", "btnControlEdit btnControlMoveUp")
            HtmlImgConfig.Attributes.Add("class", "btnControlEdit btnControlShowAddCntrl")


            HtmlImgDwn.Attributes.Add("src", "../img/ArrowDown.png")
            HtmlImg.Attributes.Add("src", "../img/ArrowUp.png")
            HtmlImgConfig.Attributes.Add("src", "../img/hammer.png")


            HtmlImgDwn.Attributes.Add("title", "Move Down")
            HtmlImg.Attributes.Add("title", "Move Up")
            HtmlImgConfig.Attributes.Add("title", "Settings")

            HtmlImg.Attributes.Add("data-cntrid", _htmlObj.Attributes("id"))
            HtmlImgDwn.Attributes.Add("data-cntrid", _htmlObj.Attributes("id"))
            HtmlImgConfig.Attributes.Add("data-cntrid", _htmlObj.Attributes("id"))

            Select Case _ControlType
                ' HTML nodes get three cells: a fixed 150px caption, the content div, and the
                ' editor images.
                Case "HTML"
                    'Printing the First Label
                    HtmlTable.Attributes.Add("width", "100%")
                    htmlCell = New HtmlTableCell()
                    htmlCell.InnerText = LblName
                    htmlCell.Attributes.Add("style", "width:150px")
                    htmlCell.Attributes.Add("class", "tdLabelName")
                    htmlRow.Controls.Add(htmlCell)


                    'Printing the Element Name
                    htmlCell = New HtmlTableCell()
                    htmlCell.Controls.Add(_htmlObj)
                    htmlCell.Attributes.Add("class", "tdHtmlContent")
                    htmlRow.Controls.Add(htmlCell)

                    htmlCell = New HtmlTableCell()
                    htmlCell.Controls.Add(HtmlImg)
                    htmlCell.Controls.Add(HtmlImgConfig)
                    htmlCell.Controls.Add(HtmlImgDwn)
                    htmlCell.Attributes.Add("class", "tdContolEditor")

                    htmlRow.Controls.Add(htmlCell)
                    HtmlTable.Controls.Add(htmlRow)

                ' Section rows get a single cell with the object and the images, and no caption
                ' cell.
                Case "NEWDIV"
                    'This function will be Called to Control divs that 
                    'have to be added .


                    HtmlTable.Attributes.Add("width", "100%")

                    htmlCell = New HtmlTableCell()
                    htmlCell.Controls.Add(_htmlObj)
                    htmlCell.Controls.Add(HtmlImg)
                    htmlCell.Controls.Add(HtmlImgConfig)
                    htmlCell.Controls.Add(HtmlImgDwn)
                    htmlRow.Controls.Add(htmlCell)
                    HtmlTable.Controls.Add(htmlRow)
                ' Any other type gets a caption cell, then the object and the images share the
                ' second cell.
                Case Else
                    HtmlTable.Attributes.Add("width", "100%")
                    htmlCell = New HtmlTableCell()
                    htmlCell.InnerText = LblName
                    htmlCell.Attributes.Add("style", "width:150px")

                    htmlRow.Controls.Add(htmlCell)


                    htmlCell = New HtmlTableCell()

                    htmlCell.Controls.Add(_htmlObj)
                    htmlCell.Controls.Add(HtmlImg)
                    htmlCell.Controls.Add(HtmlImgConfig)
                    htmlCell.Controls.Add(HtmlImgDwn)

                    htmlRow.Controls.Add(htmlCell)

                    HtmlTable.Controls.Add(htmlRow)

            End Select
            OutDiv.Controls.Add(HtmlTable)

            Return OutDiv


        Catch ex As Exception
            Dim tempTab As New HtmlTable
            Return tempTab
        End Try

    End Function

    ' Code to fill the list of created Templates

    Private Sub FillCreatedTemplateList()
        ' Fills the saved-template list with the description as text and the template type as
        ' value. That value is what btnGetSavedTemplate later puts into hdnPageType. A failure is
        ' only logged.
        Try

            Dim objTemplateBLL As New DynamicTemplateBLL()
            Dim dtTempResult As New DataTable
            dtTempResult = objTemplateBLL.GetTemplateList("")

            lstSavedTemplate.DataTextField = "EccTempDesc"
            lstSavedTemplate.DataValueField = "EcnType"
            lstSavedTemplate.DataSource = dtTempResult
            lstSavedTemplate.DataBind()
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Dynamically built controls are not kept across postbacks, so every request rebuilds the
    ''' layout from hdnPageType here, before the click handlers run. The edit dialog is hidden
    ''' unless a handler shows it again.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            btnCreateNewTemplate.Visible = False
            imgBtnCallControlAdd.Visible = False
            FillCreatedTemplateList()

        End If
        div_CreateControl.Visible = False
        CreatePageFor(hdnPageType.Value)
    End Sub

    ' Code to Render Items on select
    Protected Sub btnGetSavedTemplate_ServerClick(sender As Object, e As EventArgs) Handles btnGetSavedTemplate.ServerClick
        Try
            ' SelectedValue is read before the check. With nothing selected it is an empty string,
            ' and the handler leaves after sending the error script.
            Dim TemplateId As String = lstSavedTemplate.SelectedValue
            If IsNothing(lstSavedTemplate.SelectedItem) Then
                _genFun.RunScript(Me, "ShowError('Error','Select a Saved Template');", True)
                Exit Sub
            End If
            txtTemplateName.Value = lstSavedTemplate.SelectedItem.Text
            lblTemplateName.InnerText = lstSavedTemplate.SelectedItem.Text
            txtTemplateName.Disabled = True
            btnCreateNewTemplate.Visible = True
            btnGenTemplate.Visible = False
            imgBtnCallControlAdd.Visible = True
            ' Storing the type here lets Page_Load rebuild the same template on later postbacks.
            hdnPageType.Value = TemplateId
            CreatePageFor(TemplateId)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the node named by hdnPageType and hdnEcnSlno into the edit dialog. It refreshes the
    ''' hidden parent, key and order fields from the stored values, then chooses which parts of the
    ''' dialog to show by control type.
    ''' </summary>
    Protected Sub btnShowAddCntrl_Click(sender As Object, e As EventArgs) Handles btnShowAddCntrl.Click
        Try
            bbtnRemoveControl.Visible = True

            Dim objCtrlData As New DynamicTemplateDto
            Dim objTemplateBLL As New DynamicTemplateBLL()
            ' This Control will receive values like Template Type , EcnSlno for the Control
            ' to be edited and ParentId of the control 
            objCtrlData.EcnType = Val(hdnPageType.Value)
            ' Val turns the hidden strings into numbers, giving 0 for an empty value and the
            ' leading digits of text such as "12a".
            objCtrlData.EcnSlno = Val(hdnEcnSlno.Value)
            objCtrlData = objTemplateBLL.GetControlProperty(objCtrlData)
            txtControlLabel.Value = objCtrlData.EccDesc

            hdnParentID.Value = objCtrlData.EcnParentSlno
            hdnEcnSlno.Value = objCtrlData.EcnSlno
            hdnEcnOrder.Value = objCtrlData.EcnOrder

            ' Only NEWDIV and HTML are handled; any other type leaves OptControlType and
            ' btnAddChild as they were.
            Select Case objCtrlData.EccControlType
                Case "NEWDIV"
                    OptControlType.Value = "newdiv"
                    btnAddChild.Visible = True

                Case "HTML"
                    OptControlType.Value = "html"
                    btnAddChild.Visible = False
                    txtCkEditor.Text = objCtrlData.EccControlData
                    ' The editor button is shown by client script only for HTML nodes.
                    _genFun.RunScript(Me, "$('#btnShowHtmlEditor').show();", False)
            End Select

            div_CreateControl.Visible = True
            txtControlLabel.Focus()

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Turns the dialog into an add-child form. The current node becomes the parent and the key is
    ''' cleared, so btnAddControl then sends EcnSlno 0 with this parent.
    ''' </summary>
    Protected Sub btnAddChild_Click(sender As Object, e As EventArgs) Handles btnAddChild.Click
        Try


            txtControlLabel.Value = ""
            hdnParentID.Value = hdnEcnSlno.Value
            hdnEcnSlno.Value = ""
            txtControlLabel.Value = ""

            div_CreateControl.Visible = True
            btnAddChild.Visible = False
            bbtnRemoveControl.Visible = False
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ' Add A control 
    Protected Sub btnAddControl_Click(sender As Object, e As EventArgs) Handles btnAddControl.Click
        ' Saves the dialog's node. The add paths arrive with an empty key, sent as EcnSlno 0, and
        ' a top-level add also sends EcnParentSlno 0. A node loaded through btnShowAddCntrl keeps
        ' its key.
        Try

            Dim objCtrlData As New DynamicTemplateDto
            Dim objTemplateBLL As New DynamicTemplateBLL()

            ' A blank caption stops the save before any data is built.
            If String.IsNullOrEmpty(txtControlLabel.Value.Trim) Then
                _genFun.RunScript(Me, "ShowError('Error','Caption cannot be blank');", True)
                Exit Sub
            End If

            objCtrlData.EccTemplateDesc = txtTemplateName.Value.Trim()
            objCtrlData.EcnSlno = Val(hdnEcnSlno.Value)
            objCtrlData.EcnParentSlno = Val(hdnParentID.Value)
            objCtrlData.EcnType = Val(hdnPageType.Value)
            objCtrlData.EccUserCode = Session("UserCode")
            objCtrlData.EccDesc = txtControlLabel.Value

            Select Case OptControlType.Value
                Case "newdiv"
                    objCtrlData.EccControlType = "NEWDIV"
                    objCtrlData.EccControlData = ""


                Case "html"
                    objCtrlData.EccControlType = "HTML"
                    objCtrlData.EccControlData = txtCkEditor.Text

                    ' An HTML node with an empty editor is refused.
                    If String.IsNullOrEmpty(objCtrlData.EccControlData.Trim) Then
                        _genFun.RunScript(Me, "ShowError('Error','No Html String was added');", False)
                        Exit Sub
                    End If

                ' Unrecognised dialog values are sent with an empty type and empty data.
                Case Else
                    objCtrlData.EccControlType = ""
                    objCtrlData.EccControlData = ""


            End Select

            ' The page is rebuilt only when AddControl reports success; otherwise the layout built
            ' in Page_Load stays.
            If objTemplateBLL.AddControl(objCtrlData) Then
                CreatePageFor(hdnPageType.Value)
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a template after checking that the name is neither blank nor already taken. The DTO
    ''' returned by CreateNewTemplate carries the new type key, which goes into hdnPageType so later
    ''' postbacks render this template.
    ''' </summary>
    Protected Sub btnGenTemplate_ServerClick(sender As Object, e As EventArgs) Handles btnGenTemplate.ServerClick
        Try
            Dim objTemplateBLL As New DynamicTemplateBLL()
            Dim objCtrlData As New DynamicTemplateDto

            ' Check if the data in the tempalteName 

            If String.IsNullOrEmpty(txtTemplateName.Value.Trim()) Then
                _genFun.RunScript(Me, "ShowError('Error','Template Name cannot be blank');", True)
                Exit Sub
            End If

            If objTemplateBLL.CheckIfTemplateNameExist(txtTemplateName.Value) Then

                _genFun.RunScript(Me, "ShowError('Error','Template Name Already Exist');", False)
                Exit Sub
            Else
                ' The Description of the Template is passed on and Primary Key of the template is returned 

                objCtrlData.EccTemplateDesc = txtTemplateName.Value

                objCtrlData = objTemplateBLL.CreateNewTemplate(objCtrlData)
            End If

            ' A Nothing result means creation failed, and only the error script is sent.
            If Not IsNothing(objCtrlData) Then
                hdnPageType.Value = objCtrlData.EcnType
                lblTemplateName.InnerText = objCtrlData.EccTemplateDesc

                CreatePageFor(hdnPageType.Value)
                btnGenTemplate.Visible = False
                txtTemplateName.Disabled = True
                ' The list is refilled so the new template appears among the saved ones.
                FillCreatedTemplateList()
                btnCreateNewTemplate.Visible = True
                imgBtnCallControlAdd.Visible = True

            Else
                _genFun.RunScript(Me, "ShowError('Error','Error while creating template');", False)
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the page to the new-template state by clearing the name and hdnPageType.
    ''' CreatePageFor("") then empties the design area and returns False.
    ''' </summary>
    Protected Sub btnCreateNewTemplate_ServerClick(sender As Object, e As EventArgs) Handles btnCreateNewTemplate.ServerClick
        Try
            txtTemplateName.Value = ""
            btnGenTemplate.Visible = True
            txtTemplateName.Disabled = False
            btnCreateNewTemplate.Visible = False
            imgBtnCallControlAdd.Visible = False

            hdnPageType.Value = ""
            CreatePageFor("")
            lblTemplateName.InnerText = ""

            _genFun.RunScript(Me, "$('#divSettingsMinimised').hide();$('#divSettings').show();", True)

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the dialog for a top-level section. Parent, key and order are cleared, so
    ''' btnAddControl sends zeros for the key and the parent, and the type defaults to newdiv.
    ''' </summary>
    Protected Sub imgBtnCallControlAdd_Click(sender As Object, e As ImageClickEventArgs) Handles imgBtnCallControlAdd.Click
        Try
            bbtnRemoveControl.Visible = False
            txtControlLabel.Value = ""
            hdnParentID.Value = ""
            hdnEcnSlno.Value = ""
            hdnEcnOrder.Value = ""
            OptControlType.Value = "newdiv"
            btnAddChild.Visible = False

            div_CreateControl.Visible = True


            txtControlLabel.Focus()

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub


    ''' <summary>
    ''' Removes the node whose key is in hdnEcnSlno. On success the key is cleared so later actions
    ''' do not target the removed node, and the layout is rebuilt.
    ''' </summary>
    Protected Sub bbtnRemoveControl_Click(sender As Object, e As EventArgs) Handles bbtnRemoveControl.Click
        Try
            Dim objTemplateBLL As New DynamicTemplateBLL()
            Dim objCtrlData As New DynamicTemplateDto

            objCtrlData.EcnSlno = hdnEcnSlno.Value

            If objTemplateBLL.RemoveControl(objCtrlData) Then
                hdnEcnSlno.Value = ""
                CreatePageFor(hdnPageType.Value)
                _genFun.RunScript(Me, "ShowError('Info','Control Removed');", False)

            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves the node in hdnEcnSlno through MoveControlUp and rebuilds the layout only when the
    ''' call reports success.
    ''' </summary>
    Protected Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        Try
            Dim objTemplateBLL As New DynamicTemplateBLL()
            Dim objCtrlData As New DynamicTemplateDto

            objCtrlData.EcnSlno = hdnEcnSlno.Value

            If objTemplateBLL.MoveControlUp(objCtrlData) Then
                CreatePageFor(hdnPageType.Value)
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Works like the move-up handler, but through MoveControlDown.
    ''' </summary>
    Protected Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        Try
            Dim objTemplateBLL As New DynamicTemplateBLL()
            Dim objCtrlData As New DynamicTemplateDto

            objCtrlData.EcnSlno = hdnEcnSlno.Value

            If objTemplateBLL.MoveControlDown(objCtrlData) Then
                CreatePageFor(hdnPageType.Value)
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
End Class
