' One test a job of the page, through the page as the started site serves it.
Public Class PageJobTests
    ''' <summary>
    ''' Each test gets its own client, and so its own session and form state.
    ''' </summary>
    Private ReadOnly _page As New PageClient

    Private Shared Function NewName() As String
        ' The GUID part keeps names unique across runs, because the page refuses a name that
        ' already exists.
        Return "Template " & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    Private Function Generate() As String
        Dim name As String = NewName()
        ' Afterwards _page holds the page with the new template open, which Add and the asserts
        ' work on.
        _page.Post("__EVENTTARGET=btnGenTemplate", "txtTemplateName=" & name)
        Return name
    End Function

    Private Sub Add(caption As String, Optional html As String = Nothing, Optional parent As String = Nothing)
        ' A top-level control opens the add panel through the image button, posted with click
        ' coordinates. A child first loads its parent's settings by id, then clicks Add Sub.
        If parent Is Nothing Then
            _page.Post("imgBtnCallControlAdd.x=4", "imgBtnCallControlAdd.y=4")
        Else
            _page.Post("btnShowAddCntrl=", "hdnEcnSlno=" & _page.IdOf(parent))
            _page.Post("btnAddChild=Add Sub")
        End If
        ' A Nothing html adds a window (newdiv); any other text adds an html control, encoded as
        ' the editor sends it.
        _page.Post("btnAddControl=Add", "txtControlLabel=" & caption, "OptControlType=" & If(html Is Nothing, "newdiv", "html"),
                   "txtCkEditor=" & PageClient.Encode(If(html, "")))
    End Sub

    <Fact>
    Public Sub OpenPage_ListsSavedTemplates()
        Dim name As String = Generate()
        ' A fresh client loads the page anew, so the list shows what was saved, not only this
        ' session's state.
        Assert.Matches("<option value=""\d+"">" & name & "</option>", New PageClient().Html)
    End Sub

    <Fact>
    Public Sub Generate_CreatesTemplate_RefusesBlankAndExistingName()
        ' A name of a single space counts as blank.
        Assert.Contains("ShowError('Error','Template Name cannot be blank');", _page.Post("__EVENTTARGET=btnGenTemplate", "txtTemplateName= "))
        Dim name As String = Generate()
        Assert.Contains(name & "</label>", _page.Html)
        Assert.Matches("name=""hdnPageType"" id=""hdnPageType"" type=""hidden"" value=""\d+""", _page.Html)
        ' A second client with its own session tries the same name and is refused.
        Dim other As New PageClient
        Assert.Contains("ShowError('Error','Template Name Already Exist');", other.Post("__EVENTTARGET=btnGenTemplate", "txtTemplateName=" & name))
    End Sub

    <Fact>
    Public Sub EditSavedTemplate_DrawsItsControls()
        Dim name As String = Generate()
        Add("Vitals")
        Add("Pulse", "<b>72</b>", "Vitals")
        Dim other As New PageClient
        ' The option value is the template's type id, found by its name in the list.
        Dim type As String = Regex.Match(other.Html, "<option value=""(\d+)"">" & name & "<").Groups(1).Value
        other.Post("__EVENTTARGET=btnGetSavedTemplate", "lstSavedTemplate=" & type)
        Assert.Contains(name & "</label>", other.Html)
        ' Pulse was added inside Vitals, so it is drawn one level deeper.
        Assert.Equal("Vitals|  Pulse", other.Outline())
        Assert.Contains("<b>72</b>", other.Html)
    End Sub

    <Fact>
    Public Sub New_ClearsTheForm()
        Generate()
        Add("Vitals")
        ' After New, the page draws no controls and shows an empty name box with the Generate
        ' button again.
        _page.Post("__EVENTTARGET=btnCreateNewTemplate")
        Assert.Equal("", _page.Outline())
        Assert.Contains("<input name=""txtTemplateName"" id=""txtTemplateName"" type=""text""", _page.Html)
        Assert.Contains("id=""btnGenTemplate""", _page.Html)
        Assert.Contains("$('#divSettingsMinimised').hide();$('#divSettings').show();", _page.Html)
    End Sub

    <Fact>
    Public Sub AddControlPanel_OpensAndCloses()
        Generate()
        ' The panel is in the response only after the click, and it is gone after its close
        ' button.
        Assert.Contains("id=""div_CreateControl""", _page.Post("imgBtnCallControlAdd.x=4", "imgBtnCallControlAdd.y=4"))
        Assert.DoesNotContain("id=""div_CreateControl""", _page.Post("img_Div_CC_Close.x=4", "img_Div_CC_Close.y=4"))
    End Sub

    <Fact>
    Public Sub AddControl_WindowsAndHtml_RefusesBlankCaptionAndHtml()
        Generate()
        Add("First")
        Add("Second")
        ' The "&amp;" typed in the HTML must come back as "&amp;", not as "&".
        Add("Note", "<i>a &amp; b</i>")
        Assert.Equal("First|Second|Note", _page.Outline())
        Assert.Contains("<i>a &amp; b</i>", _page.Html)
        ' A blank caption and, below, HTML of one space are both refused; the last outline shows
        ' that neither added a control.
        Add(" ")
        Assert.Contains("ShowError('Error','Caption cannot be blank');", _page.Html)
        Add("Empty", " ")
        Assert.Contains("ShowError('Error','No Html String was added');", _page.Html)
        Assert.Equal("First|Second|Note", _page.Outline())
    End Sub

    <Fact>
    Public Sub Settings_LoadsTheControl_AndAddSavesTheEdit()
        Generate()
        Add("Note", "<p>old</p>")
        ' Posting btnShowAddCntrl with a control's id loads that control's settings into the add
        ' panel.
        _page.Post("btnShowAddCntrl=", "hdnEcnSlno=" & _page.IdOf("Note"))
        Assert.Matches("id=""txtControlLabel""[^>]*value=""Note""|value=""Note""[^>]*id=""txtControlLabel""", _page.Html)
        Assert.Contains("<option selected=""selected"" value=""html"">", _page.Html)
        ' The text area shows the saved HTML encoded once for display.
        Assert.Contains("&lt;p&gt;old&lt;/p&gt;</textarea>", _page.Html)
        Assert.Contains("$('#btnShowHtmlEditor').show();", _page.Html)
        ' With a control loaded, Add saves an edit instead of a new control, so only one control
        ' remains, renamed.
        _page.Post("btnAddControl=Add", "txtControlLabel=Remark", "txtCkEditor=" & PageClient.Encode("<p>new</p>"))
        Assert.Equal("Remark", _page.Outline())
        Assert.Contains("<p>new</p>", _page.Html)
    End Sub

    <Fact>
    Public Sub AddSub_PutsTheControlInsideItsWindow()
        Generate()
        Add("First")
        Add("Second")
        ' Inner is added after Second, yet it is drawn under First, because children are placed
        ' under their parent and not after the last control.
        Add("Inner", Nothing, "First")
        Add("Deep", "<b>x</b>", "Inner")
        Assert.Equal("First|  Inner|    Deep|Second", _page.Outline())
    End Sub

    <Fact>
    Public Sub Remove_TakesWhatLiesInside()
        Generate()
        Add("First")
        Add("Inner", Nothing, "First")
        Add("Second")
        _page.Post("btnShowAddCntrl=", "hdnEcnSlno=" & _page.IdOf("First"))
        ' Removing First also removes Inner, the control inside its window.
        _page.Post("bbtnRemoveControl=Remove")
        Assert.Equal("Second", _page.Outline())
        Assert.Contains("ShowError('Info','Control Removed');", _page.Html)
    End Sub

    <Fact>
    Public Sub Move_UpAndDownAmongSiblings()
        Generate()
        Add("First")
        Add("Inner", Nothing, "First")
        Add("Second")
        Add("Third")
        ' Third trades places with Second, its nearest sibling above; Inner, a child of First, is
        ' not a sibling.
        _page.Post("btnMoveUp=btnMoveUp", "hdnEcnSlno=" & _page.IdOf("Third"))
        Assert.Equal("First|  Inner|Third|Second", _page.Outline())
        ' First trades places with Third, now just below it, and Inner moves along with its
        ' parent.
        _page.Post("btnMoveDown=btnMoveDown", "hdnEcnSlno=" & _page.IdOf("First"))
        Assert.Equal("Third|First|  Inner|Second", _page.Outline())
    End Sub
End Class
