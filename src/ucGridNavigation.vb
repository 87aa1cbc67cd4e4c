Imports Infragistics.Win.UltraWinGrid

Public Class ucGridNavigation
    Private grid As UltraGrid
    Public Property MyGrid() As UltraGrid
        Get
            Return grid
        End Get
        Set(ByVal value As UltraGrid)
            grid = value
            If Not IsNothing(grid) Then
                InitNavBox()
            End If
        End Set
    End Property

    ' Empty constructor for form designer
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ' The real constructor takes a grid object reference to navigate.
    Public Sub New(ByRef grid As UltraGrid)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.MyGrid = grid
    End Sub

    Private Sub btnGridStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridStart.Click
        Try
            ' Fewer than two rows leaves nowhere to move. An unset grid throws here, and the empty
            ' Catch turns the click into a no-op.
            If grid.Rows.Count > 1 Then
                grid.PerformAction(UltraGridAction.FirstRowInGrid)
                InitNavBox()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnGridPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridPrevious.Click
        Try
            If grid.Rows.Count > 1 Then
                grid.PerformAction(UltraGridAction.AboveRow)
                InitNavBox()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnGridNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridNext.Click
        Try
            If grid.Rows.Count > 1 Then
                grid.PerformAction(UltraGridAction.BelowRow)
                InitNavBox()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnGridFinalRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridFinalRecord.Click
        Try
            If grid.Rows.Count > 1 Then
                grid.PerformAction(UltraGridAction.LastRowInGrid)
                InitNavBox()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' If the active row happens to be invalid when we start up, make it valid.
    ' In any case, disable any control that wouldn't make sense in the current
    ' situation.
    Private Sub InitNavBox()
        ' Enable all four first, so a button disabled at one end comes back once the row moves
        ' away.
        btnGridPrevious.Enabled = True
        btnGridNext.Enabled = True
        btnGridStart.Enabled = True
        btnGridFinalRecord.Enabled = True

        If Not IsNothing(grid) And IsNothing(grid.ActiveRow) Then
            If grid.Rows.Count > 0 Then
                grid.ActiveRow = grid.Rows(0)
            End If
        End If

        ' With no rows there is no active row, so all four buttons stay enabled and the text keeps
        ' its previous value.
        If Not IsNothing(grid.ActiveRow) Then
            If grid.ActiveRow.Index = 0 Then
                btnGridPrevious.Enabled = False
                btnGridStart.Enabled = False
            End If
            ' With 5 rows and index 4 active, this shows "5 of 5" and disables Next and Last. A
            ' single row disables all four.
            If grid.ActiveRow.Index + 1 >= grid.Rows.Count Then
                btnGridNext.Enabled = False
                btnGridFinalRecord.Enabled = False
            End If
            txtGridLocation.Text = grid.ActiveRow.Index + 1 & " of " & grid.Rows.Count
        End If
    End Sub
End Class
