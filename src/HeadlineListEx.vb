' Renders a list of headlines as a table with one Headline control per entry in Items, which mixes
' entries declared in markup with records read from a data source. During data binding each record
' becomes a HeadlineItem appended to Items. The whole Items list is then saved in view state, so
' on later requests the table is rebuilt from Items alone, without the data source. Each row is
' announced through HeadlineRowCreated and, only while binding, through HeadlineRowDataBound.
Imports System
Imports Microsoft.VisualBasic
Imports System.Collections
Imports System.ComponentModel
Imports System.Collections.Generic

Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Nested markup is parsed into the Items collection, so headline entries can be declared inside
''' the tag.
''' </summary>
<ToolboxData("<{0}:HeadlineListEx runat=server></{0}:HeadlineListEx>"), ParseChildren(True, "Items")> _
Public Class HeadlineListEx
    Inherits CompositeDataBoundControl
    '* the list of added headlines
    Private _items As HeadlineItemCollection

    ''' <summary>
    ''' Refilled on each CreateChildControls call with the rows of the current table, in Items
    ''' order.
    ''' </summary>
    Private _rows As HeadlineRowCollection


    Public Event HeadlineRowCreated As EventHandler(Of HeadlineRowEventArgs)

    Public Event HeadlineRowDataBound As EventHandler(Of HeadlineRowEventArgs)


    '* inner collection accessed at design-time
    <PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Items() As HeadlineItemCollection
        Get
            If _items Is Nothing Then
                _items = New HeadlineItemCollection()

                ' A collection created after tracking has begun starts tracking at once, matching
                ' the control.
                If Me.IsTrackingViewState Then
                    _items.TrackViewState()
                End If
            End If

            Return _items
        End Get
    End Property


    Public ReadOnly Property Rows() As HeadlineRowCollection
        Get
            If _rows Is Nothing Then
                _rows = New HeadlineRowCollection()
            End If
            Return _rows
        End Get
    End Property

    Public Property DataTextField() As String
        Get
            Dim textItem As Object
            textItem = ViewState("DataTextField")

            If textItem Is Nothing Then
                Return String.Empty
            End If

            Return CStr(textItem)
        End Get
        Set(ByVal value As String)
            ViewState("DataTextField") = value
        End Set
    End Property

    Public Property DataTitleField() As String
        Get
            Dim titleItem As Object
            titleItem = ViewState("DataTitleField")

            If titleItem Is Nothing Then
                Return String.Empty
            End If

            Return CStr(titleItem)
        End Get
        Set(ByVal value As String)
            ViewState("DataTitleField") = value
        End Set
    End Property

    '* create the control hierarchy 
    Protected Overrides Function CreateChildControls(ByVal dataSource As IEnumerable, ByVal dataBinding As Boolean) As Integer
        '* create the SampleControls
        '* data bind here if necessary
        If dataBinding Then
            ' Bound records are appended after the Items declared in markup, and replace the
            ' records of an earlier binding, whose count is kept in BoundCount.
            Dim declared As Integer = Items.Count - CInt(If(ViewState("BoundCount"), 0))
            ' For example, with 2 declared items and 3 from a previous binding (BoundCount 3),
            ' declared is 5 - 3 = 2 and RemoveRange(2, 3) leaves the 2 declared items; binding 4
            ' new records then stores BoundCount 4.
            Items.RemoveRange(declared, Items.Count - declared)
            Dim textField, titleField As String

            textField = DataTextField
            titleField = DataTitleField

            '* set the datasource items
            If Not (dataSource Is Nothing) Then
                ' if the data source is not null then loop over
                ' the datasource extracting the fields we want then add
                ' to the '_items item collection  
                Dim e As IEnumerator = dataSource.GetEnumerator()
                Do While e.MoveNext
                    Dim headline As Object = e.Current
                    Dim headlineItem = New HeadlineItem()

                    '* Evaluate the field and set the property
                    headlineItem.Text = DataBinder.GetPropertyValue(headline, textField, Nothing)
                    ' Both values come back as objects and are converted to String when assigned
                    ' to the item's properties.
                    headlineItem.Title = DataBinder.GetPropertyValue(headline, titleField, Nothing)
                    '* add the item via the Items property
                    Items.Add(headlineItem)
                Loop
            End If
            ' Counted after the loop, so a null data source stores 0 and the next binding removes
            ' nothing beyond the declared items.
            ViewState("BoundCount") = Items.Count - declared
        End If

        Dim table As New Table()
        table.ApplyStyle(Me.CreateControlStyle())
        Controls.Add(table)
        ' Reading Rows here also creates the collection, which the loop below needs because it
        ' adds to the _rows field directly; clearing keeps rows from a previous build from piling
        ' up.
        Rows.Clear()

        Dim count As Integer = 0
        For Each headline As HeadlineItem In Items
            ' add the normal rows then 
            Dim r As HeadlineRowType = HeadlineRowType.Simple
            ' Every item, declared or bound, gets a Simple row; index is its position in Items.
            Dim row As HeadlineRow = CreateHeadlineRow(table, r, headline, count, dataBinding)

            ' add the row to our row collection
            _rows.Add(row)

            count = count + 1
        Next

        ' The base class keeps this count between requests and calls this method again with
        ' dataBinding False on postback; the rows are then rebuilt from the Items restored from
        ' view state, not from this count.
        Return count
    End Function 'CreateChildControls

    ''' <summary>
    ''' Builds a row with one cell holding a new Headline and raises HeadlineRowCreated before the
    ''' row joins the table and before any data is set. Only while binding does it copy the item's
    ''' Text and Title into the Headline; otherwise those come from the Headline's own view state.
    ''' </summary>
    Protected Overridable Function CreateHeadlineRow(ByVal t As Table, ByVal rowType As HeadlineRowType, ByVal dataItem As HeadlineItem, ByVal index As Integer, _
        ByVal dataBinding As Boolean) As HeadlineRow
        Dim row As New HeadlineRow(rowType)
        Dim cell1 As New TableCell()
        row.Cells.Add(cell1)
        Dim headline1 As New Headline()
        cell1.Controls.Add(headline1)

        Dim args As New HeadlineRowEventArgs()
        args.RowIndex = index
        args.RowType = rowType
        args.Item = row

        RaiseEvent HeadlineRowCreated(Me, args)
        t.Rows.Add(row)

        If dataBinding Then
            Dim boundArgs As New HeadlineRowEventArgs()
            row.DataItem = dataItem
            ' set the properties on the control
            Dim h As Headline = CType(cell1.Controls(0), Headline)
            h.Text = dataItem.Text
            h.Title = dataItem.Title

            boundArgs.DataItem = dataItem
            boundArgs.RowIndex = index
            boundArgs.RowType = rowType
            boundArgs.Item = row

            RaiseEvent HeadlineRowDataBound(Me, boundArgs)
        End If

        Return row
    End Function 'CreateHeadlineRow

    '* load state
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        ' The saved state is a Pair of the base state and the Items state, as built by
        ' SaveViewState below.
        If savedState IsNot Nothing Then
            Dim myState As Pair = CType(savedState, Pair)

            MyBase.LoadViewState(myState.First)
            ' Replaces the whole Items contents, including entries declared in markup, with the
            ' saved titles and texts.
            Me.Items.LoadViewState(myState.Second)
        Else
            MyBase.LoadViewState(Nothing)
        End If
    End Sub

    '* save state
    Protected Overrides Function SaveViewState() As Object
        Dim baseState As Object = MyBase.SaveViewState()
        Dim itemsState As Object = Me.Items.SaveViewState()

        ' Items.SaveViewState always returns a Pair, so in practice this method always returns a
        ' Pair.
        If baseState Is Nothing And itemsState Is Nothing Then
            Return Nothing
        End If

        Return New Pair(baseState, itemsState)
    End Function
End Class
