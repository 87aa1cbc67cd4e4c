' Stand-in for the Infragistics UltraWinGrid library: UltraGrid builds its own band, columns and rows from
' a DataSet's first table (or a DataTable) and shows them in a read-only DataGridView. The rows read the
' data directly, so they work on a form that is never shown; the layout's appearances are kept only.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Infragistics.Win.UltraWinGrid

    Public Enum AutoFitStyle
        ResizeAllColumns
    End Enum

    Public Enum CellClickAction
        RowSelect
    End Enum

    Public Enum HeaderClickAction
        SortSingle
    End Enum

    Public Enum ScrollBounds
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        Immediate
    End Enum

    Public Enum ViewStyleBand
        OutlookGroupBy
    End Enum

    Public Enum UltraGridAction
        FirstRowInGrid
        AboveRow
        BelowRow
        LastRowInGrid
    End Enum

    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
    End Class

    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly View As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False}
        Private _DataSource As Object
        Private _ActiveRow As UltraGridRow

        Public ReadOnly Property DisplayLayout As New UltraGridLayout
        Public ReadOnly Property Rows As New RowsCollection
        Public ReadOnly Property ActiveCell As UltraGridCell

        Public Event InitializeLayout(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)
        Public Event AfterCellActivate As EventHandler

        Public Sub New()
            Controls.Add(View)
            AddHandler View.CurrentCellChanged, AddressOf View_CurrentCellChanged
            AddHandler View.CellClick, AddressOf View_CellClick
        End Sub

        Public Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(ByVal value As Object)
                _DataSource = value
                DataBind()
            End Set
        End Property

        ' Rebuilds the columns and rows from the data source, then lets the caller set up the columns.
        Public Sub DataBind()
            Dim table As DataTable = TryCast(_DataSource, DataTable)
            Dim ds As DataSet = TryCast(_DataSource, DataSet)
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then table = ds.Tables(0)
            ActiveRow = Nothing
            Rows.Clear()
            View.Rows.Clear()
            View.Columns.Clear()
            Dim columns As ColumnsCollection = DisplayLayout.Bands(0).Columns
            columns.Clear()
            If table Is Nothing Then Return
            For Each dc As DataColumn In table.Columns
                ' Header clicks never sort in this stub, whatever HeaderClickAction is set to,
                ' whereas the Infragistics grid sorts a column on a header click with SortSingle.
                Dim gc As New DataGridViewTextBoxColumn With {.Name = dc.ColumnName, .HeaderText = dc.Caption, .SortMode = DataGridViewColumnSortMode.NotSortable}
                View.Columns.Add(gc)
                columns.Add(New UltraGridColumn(dc.ColumnName, gc))
            Next
            ' Rows are copied from the table once, so rows added to, changed in or removed from
            ' the table later reach this grid only when DataBind runs again, unlike the
            ' Infragistics grid, which follows its bound data.
            For Each rv As DataRowView In table.DefaultView
                Rows.Add(New UltraGridRow(Rows.Count, rv.Row))
                View.Rows.Add(rv.Row.ItemArray)
            Next
            ActiveRow = Nothing
            RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs)
        End Sub

        ' Setting the active row also selects it on screen.
        Public Property ActiveRow As UltraGridRow
            Get
                Return _ActiveRow
            End Get
            Set(ByVal value As UltraGridRow)
                _ActiveRow = value
                _ActiveCell = Nothing
                If value Is Nothing Then
                    View.CurrentCell = Nothing
                    View.ClearSelection()
                    Return
                End If
                Dim first As DataGridViewColumn = View.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
                If first IsNot Nothing Then View.CurrentCell = View.Rows(value.Index).Cells(first.Index)
                View.ClearSelection()
                View.Rows(value.Index).Selected = True
            End Set
        End Property

        Public Sub PerformAction(ByVal action As UltraGridAction)
            If Rows.Count = 0 Then Return
            Dim i As Integer = If(_ActiveRow Is Nothing, -1, _ActiveRow.Index)
            Select Case action
                Case UltraGridAction.FirstRowInGrid
                    i = 0
                Case UltraGridAction.AboveRow
                    i = Math.Max(i - 1, 0)
                Case UltraGridAction.BelowRow
                    i = Math.Min(i + 1, Rows.Count - 1)
                Case UltraGridAction.LastRowInGrid
                    i = Rows.Count - 1
            End Select
            ActiveRow = Rows(i)
        End Sub

        ' The row the user moves to on screen (mouse or keys) becomes the active row.
        Private Sub View_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
            If View.CurrentCell Is Nothing Then Return
            _ActiveRow = Rows(View.CurrentCell.RowIndex)
            _ActiveCell = Nothing
        End Sub

        ' A click on a row makes it active; a click on one of its cells also activates that cell.
        Private Sub View_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then Return
            _ActiveRow = Rows(e.RowIndex)
            _ActiveCell = Nothing
            If e.ColumnIndex < 0 Then Return
            _ActiveCell = New UltraGridCell(_ActiveRow, View.Columns(e.ColumnIndex).Name)
            RaiseEvent AfterCellActivate(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraGridLayout
        Public Property Appearance As New Appearance
        Public Property AutoFitStyle As AutoFitStyle
        Public Property BorderStyle As UIElementBorderStyle
        Public Property CaptionVisible As DefaultableBoolean
        Public ReadOnly Property GroupByBox As New GroupByBox
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public ReadOnly Property Override As New UltraGridOverride
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public Property ViewStyleBand As ViewStyleBand
        Public ReadOnly Property Bands As New BandsCollection From {New UltraGridBand}
    End Class

    Public Class GroupByBox
        Public Property Appearance As Appearance
        Public Property BandLabelAppearance As Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property Hidden As Boolean
        Public Property PromptAppearance As Appearance
    End Class

    Public Class UltraGridOverride
        Public Property ActiveCellAppearance As Appearance
        Public Property ActiveRowAppearance As Appearance
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property CardAreaAppearance As Appearance
        Public Property CellAppearance As Appearance
        Public Property CellClickAction As CellClickAction
        Public Property CellPadding As Integer
        Public Property GroupByRowAppearance As Appearance
        Public Property HeaderAppearance As Appearance
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property RowAppearance As Appearance
        Public Property RowSelectors As DefaultableBoolean
        Public Property TemplateAddRowAppearance As Appearance
    End Class

    Public Class BandsCollection
        Inherits List(Of UltraGridBand)
    End Class

    Public Class UltraGridBand
        Public ReadOnly Property Columns As New ColumnsCollection
    End Class

    ' Columns by key (case-insensitive, as DataRow is); an unknown key throws.
    Public Class ColumnsCollection
        Inherits KeyedCollection(Of String, UltraGridColumn)

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Protected Overrides Function GetKeyForItem(ByVal item As UltraGridColumn) As String
            Return item.Key
        End Function
    End Class

    ' A column's Hidden, Width and Header.Caption are those of its column on screen.
    Public Class UltraGridColumn
        Private ReadOnly GridColumn As DataGridViewColumn

        Friend ReadOnly Key As String
        Public ReadOnly Property Header As ColumnHeader
        Public ReadOnly Property CellAppearance As New Appearance

        Friend Sub New(ByVal key As String, ByVal gridColumn As DataGridViewColumn)
            Me.Key = key
            Me.GridColumn = gridColumn
            Header = New ColumnHeader(gridColumn)
        End Sub

        Public Property Hidden As Boolean
            Get
                Return Not GridColumn.Visible
            End Get
            Set(ByVal value As Boolean)
                GridColumn.Visible = Not value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return GridColumn.Width
            End Get
            Set(ByVal value As Integer)
                GridColumn.Width = value
            End Set
        End Property
    End Class

    Public Class ColumnHeader
        Private ReadOnly GridColumn As DataGridViewColumn

        Friend Sub New(ByVal gridColumn As DataGridViewColumn)
            Me.GridColumn = gridColumn
        End Sub

        Public Property Caption As String
            Get
                Return GridColumn.HeaderText
            End Get
            Set(ByVal value As String)
                GridColumn.HeaderText = value
            End Set
        End Property
    End Class

    Public Class RowsCollection
        Inherits List(Of UltraGridRow)
    End Class

    Public Class UltraGridRow
        Friend ReadOnly Data As DataRow
        Public ReadOnly Property Index As Integer

        Friend Sub New(ByVal index As Integer, ByVal data As DataRow)
            Me.Index = index
            Me.Data = data
        End Sub

        Public ReadOnly Property Cells(ByVal key As String) As UltraGridCell
            Get
                Return New UltraGridCell(Me, key)
            End Get
        End Property
    End Class

    ' A cell reads its value from the row's data.
    Public Class UltraGridCell
        Private ReadOnly Key As String
        Private ReadOnly Row As UltraGridRow

        Friend Sub New(ByVal row As UltraGridRow, ByVal key As String)
            Me.Row = row
            Me.Key = key
        End Sub

        ''' <summary>
        ''' Value is read-only in this stub, while the Infragistics cell's Value can also be set.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                Return Row.Data(Key)
            End Get
        End Property
    End Class

End Namespace
