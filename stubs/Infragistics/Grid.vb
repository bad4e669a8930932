' Stand-in for Infragistics.Win.UltraWinGrid and Infragistics.Win.UltraWinDataSource (Infragistics
' NetAdvantage, commercial, not available here). UltraGrid is a DataGridView whose
' DisplayLayout.UIElement finds the row and column under a point; an UltraDataRow is what a grid row
' hands back as its ListObject (the program declares an UltraDataSource but never fills it).

Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinDataSource

    ''' <summary>A data source row: its Tag, its position among its sibling rows, the row it lies under.</summary>
    Public Class UltraDataRow
        Public Tag As Object
        Public Index As Integer
        Public ParentRow As UltraDataRow
    End Class

    Public Class UltraDataSource
        Inherits Component
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridBand
        Public ReadOnly Key As String

        Friend Sub New(ByVal key As String)
            Me.Key = If(key, "")
        End Sub
    End Class

    Public Class UltraGridRow
        Private ReadOnly _row As DataGridViewRow
        Public ReadOnly Band As UltraGridBand

        Friend Sub New(ByVal row As DataGridViewRow, ByVal band As UltraGridBand)
            _row = row
            Me.Band = band
        End Sub

        ''' <summary>False for the empty "new row" at the bottom.</summary>
        Public ReadOnly Property IsDataRow() As Boolean
            Get
                Return Not _row.IsNewRow
            End Get
        End Property

        ''' <summary>The object the row shows: the bound item, else the row's Tag.</summary>
        Public ReadOnly Property ListObject() As Object
            Get
                If _row.DataBoundItem IsNot Nothing Then Return _row.DataBoundItem
                Return _row.Tag
            End Get
        End Property
    End Class

    Public Class UltraGridColumn
        ''' <summary>The column's header cell (its Tag marks the columns that get a menu).</summary>
        Public ReadOnly Header As DataGridViewColumnHeaderCell

        Friend Sub New(ByVal column As DataGridViewColumn)
            Header = column.HeaderCell
        End Sub
    End Class

    ''' <summary>The grid's surface; its children are the cells (context: row and column).</summary>
    Friend Class UltraGridUIElement
        Inherits Infragistics.Win.UIElement

        Private ReadOnly _grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            MyBase.New(Nothing, grid, New Rectangle(0, 0, Integer.MaxValue \ 2, Integer.MaxValue \ 2))
            _grid = grid
        End Sub

        Protected Overrides Sub PositionChildElements()
            ChildElements.Clear()
            For Each r As DataGridViewRow In _grid.Rows
                If Not r.Displayed Then Continue For
                Dim rowRect As Rectangle = _grid.GetRowDisplayRectangle(r.Index, False)
                Dim rowElement As New Infragistics.Win.UIElement(Me, New UltraGridRow(r, New UltraGridBand(_grid.DataMember)), rowRect)
                For Each c As DataGridViewColumn In _grid.Columns
                    If Not c.Displayed Then Continue For
                    Dim cellRect As Rectangle = _grid.GetCellDisplayRectangle(c.Index, r.Index, False)
                    Dim cellElement As New Infragistics.Win.UIElement(rowElement, New UltraGridColumn(c), cellRect)
                Next
            Next
        End Sub
    End Class

    Public Class UltraGridLayout
        Public ReadOnly UIElement As Infragistics.Win.UIElement

        Friend Sub New(ByVal grid As UltraGrid)
            UIElement = New UltraGridUIElement(grid)
        End Sub
    End Class

    Public Class UltraGrid
        Inherits System.Windows.Forms.DataGridView

        Private ReadOnly _layout As UltraGridLayout

        Public Sub New()
            MyBase.New()
            _layout = New UltraGridLayout(Me)
            AllowUserToAddRows = False
            [ReadOnly] = True
        End Sub

        Public ReadOnly Property DisplayLayout() As UltraGridLayout
            Get
                Return _layout
            End Get
        End Property
    End Class

End Namespace
