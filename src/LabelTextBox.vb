' Composite control that pairs a Label showing Title with a TextBox showing Text, both kept in
' view state. Children copy the properties only when built, so later changes appear only after the
' hierarchy is rebuilt.
Imports System.ComponentModel.Design
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class LabelTextBox
    Inherits CompositeControl

    Public Property Text() As String
        Get
            Dim textState As Object = Me.ViewState("Text")
            Return CType(If(textState Is Nothing, String.Empty, textState), String)
        End Get
        Set(ByVal Value As String)
            Me.ViewState("Text") = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Dim titleState As Object = Me.ViewState("Title")
            Return CType(If(titleState Is Nothing, String.Empty, titleState), String)
        End Get
        Set(ByVal Value As String)
            Me.ViewState("Title") = Value
        End Set
    End Property

    Protected Overrides Sub CreateChildControls()
        Me.Controls.Clear()
        CreateControlHierarchy()
        ' Discards view state saved for the previous children so it is not applied to the new
        ' ones.
        ClearChildViewState()
    End Sub

    Protected Overridable Sub CreateControlHierarchy()
        Dim textBox As New TextBox()
        Dim label As New Label()
        textBox.Text = Me.Text
        label.Text = Me.Title
        ' The label is added first, so the title renders before the input.
        Me.Controls.Add(label)
        Me.Controls.Add(textBox)
    End Sub

End Class
