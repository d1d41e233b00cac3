' Stand-in for the ComponentOne FlexGrid control (C1.Win.C1FlexGrid.C1FlexGrid), with the members the
' SMS program's forms use. It hosts a DataGridView: grid row 0 (the fixed row) is the column header
' and grid column 0, when the grid has a fixed column, is the row header. A column whose DataType is
' Boolean shows a check box. Excel files are read and written through NPOI (.xls and .xlsx).
'
' ColumnInfo is "fixedRows,fixedCols,...,Columns:" followed by one "index{Key:value;...}" per column,
' separated by tabs, e.g. "1,0,0,0,0,105,Columns:0{Width:40;Caption:""Tick"";DataType:System.Boolean;}" & vbTab.
' Read: the first two numbers (fixed rows, fixed columns; the numbers after them are ignored) and, per
' column, Width (pixels), Caption (quoted or plain), DataType (a type name, "System." may be left
' out), Visible and AllowEditing (True/False). Other keys are ignored. The columns are as many as the
' highest index + 1, at least the fixed ones.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Namespace Global.C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private Class ColumnSpec
            Public Caption As String = ""
            Public DataType As Type
            Public Width As Integer
            Public Visible As Boolean = True
            Public AllowEditing As Boolean = True
        End Class

        Private ReadOnly _view As New DataGridView
        Private ReadOnly _rows As RowCollection
        Private ReadOnly _columns As New List(Of ColumnSpec)
        Private _columnInfo As String = ""
        Private _fixedRows As Integer = 1
        Private _fixedCols As Integer = 1
        Private _extendLastCol As Boolean
        Private _setting As Boolean

        Public Event GridChanged As GridChangedEventHandler
        Public Event AfterSelChange As RangeEventHandler

        Public Sub New()
            _rows = New RowCollection(Me)
            With _view
                .Dock = DockStyle.Fill
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .MultiSelect = False
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                .BackgroundColor = SystemColors.Window
            End With
            AddHandler _view.CellValueChanged, AddressOf View_CellValueChanged
            AddHandler _view.CurrentCellDirtyStateChanged, AddressOf View_CheckBoxToggled
            AddHandler _view.CellContentClick, AddressOf View_CheckBoxToggled
            AddHandler _view.KeyUp, AddressOf View_CheckBoxToggled
            AddHandler _view.CurrentCellChanged, AddressOf View_CurrentCellChanged
            AddHandler _view.DataError, AddressOf View_DataError
            AddHandler _view.RowsRemoved, AddressOf View_RowsRemoved
            Controls.Add(_view)
            ColumnInfo = "1,1,0,0,0,105,Columns:"
        End Sub

#Region "Designer properties"

        ''' <summary>The column layout; see the top of this file for the format.</summary>
        Public Property ColumnInfo As String
            Get
                Return _columnInfo
            End Get
            Set(ByVal value As String)
                _columnInfo = value
                ParseColumnInfo(If(value, ""))
                BuildColumns()
            End Set
        End Property

        Public Property AllowDelete As Boolean
            Get
                Return _view.AllowUserToDeleteRows
            End Get
            Set(ByVal value As Boolean)
                _view.AllowUserToDeleteRows = value
            End Set
        End Property

        ''' <summary>Widens the last column to fill the grid.</summary>
        Public Property ExtendLastCol As Boolean
            Get
                Return _extendLastCol
            End Get
            Set(ByVal value As Boolean)
                _extendLastCol = value
                ApplyExtendLastCol()
            End Set
        End Property

        ' Kept for the designer, with no effect.
        Public Property StyleInfo As String = ""
        Public Property AllowDragging As AllowDraggingEnum = AllowDraggingEnum.Columns
        Public Property AutoClipboard As Boolean
        Public Property HighLight As HighLightEnum = HighLightEnum.Always
        Public Property KeyActionTab As KeyActionEnum = KeyActionEnum.MoveDown
        Public Property KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom
        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.Default

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

#End Region

