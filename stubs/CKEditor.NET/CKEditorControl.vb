' Stand-in for the CKEditor.NET control, which no package registry serves: a plain
' multi-line text box for HTML. The browser HTML-encodes its text before every submit,
' full or UpdatePanel postback, so that the page's request validation lets it through;
' the posted text is decoded again, so Text holds the HTML as it was typed.
Namespace CKEditor.NET
    Public Class CKEditorControl
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Property Text As String
            Get
                Return If(CStr(ViewState("Text")), "")
            End Get
            Set(value As String)
                ViewState("Text") = value
            End Set
        End Property

        Public Property ExtraPlugins As String
        Public Property BasePath As String

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Textarea
            End Get
        End Property

        ' Registered again on each UpdatePanel postback; the flag keeps the text from being encoded twice.
        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ScriptManager.RegisterOnSubmitStatement(Me, GetType(CKEditorControl), ClientID,
                "var ck = document.getElementById('" & ClientID & "'); " &
                "if (ck && !ck.encoded) { ck.encoded = true; ck.value = ck.value.replace(/&/g, '&amp;').replace(/</g, '&lt;').replace(/>/g, '&gt;'); }")
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute(HtmlTextWriterAttribute.Rows, "10")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Width, "100%")
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.WriteEncodedText(Text)
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted As String = postCollection(postDataKey)
            If posted Is Nothing Then Return False
            Text = HttpUtility.HtmlDecode(posted)
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub
    End Class
End Namespace
