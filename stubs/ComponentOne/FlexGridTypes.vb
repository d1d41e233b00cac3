' Stand-in for the ComponentOne FlexGrid control's helper types (C1.Win.C1FlexGrid): rows, event
' arguments, file flags and the look enums the designer sets (kept, with no effect).
Namespace Global.C1.Win.C1FlexGrid

    ''' <summary>What SaveExcel writes.</summary>
    <Flags()> Public Enum FileFlags
        None = 0
        ''' <summary>Write the fixed rows and columns (the header row) too.</summary>
        IncludeFixedCells = 1
        ''' <summary>Leave out hidden rows and columns.</summary>
        VisibleOnly = 2
    End Enum

    Public Enum AllowDraggingEnum
        Columns
        None
    End Enum

    Public Enum KeyActionEnum
        MoveDown
        MoveAcross
        MoveAcrossOut
    End Enum

    Public Enum HighLightEnum
        Always
        Never
    End Enum

    Public Enum VisualStyle
        Custom
        Office2007Silver
    End Enum

    Public Class GridChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub GridChangedEventHandler(ByVal sender As Object, ByVal e As GridChangedEventArgs)
    Public Delegate Sub RangeEventHandler(ByVal sender As Object, ByVal e As RangeEventArgs)

    ''' <summary>The grid's rows; Count includes the fixed (header) rows.</summary>
    Public Class RowCollection

        Private ReadOnly _grid As C1FlexGrid

        Friend Sub New(ByVal grid As C1FlexGrid)
            _grid = grid
        End Sub

        Public Property Count As Integer
            Get
                Return _grid.RowCount
            End Get
            Set(ByVal value As Integer)
                _grid.RowCount = value
            End Set
        End Property

        ''' <summary>Height of the rows, in pixels.</summary>
        Public Property DefaultSize As Integer
            Get
                Return _grid.RowHeight
            End Get
            Set(ByVal value As Integer)
                _grid.RowHeight = value
            End Set
        End Property

        ''' <summary>Adds a row at the end and returns it.</summary>
        Public Function Add() As Row
            Return _grid.AddRow()
        End Function

    End Class

    ''' <summary>One row of the grid; Item(col) reads and writes its cells.</summary>
    Public Class Row

        Private ReadOnly _grid As C1FlexGrid
        Private ReadOnly _view As DataGridViewRow

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal view As DataGridViewRow)
            _grid = grid
            _view = view
        End Sub

        Default Public Property Item(ByVal col As Integer) As Object
            Get
                Return _grid(_grid.GridRow(_view), col)
            End Get
            Set(ByVal value As Object)
                _grid(_grid.GridRow(_view), col) = value
            End Set
        End Property

    End Class

End Namespace

Namespace Global.C1.Win.C1FlexGrid.Util.BaseControls

    Public Enum BorderStyleEnum
        [Default]
        XpThemes
    End Enum

End Namespace
