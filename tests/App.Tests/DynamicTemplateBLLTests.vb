' The rules of the database that the page's jobs rest on.
Public Class DynamicTemplateBLLTests
    Private ReadOnly _bll As New DynamicTemplateBLL
    Private ReadOnly _type As Integer

    ''' <summary>
    ''' Every test creates its own template with a unique name, so its tree holds only the controls
    ''' that test added.
    ''' </summary>
    Public Sub New()
        _type = _bll.CreateNewTemplate(New DynamicTemplateDto With {.EccTemplateDesc = "Rules " & Guid.NewGuid().ToString("N")}).EcnType
    End Sub

    ''' <summary>
    ''' The id is found by caption in the tree, so captions must be unique within one test.
    ''' </summary>
    Private Function Add(caption As String, Optional parent As Integer = 0) As Integer
        _bll.AddControl(New DynamicTemplateDto With {.EcnType = _type, .EcnParentSlno = parent, .EccDesc = caption, .EccControlType = "NEWDIV", .EccControlData = ""})
        Return CInt(_bll.GenerateTreeForTemplateType(_type.ToString()).Select("ECC_DESC = '" & caption & "'")(0)("ECN_SLNO"))
    End Function

    ''' <summary>
    ''' Flattens the tree into level-and-caption entries joined by "|", for example "1A|2A1" for A
    ''' with its child A1.
    ''' </summary>
    Private Function Tree() As String
        Return String.Join("|", _bll.GenerateTreeForTemplateType(_type.ToString()).Rows.Cast(Of DataRow)().
                           Select(Function(r) r("Level").ToString() & r("ECC_DESC").ToString()))
    End Function

    <Fact>
    Public Sub Tree_IsDepthFirst_SiblingsByOrder_TopAtLevelOne()
        Dim a As Integer = Add("A")
        Add("B")
        Dim a1 As Integer = Add("A1", a)
        Add("A2", a)
        Add("A1x", a1)
        ' A1x lies under A1, so depth-first order puts it before A2; B, added second at the top
        ' level, comes last.
        Assert.Equal("1A|2A1|3A1x|2A2|1B", Tree())
        Dim top As DataRow = _bll.GenerateTreeForTemplateType(_type.ToString()).Rows(0)
        Assert.True(IsDBNull(top("ECN_PARENTSLNO")))
    End Sub

    <Fact>
    Public Sub Move_FirstUpOrLastDown_ReturnsFalse_ChangesNothing()
        Dim a As Integer = Add("A")
        Dim b As Integer = Add("B")
        Add("A1", a)
        ' A has no sibling above it and B none below it; A1 is a child of A, not a sibling of B.
        Assert.False(_bll.MoveControlUp(New DynamicTemplateDto With {.EcnSlno = a}))
        Assert.False(_bll.MoveControlDown(New DynamicTemplateDto With {.EcnSlno = b}))
        Assert.Equal("1A|2A1|1B", Tree())
    End Sub
End Class
