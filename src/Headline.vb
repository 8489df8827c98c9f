Imports System
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Composite control: a two-row table whose first row holds the title and expand button, and whose
''' second row holds the text, filled only while expanded. A Title or Text set directly takes
''' priority over the values bound from data.
''' </summary>
<ToolboxData("<{0}:Headline runat=server></{0}:Headline>")> _
Public Class Headline
    Inherits DataBoundControl
    Implements INamingContainer

    ' set the table column span
    Private _colSpan As Integer = 1

    Private _titleStyle As TitleItemStyle

    Private _textStyle As TableItemStyle

    Private _dataItem As HeadlineItem

    ' whether the descriptive text is displayed
    Private _textDisplayed As Boolean

    ''' <summary>
    ''' Restores the expanded flag written by SaveControlState. A null state leaves the flag
    ''' unchanged.
    ''' </summary>
    Protected Overrides Sub LoadControlState(ByVal savedState As Object)
        If savedState IsNot Nothing Then
            _textDisplayed = DirectCast(savedState, Boolean)
        End If
    End Sub

    Protected Overrides Function SaveControlState() As Object
        ' Saved as a boxed Boolean, which is what the DirectCast in LoadControlState expects.
        Return _textDisplayed
    End Function

    ' declare the event that will fire to indicate a headline has been clicked
    Public Event HeadlineExpanded As EventHandler(Of HeadlineExpandedEventArgs)

    ''' <summary>
    ''' Only a CommandEventArgs named "Click", which is the name set on the expand button, is
    ''' handled. Every other event returns False.
    ''' </summary>
    Protected Overrides Function OnBubbleEvent(ByVal sender As Object, ByVal e As EventArgs) As Boolean
        Dim handled As Boolean = False
        If (TypeOf e Is CommandEventArgs) Then
            Dim ce As CommandEventArgs = DirectCast(e, CommandEventArgs)
            If ce.CommandName = "Click" Then
                OnClick(ce)
                handled = True
            End If
        End If
        Return handled
    End Function

    <Themeable(False)> _
    Public Property Title() As String
        Get
            ' An unset title reads as empty, and PopulateRow1 takes that to mean the bound
            ' DataItem title should be shown.
            Dim titleValue As Object = ViewState("Title")
            If titleValue Is Nothing Then
                Return String.Empty
            End If
            Return CStr(titleValue)
        End Get
        Set(ByVal value As String)
            ViewState("Title") = value
        End Set
    End Property

    <Themeable(False)> _
    Public Property Text() As String
        Get
            ' An unset text reads as empty, and PopulateRow2 then falls back to the bound DataItem
            ' text.
            Dim textValue As Object = ViewState("Text")
            If textValue Is Nothing Then
                Return String.Empty
            End If
            Return CStr(textValue)
        End Get
        Set(ByVal value As String)
            ViewState("Text") = value
        End Set
    End Property

    ' add an IconUrl property to show an icon next to the title
    Public Property IconUrl() As String
        Get
            ' When this is empty no icon cell is built, so the title stays in cell 0 of the first
            ' row.
            Dim iconUrlValue As Object = ViewState("IconUrl")
            If iconUrlValue Is Nothing Then
                Return String.Empty
            End If
            Return CStr(iconUrlValue)
        End Get
        Set(ByVal value As String)
            ViewState("IconUrl") = value
        End Set
    End Property


    '* starting text in expanded state
    Public Property ShowText() As Boolean
        Get
            Dim st As Object = ViewState("ShowText")
            If st Is Nothing Then
                Return False
            End If
            Return CBool(st)
        End Get
        Set(ByVal value As Boolean)
            ViewState("ShowText") = value

            'only at design time, set _textDisplayed so the WYSIWYG editor shows the text
            If Me.DesignMode Then
                _textDisplayed = value
            End If
        End Set
    End Property

    '* the text on the expand/collapse button
    Public Property ExpandButtonText() As String
        Get
            Dim expTxt As Object = ViewState("ExpandButtonText")
            If expTxt Is Nothing Then
                ' This is the button caption used when none has been set.
                Return "..."
            End If
            Return CStr(expTxt)
        End Get
        Set(ByVal value As String)
            ViewState("ExpandButtonText") = value
        End Set
    End Property

    ' add a TitleStyle property so the title can be formatted
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property TitleStyle() As TitleItemStyle
        Get
            ' The style is created on first use and starts tracking its own changes once this
            ' control tracks view state.
            If _titleStyle Is Nothing Then
                _titleStyle = New TitleItemStyle()
            End If
            If Me.IsTrackingViewState Then
                DirectCast(_titleStyle, IStateManager).TrackViewState()
            End If
            Return _titleStyle
        End Get
    End Property

    ' add a TextStyle property so the text can be formatted
    <PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property TextStyle() As TableItemStyle
        Get
            If _textStyle Is Nothing Then
                _textStyle = New TableItemStyle()
            End If
            If Me.IsTrackingViewState Then
                DirectCast(_textStyle, IStateManager).TrackViewState()
            End If
            Return _textStyle
        End Get
    End Property

    '* the name of the databound field to display in the title bar
    Public Overridable Property DataTitleField() As String
        Get
            Dim titleItem As Object = ViewState("DataTitleField")
            If titleItem Is Nothing Then
                Return String.Empty
            End If
            Return CStr(titleItem)
        End Get
        Set(ByVal value As String)
            ViewState("DataTitleField") = value
        End Set
    End Property

    '* the name of the databound field to display in the text area
    Public Overridable Property DataTextField() As String
        Get
            Dim textItem As Object = ViewState("DataTextField")
            If textItem Is Nothing Then
                Return String.Empty
            End If
            Return CStr(textItem)
        End Get
        Set(ByVal value As String)
            ViewState("DataTextField") = value
        End Set
    End Property

    '* created on-demand and tracked for state management
    Private ReadOnly Property DataItem() As HeadlineItem
        Get
            ' The item is created on demand, so reading or saving state never meets a null item.
            If _dataItem Is Nothing Then
                _dataItem = New HeadlineItem()
            End If

            If Me.IsTrackingViewState Then
                _dataItem.TrackViewState()
            End If

            Return _dataItem
        End Get
    End Property

    '* load state
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        ' The state is a Pair of (base view state, DataItem state) and must match the order used
        ' in SaveViewState.
        If savedState IsNot Nothing Then
            Dim myState As Pair = DirectCast(savedState, Pair)

            MyBase.LoadViewState(myState.First)
            Me.DataItem.LoadViewState(myState.Second)
        Else
            MyBase.LoadViewState(Nothing)
        End If
    End Sub

    '* save state
    Protected Overrides Function SaveViewState() As Object
        Dim baseState As Object = MyBase.SaveViewState()
        ' HeadlineItem.SaveViewState always returns a Pair, so a Pair is always saved here.
        Dim dataItemState As Object = Me.DataItem.SaveViewState()


        If baseState Is Nothing And dataItemState Is Nothing Then
            Return Nothing
        Else
            Return New Pair(baseState, dataItemState)
        End If
    End Function

    '* call the base class's method and register control
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        ' Without this registration the expanded flag kept in control state would not round-trip
        ' across postbacks.
        Page.RegisterRequiresControlState(Me)
    End Sub

    '* load default control state
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' On the first request the expanded state starts from ShowText. On a postback it comes
        ' from control state, so ShowText cannot undo a user's toggle.
        If Not Page.IsPostBack Then
            _textDisplayed = ShowText
        End If
    End Sub

    '* make sure controls have been created yet and call PrepareControlForRendering() method
    Protected Overrides Sub Render(ByVal output As HtmlTextWriter)
        ' The children are marked stale before EnsureChildControls, so the table is not reused
        ' from before a Click changed the expanded state.
        ChildControlsCreated = False
        EnsureChildControls()

        PrepareControlForRendering()
        RenderContents(output)
    End Sub

    '*  copy basic properties of the WebControl 
    '*  to the composite table, set text alignment on the title
    '*  and set the TextStyle on the text row
    Protected Overridable Sub PrepareControlForRendering()
        ' This expects exactly the one Table built by CreateControlHierarchy. With anything else,
        ' styling is skipped.
        If Controls.Count <> 1 Then
            Return
        End If

        Dim table As Table = DirectCast(Controls(0), Table)
        table.CopyBaseAttributes(Me)

        If Me.ControlStyleCreated Then
            table.ApplyStyle(Me.ControlStyle)
        End If

        ' Padding and spacing come from TitleStyle, not from the control's own style.
        table.CellPadding = TitleStyle.CellPadding
        table.CellSpacing = TitleStyle.CellSpacing

        ' A copy is styled so that the closed colours never overwrite TitleStyle itself.
        Dim style As New TableItemStyle()
        style.MergeWith(TitleStyle)

        If Not _textDisplayed Then
            style.BackColor = TitleStyle.BackColorClosed
            style.ForeColor = TitleStyle.ForeColorClosed
        End If

        Dim row0 As TableRow = table.Rows(0)
        row0.ApplyStyle(style)
        Dim iColumn As Integer = 0
        ' With an icon the title sits in cell 1, because the icon cell comes first.
        If Not String.IsNullOrEmpty(IconUrl) Then
            iColumn = iColumn + 1
        End If
        row0.Cells(iColumn).HorizontalAlign = TitleStyle.HorizontalAlign

        Dim row1 As TableRow = table.Rows(1)
        row1.ApplyStyle(TextStyle)
    End Sub

    '* reset the control collection so as not to save view state
    Protected Overrides Sub CreateChildControls()
        Controls.Clear()
        CreateControlHierarchy()
        ' The rebuilt children must not pick up view state left over from the children that were
        ' discarded.
        ClearChildViewState()
    End Sub

    '* create a new hierarchy of sub-controls
    Protected Overridable Sub CreateControlHierarchy()
        ' create sub-controls in code
        Dim table As New Table()
        Dim row1 As New TableRow()
        Dim row2 As New TableRow()
        ' Row 2 is always added, even when it stays empty while collapsed, because
        ' PrepareControlForRendering reads Rows(1).
        table.Rows.Add(row1)
        table.Rows.Add(row2)

        ' populate the rows
        PopulateRow1(row1)
        ' populate the second rows based on the visibility state
        If _textDisplayed Then
            PopulateRow2(row2)
        End If

        Controls.Add(table)
    End Sub

    '* the first row contains the title and button
    Private Sub PopulateRow1(ByVal row As TableRow)
        ' the hierarchy is built more than once a request, so each build counts from the title cell
        _colSpan = 1
        If Not String.IsNullOrEmpty(IconUrl) Then
            Dim iconCell As New TableCell()
            row.Cells.Add(iconCell)
            Dim iconImage As New Image()
            iconImage.ImageUrl = IconUrl
            ' increase table colspan so the description row will fill out the table
            _colSpan = _colSpan + 1
            iconCell.Controls.Add(iconImage)
        End If

        Dim titleCell As New TableCell()
        row.Cells.Add(titleCell)

        If String.IsNullOrEmpty(Title) Then
            ' no API set, so use the databound item
            titleCell.Text = DataItem.Title
        Else
            ' API has priority over databound item
            titleCell.Text = Title
        End If

        ' add the expand/collapse button
        Dim buttonCell As New TableCell()
        buttonCell.HorizontalAlign = HorizontalAlign.Right
        row.Cells.Add(buttonCell)
        Dim button As New Button()
        ' The button bubbles this command name up to OnBubbleEvent.
        button.CommandName = "Click"
        button.Text = ExpandButtonText
        ' increase table colspan so the description row will fill out the table
        _colSpan = _colSpan + 1
        buttonCell.Controls.Add(button)
    End Sub

    '* the second row contains the descriptive text
    Private Sub PopulateRow2(ByVal row As TableRow)
        ' set up the text cell
        Dim textCell As New TableCell()
        row.Cells.Add(textCell)
        If String.IsNullOrEmpty(Text) Then
            ' no API set, so use the databound item
            textCell.Text = DataItem.Text
        Else
            ' API has priority over databound item
            textCell.Text = Text
        End If
        ' The starting value of 1 counts the title cell. Each added cell raises it by one, e.g. an
        ' icon, title and button give 3.
        textCell.ColumnSpan = _colSpan
    End Sub

    '* translate the Click command into the more semantic HeadlineExpanded event
    Private Sub OnClick(ByVal e As CommandEventArgs)
        Dim hee As New HeadlineExpandedEventArgs()
        ' BeingClosed reflects the state before the toggle: it is True when the text was showing.
        hee.BeingClosed = _textDisplayed
        OnHeadlineExpanded(hee)

        ' invert the visibility state
        _textDisplayed = Not _textDisplayed

        ' recreate the control hierarchy
        ChildControlsCreated = False
    End Sub

    Protected Overridable Sub OnHeadlineExpanded(ByVal args As HeadlineExpandedEventArgs)
        RaiseEvent HeadlineExpanded(Me, args)
        ' The args are also bubbled so that a containing control can react.
        RaiseBubbleEvent(Me, args)
    End Sub

    '* handle the binding of DataTitleField and DataTextField
    Protected Overrides Sub PerformDataBinding(ByVal data As IEnumerable)
        Dim titleText As String
        Dim descText As String
        ' find the first record
        Dim e As IEnumerator = data.GetEnumerator()
        ' Only the first record is read. An empty source leaves the defaults taken from Title and
        ' Text.
        Dim hasRecord As Boolean = e.MoveNext()
        ' set the defaults
        titleText = Title
        descText = Text
        ' check for design mode
        If Not Me.DesignMode Then
            ' extract the DataTitleField if set
            If hasRecord AndAlso Not String.IsNullOrEmpty(DataTitleField) Then
                ' Bound values still lose to a non-empty Title at render time, because
                ' PopulateRow1 prefers Title.
                titleText = CStr(DataBinder.GetPropertyValue(e.Current, DataTitleField))
            End If

            ' extract the DataTextField if set
            If hasRecord AndAlso Not String.IsNullOrEmpty(DataTextField) Then
                descText = CStr(DataBinder.GetPropertyValue(e.Current, DataTextField))
            End If

        Else
            ' if DesignMode is True
            ' extract the DataTitleField if set
            If Not String.IsNullOrEmpty(DataTitleField) Then
                ' At design time no data is read, and a placeholder names the bound field instead.
                titleText = "Databound: [" & DataTitleField & "]"
            End If

            ' extract the DataTextField if set
            If Not String.IsNullOrEmpty(DataTextField) Then
                descText = "Databound: [" & DataTextField & "]"
            End If
        End If

        'finally, set the DataItem properties that the 
        'main control is bound to
        DataItem.Title = titleText
        DataItem.Text = descText
    End Sub

End Class

''' <summary>
''' BeingClosed is True when the click collapses the text and False when it expands it.
''' </summary>
Public Class HeadlineExpandedEventArgs
    Inherits EventArgs
    Public BeingClosed As Boolean
End Class