#Region "Cells, rows and selection"

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        ''' <summary>The value of a cell; row 0 holds the column captions, column 0 of a grid with a
        ''' fixed column is the row header.</summary>
        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                CheckCell(row, col)
                If row < HeaderRows Then
                    If col < HeaderCols Then Return _view.TopLeftHeaderCell.Value
                    Return _view.Columns(col - HeaderCols).HeaderText
                End If
                Dim viewRow As DataGridViewRow = _view.Rows(row - HeaderRows)
                If col < HeaderCols Then Return viewRow.HeaderCell.Value
                Return viewRow.Cells(col - HeaderCols).Value
            End Get
            Set(ByVal value As Object)
                CheckCell(row, col)
                If row >= _fixedRows Then value = Coerce(value, _columns(col).DataType)
                If Object.Equals(Item(row, col), value) Then Exit Property
                _setting = True
                Try
                    If row < HeaderRows Then
                        If col < HeaderCols Then
                            _view.TopLeftHeaderCell.Value = value
                        Else
                            _view.Columns(col - HeaderCols).HeaderText = CStr(value)
                        End If
                    ElseIf col < HeaderCols Then
                        _view.Rows(row - HeaderRows).HeaderCell.Value = value
                    Else
                        _view.Rows(row - HeaderRows).Cells(col - HeaderCols).Value = value
                    End If
                Finally
                    _setting = False
                End Try
                RaiseEvent GridChanged(Me, New GridChangedEventArgs)
            End Set
        End Property

        ''' <summary>The row of the selected cell, or -1 when there is none.</summary>
        Public ReadOnly Property RowSel As Integer
            Get
                If _view.CurrentCell IsNot Nothing Then Return _view.CurrentCell.RowIndex + HeaderRows
                Return If(RowCount > _fixedRows, _fixedRows, -1)
            End Get
        End Property

        ''' <summary>The column of the selected cell, or -1 when there is none.</summary>
        Public ReadOnly Property ColSel As Integer
            Get
                If _view.CurrentCell IsNot Nothing Then Return _view.CurrentCell.ColumnIndex + HeaderCols
                Return If(_columns.Count > _fixedCols, _fixedCols, -1)
            End Get
        End Property

        Friend Property RowCount As Integer
            Get
                Return _view.Rows.Count + HeaderRows
            End Get
            Set(ByVal value As Integer)
                Dim wanted As Integer = Math.Max(value, _fixedRows) - HeaderRows
                _setting = True
                Try
                    While _view.Rows.Count > wanted
                        _view.Rows.RemoveAt(_view.Rows.Count - 1)
                    End While
                Finally
                    _setting = False
                End Try
                While _view.Rows.Count < wanted
                    AddRow()
                End While
            End Set
        End Property

        Friend Property RowHeight As Integer
            Get
                Return _view.RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                _view.RowTemplate.Height = value
                _view.ColumnHeadersHeight = Math.Max(4, value)
                For Each viewRow As DataGridViewRow In _view.Rows
                    viewRow.Height = value
                Next
            End Set
        End Property

        Friend Function AddRow() As Row
            Dim viewRow As DataGridViewRow = _view.Rows(_view.Rows.Add())
            ' Only grid row 0 becomes the view's column header. With 2 fixed rows, for example,
            ' view row 0 is grid row 1, and it is added here as a frozen, read-only ordinary row,
            ' whereas C1FlexGrid draws every fixed row in its fixed, header style.
            If viewRow.Index + HeaderRows < _fixedRows Then
                viewRow.Frozen = True
                viewRow.ReadOnly = True
            End If
            Return New Row(Me, viewRow)
        End Function

        ''' <summary>The grid row number of a row of the view.</summary>
        Friend Function GridRow(ByVal viewRow As DataGridViewRow) As Integer
            If viewRow.Index < 0 Then Throw New InvalidOperationException("The row is no longer in the grid.")
            Return viewRow.Index + HeaderRows
        End Function

        ''' <summary>1 when grid row 0 is the column header.</summary>
        Private ReadOnly Property HeaderRows As Integer
            Get
                Return Math.Min(_fixedRows, 1)
            End Get
        End Property

        ''' <summary>1 when grid column 0 is the row header.</summary>
        Private ReadOnly Property HeaderCols As Integer
            Get
                Return Math.Min(_fixedCols, 1)
            End Get
        End Property

        Private Sub CheckCell(ByVal row As Integer, ByVal col As Integer)
            If row < 0 OrElse row >= RowCount Then Throw New ArgumentOutOfRangeException("row", row, "No such row.")
            If col < 0 OrElse col >= _columns.Count Then Throw New ArgumentOutOfRangeException("col", col, "No such column.")
        End Sub

        ''' <summary>A value made into the column's DataType where it converts; else kept as it is.</summary>
        Private Shared Function Coerce(ByVal value As Object, ByVal type As Type) As Object
            If value Is Nothing OrElse type Is Nothing OrElse TypeOf value Is DBNull OrElse type.IsInstanceOfType(value) Then Return value
            Try
                Return Convert.ChangeType(value, type)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Return value
            End Try
        End Function

