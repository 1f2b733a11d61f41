' Stand-in for the DevExpress WinForms controls (XtraGrid / XtraEditors), which are not served here,
' built on plain Windows Forms. This file: the grid. GridControl hosts a DataGridView bound to a
' DataView that its GridView builds from the DataSource table, filtered by the columns' FilterInfo
' and sorted by SortInfo.

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid

    Public Class GridNavigator
        Public Property Name As String = ""
    End Class

    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Private _dataSource As Object
        Private _mainView As BaseView
        Private _initializing As Boolean

        Friend ReadOnly Grid As New DataGridView With {
            .Dock = DockStyle.Fill,
            .AutoGenerateColumns = False,
            .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False,
            .AllowUserToResizeRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False,
            .RowHeadersWidth = 24,
            .BackgroundColor = SystemColors.Window,
            .BorderStyle = BorderStyle.FixedSingle}

        Public Sub New()
            Controls.Add(Grid)
            AddHandler Grid.CurrentCellDirtyStateChanged, AddressOf CommitCheckBox
            AddHandler Grid.CellContentClick, AddressOf CommitCheckBox
        End Sub

        Public ReadOnly Property EmbeddedNavigator As New GridNavigator
        Public ReadOnly Property ViewCollection As New List(Of BaseView)

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                RefreshView()
            End Set
        End Property

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                _mainView = value
                If value IsNot Nothing Then value.GridControl = Me
                RefreshView()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            RefreshView()
        End Sub

        Friend Sub RefreshView()
            If Not _initializing AndAlso _mainView IsNot Nothing Then _mainView.Populate()
        End Sub

        ' A tick in a check box goes into the DataTable at once. Mono never marks the cell dirty,
        ' so the content click commits too.
        Private Sub CommitCheckBox(sender As Object, e As EventArgs)
            If TypeOf Grid.CurrentCell Is DataGridViewCheckBoxCell Then
                Grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                If Grid.DataSource IsNot Nothing Then BindingContext(Grid.DataSource).EndCurrentEdit()
            End If
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views

    Public Class ViewAppearances
        Public ReadOnly Property FocusedRow As New AppearanceObject
        Public ReadOnly Property HideSelectionRow As New AppearanceObject
    End Class

    ''' <summary>
    ''' Nothing reads these flags except ColumnAutoWidth in Populate, so no auto-filter row, footer
    ''' or group panel is ever shown, unlike XtraGrid, where ShowGroupPanel is on by default and
    ''' draws the group-by box above the grid.
    ''' </summary>
    Public Class ViewOptionsView
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowFooter As Boolean
        Public Property ShowGroupPanel As Boolean = True
        Public Property ColumnAutoWidth As Boolean = True
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public MustInherit Class BaseView
        Implements ISupportInitialize

        Public Property Name As String = ""
        Public Property GridControl As GridControl

        ' Rebuilds what the grid shows from the GridControl's DataSource.
        Friend MustOverride Sub Populate()

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Class GridView
        Inherits BaseView

        Private _rows As DataView

        Public Sub New()
            Columns = New GridColumnCollection(Me)
        End Sub

        Public ReadOnly Property Columns As GridColumnCollection
        ''' <summary>
        ''' A plain list, so adding or removing entries re-sorts nothing until the next Populate.
        ''' That runs when DataSource or MainView is set or the GridControl's EndInit runs, whereas
        ''' XtraGrid re-sorts the view as soon as its SortInfo changes.
        ''' </summary>
        Public ReadOnly Property SortInfo As New List(Of GridColumnSortInfo)
        Public ReadOnly Property OptionsView As New ViewOptionsView
        Public ReadOnly Property Appearance As New ViewAppearances
        Public Property BorderStyle As BorderStyles = BorderStyles.Default

        ' The rows left after the filter; handles 0 to DataRowCount - 1 are these rows as shown.
        Public ReadOnly Property DataRowCount As Integer
            Get
                Return If(_rows Is Nothing, 0, _rows.Count)
            End Get
        End Property

        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            _rows(rowHandle).Row(fieldName) = If(value, DBNull.Value)
        End Sub

        ' "Checked"/"Unchecked" for a Boolean cell, else the value through the column's DisplayFormat.
        Public Function GetRowCellDisplayText(rowHandle As Integer, fieldName As String) As String
            Dim value As Object = _rows(rowHandle)(fieldName)
            If _rows.Table.Columns(fieldName).DataType Is GetType(Boolean) Then
                Return If(TypeOf value Is Boolean AndAlso CBool(value), "Checked", "Unchecked")
            End If
            Dim column As GridColumn = Columns(fieldName)
            If column IsNot Nothing Then Return column.DisplayFormat.GetDisplayText(value)
            Return New FormatInfo().GetDisplayText(value)
        End Function

        ' The columns' filter strings joined with AND, as DataView.RowFilter text.
        Private Function FilterText() As String
            Dim parts As New List(Of String)
            For Each column As GridColumn In Columns
                If column.FilterInfo IsNot Nothing AndAlso column.FilterInfo.FilterString <> "" Then
                    parts.Add("(" & column.FilterInfo.FilterString & ")")
                End If
            Next
            Return String.Join(" AND ", parts)
        End Function

        Private Function SortText() As String
            Dim parts As New List(Of String)
            For Each info As GridColumnSortInfo In SortInfo
                If info.SortOrder <> DevExpress.Data.ColumnSortOrder.None Then
                    parts.Add("[" & info.Column.FieldName & "]" & If(info.SortOrder = DevExpress.Data.ColumnSortOrder.Descending, " DESC", " ASC"))
                End If
            Next
            Return String.Join(", ", parts)
        End Function

        Friend Sub ApplyFilter()
            If _rows IsNot Nothing Then _rows.RowFilter = FilterText()
        End Sub

        Friend Overrides Sub Populate()
            If GridControl Is Nothing Then Return
            Dim grid As DataGridView = GridControl.Grid
            ' Only a DataTable gives rows. Any other DataSource, such as a list or a DataView,
            ' leaves the columns built but the grid empty, unlike XtraGrid, which binds lists and
            ' views too.
            Dim table As DataTable = TryCast(GridControl.DataSource, DataTable)
            grid.DataSource = Nothing
            grid.Columns.Clear()
            _rows = Nothing
            If Appearance.FocusedRow.Options.UseBackColor Then grid.DefaultCellStyle.SelectionBackColor = Appearance.FocusedRow.BackColor
            If Appearance.FocusedRow.Options.UseForeColor Then grid.DefaultCellStyle.SelectionForeColor = Appearance.FocusedRow.ForeColor
            grid.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)

            Dim shown As New List(Of GridColumn)
            For Each column As GridColumn In Columns
                If column.Visible Then shown.Add(column)
            Next
            shown.Sort(Function(a, b) a.VisibleIndex.CompareTo(b.VisibleIndex))
            For Each column As GridColumn In shown
                grid.Columns.Add(column.CreateGridColumn(table))
            Next

            If table Is Nothing Then Return
            _rows = New DataView(table) With {.RowFilter = FilterText(), .Sort = SortText()}
            grid.DataSource = _rows
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Enum ColumnFilterType
        None
        Value
        Custom
    End Enum

    Public Enum AutoFilterCondition
        [Default]
        [Equals]
    End Enum

    Public Class ColumnFilterInfo
        Public Sub New(type As ColumnFilterType, value As Object, filterString As String, displayText As String)
            Me.Type = type
            Me.Value = value
            Me.FilterString = filterString
            Me.DisplayText = displayText
        End Sub

        Public ReadOnly Property Type As ColumnFilterType
        Public ReadOnly Property Value As Object
        Public ReadOnly Property FilterString As String
        Public ReadOnly Property DisplayText As String
    End Class

    Public Class GridColumnSortInfo
        Public Sub New(column As GridColumn, sortOrder As DevExpress.Data.ColumnSortOrder)
            Me.Column = column
            Me.SortOrder = sortOrder
        End Sub

        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property SortOrder As DevExpress.Data.ColumnSortOrder
    End Class

    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowFocus As Boolean = True
        Public Property AllowGroup As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowSort As DefaultBoolean = DefaultBoolean.Default
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class OptionsColumnFilter
        Public Property AutoFilterCondition As AutoFilterCondition = AutoFilterCondition.Default
    End Class

    Public Class GridColumn
        Private _filterInfo As ColumnFilterInfo

        Public Property FieldName As String = ""
        Public Property Caption As String = ""
        Public Property Name As String = ""
        ''' <summary>
        ''' Visible and VisibleIndex are kept apart here: a column is shown only when Visible is
        ''' True, and VisibleIndex then only orders it. In XtraGrid, setting VisibleIndex to 0 or
        ''' more also makes the column visible.
        ''' </summary>
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer = 75
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter
        Public ReadOnly Property AppearanceCell As New AppearanceObject
        Public ReadOnly Property AppearanceHeader As New AppearanceObject

        ' The view this column belongs to, set when it is added to GridView.Columns.
        Friend Property View As Views.Grid.GridView

        ' Setting a filter filters the view's rows at once.
        Public Property FilterInfo As ColumnFilterInfo
            Get
                Return _filterInfo
            End Get
            Set(value As ColumnFilterInfo)
                _filterInfo = value
                If View IsNot Nothing Then View.ApplyFilter()
            End Set
        End Property

        ' The DataGridView column showing this column: a check box for a Boolean field.
        Friend Function CreateGridColumn(table As DataTable) As DataGridViewColumn
            Dim isBoolean As Boolean = table IsNot Nothing AndAlso table.Columns.Contains(FieldName) AndAlso
                table.Columns(FieldName).DataType Is GetType(Boolean)
            Dim result As DataGridViewColumn = If(isBoolean, New DataGridViewCheckBoxColumn(), CType(New DataGridViewTextBoxColumn(), DataGridViewColumn))
            result.Name = Name
            result.DataPropertyName = FieldName
            result.HeaderText = Caption
            result.Width = Width
            result.FillWeight = Math.Max(Width, 1)
            result.ReadOnly = OptionsColumn.ReadOnly OrElse Not OptionsColumn.AllowEdit
            result.SortMode = If(isBoolean OrElse OptionsColumn.AllowSort = DefaultBoolean.False, DataGridViewColumnSortMode.NotSortable, DataGridViewColumnSortMode.Automatic)
            If DisplayFormat.FormatType <> FormatType.None Then result.DefaultCellStyle.Format = DisplayFormat.FormatString
            result.DefaultCellStyle.Alignment = AppearanceCell.CellAlignment()
            result.HeaderCell.Style.Alignment = AppearanceHeader.CellAlignment()
            If AppearanceHeader.Options.UseFont Then result.HeaderCell.Style.Font = AppearanceHeader.Font
            Return result
        End Function
    End Class

    Public Class GridColumnCollection
        Inherits Collection(Of GridColumn)

        Private ReadOnly _view As Views.Grid.GridView

        Friend Sub New(view As Views.Grid.GridView)
            _view = view
        End Sub

        ' The column showing the given field, or Nothing.
        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                For Each column As GridColumn In Me
                    If String.Equals(column.FieldName, fieldName, StringComparison.OrdinalIgnoreCase) Then Return column
                Next
                Return Nothing
            End Get
        End Property

        Public Sub AddRange(columns As GridColumn())
            For Each column As GridColumn In columns
                Add(column)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            item.View = _view
            MyBase.InsertItem(index, item)
        End Sub
    End Class

End Namespace
