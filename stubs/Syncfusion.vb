' Stand-in for Syncfusion.JavaScript.Web, a paid control library that cannot be had here: a plain
' list where several rows can be chosen, and a submit button, with the members that the site calls.
Imports System.Collections.Specialized
Imports System.Web.UI.WebControls

Namespace Syncfusion.JavaScript.Web

    ''' <summary>
    ''' Reads DataSource when it renders, so no DataBind call is needed. The values chosen in the
    ''' posted form come back in SelectedItemsValue and are shown selected again.
    ''' </summary>
    Public Class DropDownList
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Property DataValueField As String
        Public Property DataTextField As String
        Public Property DataSource As Object
        Public Property SelectedItemsValue As New List(Of String)

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            SelectedItemsValue = New List(Of String)(postCollection.GetValues(postDataKey))
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute("multiple", "multiple")
            writer.RenderBeginTag(HtmlTextWriterTag.Select)
            For Each row In DataSource
                Dim value = DataBinder.GetPropertyValue(row, DataValueField, Nothing)
                writer.AddAttribute(HtmlTextWriterAttribute.Value, value)
                If SelectedItemsValue.Contains(value) Then writer.AddAttribute(HtmlTextWriterAttribute.Selected, "selected")
                writer.RenderBeginTag(HtmlTextWriterTag.Option)
                writer.WriteEncodedText(DataBinder.GetPropertyValue(row, DataTextField, Nothing))
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub
    End Class

    ''' <summary>A submit button whose postback raises Click.</summary>
    Public Class Button
        Inherits WebControl
        Implements IPostBackEventHandler

        Public Property Text As String
        Public Event Click As EventHandler(Of ButtonEventArgs)

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            RaiseEvent Click(Me, New ButtonEventArgs())
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "submit")
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, Text)
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
        End Sub
    End Class

    Public Class ButtonEventArgs
        Inherits EventArgs
    End Class
End Namespace