#End Region

#Region "Columns"

        Private Sub ParseColumnInfo(ByVal info As String)
            Dim at As Integer = info.IndexOf("Columns:", StringComparison.OrdinalIgnoreCase)
            Dim numbers() As String = If(at < 0, info, info.Substring(0, at)).Split(","c)
            _fixedRows = ParseCount(numbers, 0)
            _fixedCols = ParseCount(numbers, 1)
            _columns.Clear()
            If at >= 0 Then
                Dim text As String = info.Substring(at + "Columns:".Length)
                Dim pos As Integer = 0
                Do
                    Dim open As Integer = text.IndexOf("{"c, pos)
                    If open < 0 Then Exit Do
                    Dim index As Integer = CInt(text.Substring(pos, open - pos).Trim())
                    While _columns.Count <= index
                        _columns.Add(New ColumnSpec)
                    End While
                    pos = ParseColumn(text, open + 1, _columns(index))
                Loop
            End If
            While _columns.Count < _fixedCols
                _columns.Add(New ColumnSpec)
            End While
        End Sub

        Private Shared Function ParseCount(ByVal numbers() As String, ByVal index As Integer) As Integer
            Dim value As Integer
            If index < numbers.Length AndAlso Integer.TryParse(numbers(index).Trim(), value) AndAlso value >= 0 Then Return value
            Return 1
        End Function

        ''' <summary>Reads "Key:value;..." up to the closing brace into spec; returns the position after it.</summary>
        Private Shared Function ParseColumn(ByVal text As String, ByVal pos As Integer, ByVal spec As ColumnSpec) As Integer
            Dim key As New System.Text.StringBuilder, value As New System.Text.StringBuilder
            Dim inValue As Boolean, quoted As Boolean
            While pos < text.Length
                Dim ch As Char = text(pos)
                pos += 1
                If quoted Then
                    If ch = """"c AndAlso pos < text.Length AndAlso text(pos) = """"c Then
                        value.Append(ch)
                        pos += 1
                    ElseIf ch = """"c Then
                        quoted = False
                    Else
                        value.Append(ch)
                    End If
                ElseIf ch = """"c AndAlso inValue Then
                    quoted = True
                ElseIf ch = ";"c OrElse ch = "}"c Then
                    If key.ToString().Trim().Length > 0 Then SetColumnKey(spec, key.ToString().Trim(), value.ToString())
                    key.Length = 0
                    value.Length = 0
                    inValue = False
                    If ch = "}"c Then Exit While
                ElseIf ch = ":"c AndAlso Not inValue Then
                    inValue = True
                ElseIf inValue Then
                    value.Append(ch)
                Else
                    key.Append(ch)
                End If
            End While
            Return pos
        End Function

        Private Shared Sub SetColumnKey(ByVal spec As ColumnSpec, ByVal key As String, ByVal value As String)
            Select Case key.ToLowerInvariant()
                Case "width"
                    Integer.TryParse(value.Trim(), spec.Width)
                Case "caption"
                    spec.Caption = value
                Case "datatype"
                    Dim name As String = value.Trim()
                    spec.DataType = If(Type.GetType(name), Type.GetType("System." & name))
                Case "visible"
                    spec.Visible = Not String.Equals(value.Trim(), "False", StringComparison.OrdinalIgnoreCase)
                Case "allowediting"
                    spec.AllowEditing = Not String.Equals(value.Trim(), "False", StringComparison.OrdinalIgnoreCase)
            End Select
        End Sub

        ''' <summary>Makes the view's columns from the specs; this leaves only the fixed rows.</summary>
        Private Sub BuildColumns()
            _setting = True
            Try
                _view.Rows.Clear()
                _view.Columns.Clear()
            Finally
                _setting = False
            End Try
            _view.ColumnHeadersVisible = HeaderRows > 0
            _view.RowHeadersVisible = HeaderCols > 0
            If HeaderCols > 0 Then
                If _columns(0).Width > 0 Then _view.RowHeadersWidth = Math.Max(4, _columns(0).Width)
                _view.TopLeftHeaderCell.Value = _columns(0).Caption
            End If
            For c As Integer = HeaderCols To _columns.Count - 1
                Dim spec As ColumnSpec = _columns(c)
                Dim column As DataGridViewColumn
                If spec.DataType Is GetType(Boolean) Then
                    column = New DataGridViewCheckBoxColumn
                Else
                    column = New DataGridViewTextBoxColumn
                End If
                column.ValueType = spec.DataType
                column.HeaderText = spec.Caption
                ' Clicking a column header never sorts in this stub, unlike C1FlexGrid, whose
                ' AllowSorting is on by default and sorts a column when its header is clicked.
                column.SortMode = DataGridViewColumnSortMode.NotSortable
                If spec.Width > 0 Then column.Width = spec.Width
                column.Visible = spec.Visible
                column.ReadOnly = Not spec.AllowEditing OrElse c < _fixedCols
                If c < _fixedCols Then
                    column.Frozen = True
                    column.DefaultCellStyle.BackColor = SystemColors.Control
                End If
                _view.Columns.Add(column)
            Next
            ApplyExtendLastCol()
            If _view.Columns.Count > 0 Then RowCount = _fixedRows
        End Sub

        Private Sub ApplyExtendLastCol()
            Dim last As DataGridViewColumn = Nothing
            For Each column As DataGridViewColumn In _view.Columns
                If column.Visible Then last = column
            Next
            For Each column As DataGridViewColumn In _view.Columns
                column.AutoSizeMode = If(_extendLastCol AndAlso column Is last, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.None)
            Next
        End Sub

