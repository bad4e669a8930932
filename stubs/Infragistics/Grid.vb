' Stand-in for Infragistics.Win.UltraWinGrid and Infragistics.Win.UltraWinDataSource (Infragistics
' NetAdvantage, commercial, not available here). UltraGrid is a DataGridView whose
' DisplayLayout.UIElement finds the row and column under a point; UltraDataSource holds UltraDataRows
' (with child rows) that a grid row hands back as its ListObject.

Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinDataSource

    Public Class UltraDataRow
        Private ReadOnly _parentRow As UltraDataRow
        Private ReadOnly _rows As UltraDataRowsCollection
        Private _tag As Object
        Friend Owner As UltraDataRowsCollection

        Friend Sub New(ByVal parentRow As UltraDataRow)
            _parentRow = parentRow
            _rows = New UltraDataRowsCollection(Me)
        End Sub

        Public Property Tag() As Object
            Get
                Return _tag
            End Get
            Set(ByVal value As Object)
                _tag = value
            End Set
        End Property

        ''' <summary>Position among its sibling rows.</summary>
        Public ReadOnly Property Index() As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.IndexOf(Me)
            End Get
        End Property

        Public ReadOnly Property ParentRow() As UltraDataRow
            Get
                Return _parentRow
            End Get
        End Property

        Public ReadOnly Property Rows() As UltraDataRowsCollection
            Get
                Return _rows
            End Get
        End Property
    End Class

    Public Class UltraDataRowsCollection
        Implements IEnumerable

        Private ReadOnly _parentRow As UltraDataRow
        Private ReadOnly _list As New List(Of UltraDataRow)

        Friend Sub New(ByVal parentRow As UltraDataRow)
            _parentRow = parentRow
        End Sub

        Public Function Add() As UltraDataRow
            Dim row As New UltraDataRow(_parentRow)
            row.Owner = Me
            _list.Add(row)
            Return row
        End Function

        Public Sub Clear()
            _list.Clear()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraDataRow
            Get
                Return _list(index)
            End Get
        End Property

        Public Function IndexOf(ByVal row As UltraDataRow) As Integer
            Return _list.IndexOf(row)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class UltraDataSource
        Inherits Component

        Private ReadOnly _rows As New UltraDataRowsCollection(Nothing)

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Rows() As UltraDataRowsCollection
            Get
                Return _rows
            End Get
        End Property
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridBand
        Private ReadOnly _key As String

        Public Sub New(ByVal key As String)
            _key = If(key, "")
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property
    End Class

    Public Class UltraGridRow
        Private ReadOnly _row As DataGridViewRow
        Private ReadOnly _band As UltraGridBand

        Friend Sub New(ByVal row As DataGridViewRow, ByVal band As UltraGridBand)
            _row = row
            _band = band
        End Sub

        Public ReadOnly Property Band() As UltraGridBand
            Get
                Return _band
            End Get
        End Property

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

        Public ReadOnly Property Index() As Integer
            Get
                Return _row.Index
            End Get
        End Property
    End Class

    Public Class ColumnHeader
        Private ReadOnly _column As DataGridViewColumn

        Friend Sub New(ByVal column As DataGridViewColumn)
            _column = column
        End Sub

        Public Property Caption() As String
            Get
                Return _column.HeaderText
            End Get
            Set(ByVal value As String)
                _column.HeaderText = value
            End Set
        End Property

        Public Property Tag() As Object
            Get
                Return _column.Tag
            End Get
            Set(ByVal value As Object)
                _column.Tag = value
            End Set
        End Property
    End Class

    Public Class UltraGridColumn
        Private ReadOnly _column As DataGridViewColumn

        Friend Sub New(ByVal column As DataGridViewColumn)
            _column = column
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return _column.Name
            End Get
        End Property

        Public ReadOnly Property Header() As ColumnHeader
            Get
                Return New ColumnHeader(_column)
            End Get
        End Property
    End Class

    ''' <summary>The grid's surface; its children are the cells (context: row and column).</summary>
    Public Class UltraGridUIElement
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
                Dim rowElement As New Infragistics.Win.UIElement(Me, _grid.WrapRow(r), rowRect)
                For Each c As DataGridViewColumn In _grid.Columns
                    If Not c.Displayed Then Continue For
                    Dim cellRect As Rectangle = _grid.GetCellDisplayRectangle(c.Index, r.Index, False)
                    Dim cellElement As New Infragistics.Win.UIElement(rowElement, New UltraGridColumn(c), cellRect)
                Next
            Next
            If _grid.ColumnHeadersVisible Then
                For Each c As DataGridViewColumn In _grid.Columns
                    If Not c.Displayed Then Continue For
                    Dim headerRect As Rectangle = _grid.GetCellDisplayRectangle(c.Index, -1, False)
                    Dim headerElement As New Infragistics.Win.UIElement(Me, c.HeaderCell, headerRect)
                Next
            End If
        End Sub
    End Class

    Public Class UltraGridLayout
        Private ReadOnly _element As UltraGridUIElement

        Friend Sub New(ByVal grid As UltraGrid)
            _element = New UltraGridUIElement(grid)
        End Sub

        Public ReadOnly Property UIElement() As Infragistics.Win.UIElement
            Get
                Return _element
            End Get
        End Property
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

        Friend Function WrapRow(ByVal row As DataGridViewRow) As UltraGridRow
            Return New UltraGridRow(row, New UltraGridBand(DataMember))
        End Function
    End Class

End Namespace
