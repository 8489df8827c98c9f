Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Custom WebControl to render a Label and a TextBox 
''' </summary>
Public Class TextBoxLabel
    Inherits WebControl
    Implements IPostBackDataHandler, INamingContainer

    ''' <summary>
    ''' A string property to store text.
    ''' </summary>
    Public Property Text() As String
        Get
            Dim textState As Object = Me.ViewState("Text")
            Return CType(If(textState Is Nothing, String.Empty, textState), String)
        End Get
        Set(ByVal Value As String)
            Me.ViewState("Text") = Value
        End Set
    End Property
    ''' <summary>
    ''' A string property to store title
    ''' </summary>
    Public Property Title() As String
        Get
            Dim titleState As Object = Me.ViewState("Title")
            Return CType(If(titleState Is Nothing, String.Empty, titleState), String)
        End Get
        Set(ByVal Value As String)
            Me.ViewState("Title") = Value
        End Set
    End Property

    ''' <summary>
    ''' This method loads the posted content value
    ''' </summary>
    ''' <param name="postDataKey">Key of the posted value</param>
    ''' <param name="postCollection">Posted form values</param>
    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim presentValue As String = Me.Text
        ' A key missing from the posted form yields Nothing.
        Dim postedValue As String = postCollection(postDataKey)
        ' The comparison is ordinal: case-sensitive and culture-independent. A Nothing posted
        ' value never equals, so Text is reset and reads back as an empty string.
        If Not presentValue.Equals(postedValue, StringComparison.Ordinal) Then
            'Update new value
            Me.Text = postedValue
            ' Returning True makes the page call RaisePostDataChangedEvent.
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' This method is called when the posted value has changed
    ''' </summary>
    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        ' No action currently, but could be used to add some event.
    End Sub

    ''' <summary>
    ''' Render with label and textbox
    ''' </summary>
    ''' <param name="writer">Writer receiving the markup</param>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        ' The input is named by UniqueID, the key the page looks its posted value up by.
        ' Only this string is written, so the WebControl's own tag and style attributes are
        ' not rendered.
        Dim htmlToWrite As String = String.Format("<span>{0}</span><input name='{2}' type='text' value='{1}'>", HttpUtility.HtmlEncode(Me.Title), HttpUtility.HtmlEncode(Me.Text), HttpUtility.HtmlEncode(Me.UniqueID))
        writer.Write(htmlToWrite)
    End Sub

End Class