#End Region

#Region "Excel files"

        ''' <summary>Loads the first sheet of an .xls or .xlsx file below the fixed rows and beside the
        ''' fixed columns, one grid column for each sheet column.</summary>
        Public Sub LoadExcel(ByVal fileName As String)
            Dim book As IWorkbook
            Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                book = WorkbookFactory.Create(stream)
            End Using
            Dim sheet As ISheet = book.GetSheetAt(0)
            Dim width As Integer = 0
            For r As Integer = 0 To sheet.LastRowNum
                Dim sheetRow As IRow = sheet.GetRow(r)
                If sheetRow IsNot Nothing Then width = Math.Max(width, CInt(sheetRow.LastCellNum))
            Next
            _columns.RemoveRange(_fixedCols, _columns.Count - _fixedCols)
            For c As Integer = 1 To width
                _columns.Add(New ColumnSpec)
            Next
            BuildColumns()
            If sheet.PhysicalNumberOfRows > 0 Then
                RowCount = _fixedRows + sheet.LastRowNum + 1
                _setting = True
                Try
                    For r As Integer = 0 To sheet.LastRowNum
                        Dim sheetRow As IRow = sheet.GetRow(r)
                        If sheetRow Is Nothing Then Continue For
                        For c As Integer = 0 To width - 1
                            _view.Rows(_fixedRows + r - HeaderRows).Cells(_fixedCols + c - HeaderCols).Value = CellValue(sheetRow.GetCell(c))
                        Next
                    Next
                Finally
                    _setting = False
                End Try
            End If
            RaiseEvent GridChanged(Me, New GridChangedEventArgs)
        End Sub

        ''' <summary>Saves the grid as one sheet; .xlsx files as Office Open XML, others as .xls.</summary>
        Public Sub SaveExcel(ByVal fileName As String, ByVal sheetName As String, ByVal flags As FileFlags)
            Dim book As IWorkbook
            If String.Equals(Path.GetExtension(fileName), ".xlsx", StringComparison.OrdinalIgnoreCase) Then
                book = New XSSFWorkbook
            Else
                book = New HSSFWorkbook
            End If
            Dim sheet As ISheet = book.CreateSheet(WorkbookUtil.CreateSafeSheetName(If(String.IsNullOrEmpty(sheetName), "Sheet1", sheetName)))
            Dim dateStyle As ICellStyle = book.CreateCellStyle()
            dateStyle.DataFormat = book.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm:ss")
            Dim withFixed As Boolean = (flags And FileFlags.IncludeFixedCells) <> 0
            Dim visibleOnly As Boolean = (flags And FileFlags.VisibleOnly) <> 0
            Dim outRow As Integer = 0
            For r As Integer = If(withFixed, 0, _fixedRows) To RowCount - 1
                If visibleOnly AndAlso r >= HeaderRows AndAlso Not _view.Rows(r - HeaderRows).Visible Then Continue For
                Dim sheetRow As IRow = sheet.CreateRow(outRow)
                outRow += 1
                Dim outCol As Integer = 0
                For c As Integer = If(withFixed, 0, _fixedCols) To _columns.Count - 1
                    If visibleOnly AndAlso c >= HeaderCols AndAlso Not _view.Columns(c - HeaderCols).Visible Then Continue For
                    Dim value As Object = Item(r, c)
                    Dim cell As ICell = sheetRow.CreateCell(outCol)
                    outCol += 1
                    If value Is Nothing OrElse TypeOf value Is DBNull Then
                        Continue For
                    ElseIf TypeOf value Is Boolean Then
                        cell.SetCellValue(CBool(value))
                    ElseIf TypeOf value Is Date Then
                        cell.SetCellValue(CDate(value))
                        cell.CellStyle = dateStyle
                    ElseIf TypeOf value Is Byte OrElse TypeOf value Is Short OrElse TypeOf value Is Integer OrElse TypeOf value Is Long OrElse
                           TypeOf value Is Single OrElse TypeOf value Is Double OrElse TypeOf value Is Decimal Then
                        cell.SetCellValue(CDbl(value))
                    Else
                        cell.SetCellValue(CStr(value))
                    End If
                Next
            Next
            Using stream As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                book.Write(stream)
            End Using
        End Sub

        Private Shared Function CellValue(ByVal cell As ICell) As Object
            If cell Is Nothing Then Return Nothing
            Dim type As CellType = cell.CellType
            If type = CellType.Formula Then type = cell.CachedFormulaResultType
            Select Case type
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(cell) Then Return cell.DateCellValue
                    Return cell.NumericCellValue
                Case CellType.String
                    Return cell.StringCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue
                Case Else
                    Return Nothing
            End Select
        End Function

#End Region

#Region "View events"

        Private Sub View_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If Not _setting Then RaiseEvent GridChanged(Me, New GridChangedEventArgs)
        End Sub

        ' A ticked check box counts at once, not when the cell is left. Mono toggles one (click or
        ' Space) without marking the cell dirty, so the click and the key count here too.
        Private Sub View_CheckBoxToggled(ByVal sender As Object, ByVal e As EventArgs)
            Dim cell As DataGridViewCheckBoxCell = TryCast(_view.CurrentCell, DataGridViewCheckBoxCell)
            If cell IsNot Nothing AndAlso cell.EditingCellValueChanged Then _view.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        ' With AllowDelete, a row picked by its header is deleted with the Delete key.
        Private Sub View_RowsRemoved(ByVal sender As Object, ByVal e As DataGridViewRowsRemovedEventArgs)
            If Not _setting Then RaiseEvent GridChanged(Me, New GridChangedEventArgs)
        End Sub

        Private Sub View_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent AfterSelChange(Me, New RangeEventArgs)
        End Sub

        ' A value the column's type can't show is shown blank rather than in a message box.
        Private Sub View_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
            e.ThrowException = False
        End Sub

#End Region

    End Class

End Namespace
