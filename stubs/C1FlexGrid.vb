' Stand-in for the ComponentOne FlexGrid control (C1FlexGrid / C1FlexGridClassic), which no registry
' here serves: a small grid on a DataGridView with the members the program calls. Every grid row,
' the fixed header rows too, is an ordinary DataGridView row; fixed rows only get their own colour.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid.Classic

Namespace C1.Win.C1FlexGrid

    Public Enum VisualStyle
        Custom
        System
        Office2007Blue
        Office2007Black
        Office2010Blue
        Office2010Black
    End Enum

    ''' <summary>
    ''' Carries no data in this stub; the real RangeEventArgs gives the old and new cell ranges.
    ''' </summary>
    Public Class RangeEventArgs
        Inherits EventArgs
    End Class

    Public Class C1FlexGrid
        Inherits UserControl
        Implements ISupportInitialize

        Private WithEvents dg As New DataGridView
        Private mFixed As Integer = 1, mLast As Integer = -1, mExtend As Boolean, mInfo As String = ""
        Private mMode As SelModeSettings = SelModeSettings.flexSelectionByRow
        Private mEdit As EditableSettings = EditableSettings.flexEDNone
        Private mFix As New DataGridViewCellStyle, mSelSt As New DataGridViewCellStyle, mNorm As New DataGridViewCellStyle
        Private mSel As New HashSet(Of DataGridViewRow)

        Public Event AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs)

        ''' <summary>
        ''' FixedCols, the outline and tree members, StyleInfo and VisualStyle are only stored here
        ''' and change nothing on screen. In the real grid FixedCols, for one, makes the leading
        ''' columns fixed.
        ''' </summary>
        Public Property FixedCols As Integer
        Public Property GridColorFixed As Color
        Public Property NodeClosedPicture As Image
        Public Property NodeOpenPicture As Image
        Public Property OutlineCol As Integer
        Public Property TreeColor As Color
        Public Property StyleInfo As String
        Public Property VisualStyle As Global.C1.Win.C1FlexGrid.VisualStyle

        Public Sub New()
            With dg
                .Dock = DockStyle.Fill
                .RowHeadersVisible = False
                .ColumnHeadersVisible = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .MultiSelect = False
                .ReadOnly = True
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
            mFix.SelectionForeColor = SystemColors.ControlText
            BackColorFixed = SystemColors.Control
            BackColorSel = SystemColors.Highlight
            ForeColorSel = SystemColors.HighlightText
            Controls.Add(dg)
            Cols = 10
            Rows = 1
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Shadows Function Focus() As Boolean
            Return dg.Focus()
        End Function

        Public Property Rows() As Integer
            Get
                Return dg.Rows.Count
            End Get
            Set(ByVal value As Integer)
                If value < mFixed Then mFixed = value
                While dg.Rows.Count > value
                    dg.Rows.RemoveAt(dg.Rows.Count - 1)
                End While
                If value > dg.Rows.Count Then dg.Rows.Add(value - dg.Rows.Count)
                Restyle()
                RowMoved()
            End Set
        End Property

        Public Property Cols() As Integer
            Get
                Return dg.ColumnCount
            End Get
            Set(ByVal value As Integer)
                dg.ColumnCount = value
                For Each c As DataGridViewColumn In dg.Columns
                    c.SortMode = DataGridViewColumnSortMode.NotSortable
                    c.MinimumWidth = 2
                Next
                ApplyExtend()
            End Set
        End Property

        Public Property FixedRows() As Integer
            Get
                Return mFixed
            End Get
            Set(ByVal value As Integer)
                mFixed = value
                If Rows < value Then Rows = value Else Restyle()
            End Set
        End Property

        ' Current row, -1 when there is none. Setting it moves the current cell to that row.
        Public Property Row() As Integer
            Get
                If dg.CurrentCell Is Nothing Then Return -1
                Return dg.CurrentCell.RowIndex
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= Rows Then
                    dg.CurrentCell = Nothing
                Else
                    For Each c As DataGridViewColumn In dg.Columns
                        If c.Visible Then dg.CurrentCell = dg(c.Index, value) : Exit For
                    Next
                End If
                RowMoved()
            End Set
        End Property

        ''' <summary>
        ''' Raised here only when the row changes; the real grid also raises AfterRowColChange when
        ''' only the column changes.
        ''' </summary>
        Private Sub RowMoved() Handles dg.CurrentCellChanged
            If Row = mLast Then Exit Sub
            mLast = Row
            RaiseEvent AfterRowColChange(Me, New RangeEventArgs)
        End Sub

        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                ' Always a String in this stub, with "" for an empty cell; the real grid returns
                ' the stored value itself.
                Return "" & dg(col, row).Value
            End Get
            Set(ByVal value As Object)
                dg(col, row).Value = value
            End Set
        End Property

        ' The tab-separated text fills the columns of a new last row; extra parts are dropped.
        Public Sub AddItem(ByVal item As Object)
            Dim lv() As String = Split("" & item, vbTab)
            Dim r As Integer = dg.Rows.Add()
            For i As Integer = 0 To Math.Min(lv.Length, Cols) - 1
                dg(i, r).Value = lv(i)
            Next
        End Sub

        Public Sub RemoveItem(ByVal row As Integer)
            dg.Rows.RemoveAt(row)
            If row < mFixed Then Restyle()
            RowMoved()
        End Sub

        Public Property RowData(ByVal row As Integer) As Object
            Get
                Return dg.Rows(row).Tag
            End Get
            Set(ByVal value As Object)
                dg.Rows(row).Tag = value
            End Set
        End Property

        Public Property ColWidth(ByVal col As Integer) As Integer
            Get
                Return dg.Columns(col).Width
            End Get
            Set(ByVal value As Integer)
                dg.Columns(col).Width = Math.Max(value, 2)
            End Set
        End Property

        Public Property ColHidden(ByVal col As Integer) As Boolean
            Get
                Return Not dg.Columns(col).Visible
            End Get
            Set(ByVal value As Boolean)
                dg.Columns(col).Visible = Not value
                ApplyExtend()
            End Set
        End Property

        Public Property ColAlignment(ByVal col As Integer) As AlignmentSettings
            Get
                If dg.Columns(col).Tag Is Nothing Then Return AlignmentSettings.flexAlignGeneral
                Return dg.Columns(col).Tag
            End Get
            Set(ByVal value As AlignmentSettings)
                Dim a As Integer = value
                ' flexAlignGeneral becomes left-middle for every cell here, while the real grid's
                ' general alignment puts numbers on the right.
                If a > 8 Then a = 1
                ' (a \ 3) is left/centre/right and (a Mod 3) top/middle/bottom, as the flag bits go.
                dg.Columns(col).DefaultCellStyle.Alignment = 1 << (a \ 3 + 4 * (a Mod 3))
                dg.Columns(col).Tag = value
            End Set
        End Property

        Public Property ExtendLastCol() As Boolean
            Get
                Return mExtend
            End Get
            Set(ByVal value As Boolean)
                mExtend = value
                ApplyExtend()
            End Set
        End Property

        Private Sub ApplyExtend()
            Dim lc As DataGridViewColumn = Nothing
            For Each c As DataGridViewColumn In dg.Columns
                c.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                If c.Visible Then lc = c
            Next
            If mExtend AndAlso lc IsNot Nothing Then lc.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End Sub

        Public Property SelectionMode() As SelModeSettings
            Get
                Return mMode
            End Get
            Set(ByVal value As SelModeSettings)
                mMode = value
                ' flexSelectionByColumn selects single cells in this stub, where the real grid
                ' selects whole columns.
                If value = SelModeSettings.flexSelectionFree OrElse value = SelModeSettings.flexSelectionByColumn Then
                    dg.SelectionMode = DataGridViewSelectionMode.CellSelect
                Else
                    dg.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                End If
                ApplySel()
            End Set
        End Property

        ' In list-box mode the grid keeps its own set of selected rows, shown in the selection colours.
        Public Property IsSelected(ByVal row As Integer) As Boolean
            Get
                If mMode <> SelModeSettings.flexSelectionListBox Then Return dg.Rows(row).Selected
                Return mSel.Contains(dg.Rows(row))
            End Get
            Set(ByVal value As Boolean)
                Dim r As DataGridViewRow = dg.Rows(row)
                If mMode <> SelModeSettings.flexSelectionListBox Then r.Selected = value : Exit Property
                If value Then mSel.Add(r) Else mSel.Remove(r)
                If row >= mFixed Then r.DefaultCellStyle = If(value, mSelSt, mNorm)
            End Set
        End Property

        Private Sub dg_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dg.CellMouseClick
            If mMode = SelModeSettings.flexSelectionListBox AndAlso e.RowIndex >= mFixed Then IsSelected(e.RowIndex) = Not IsSelected(e.RowIndex)
        End Sub

        Private Sub Restyle()
            For i As Integer = 0 To dg.Rows.Count - 1
                Dim r As DataGridViewRow = dg.Rows(i)
                r.DefaultCellStyle = If(i < mFixed, mFix, If(mSel.Contains(r), mSelSt, mNorm))
            Next
        End Sub

        ' The grid's own selection highlight is hidden in list-box mode.
        Private Sub ApplySel()
            Dim lb As Boolean = (mMode = SelModeSettings.flexSelectionListBox)
            dg.DefaultCellStyle.SelectionBackColor = If(lb, dg.DefaultCellStyle.BackColor, mSelSt.BackColor)
            dg.DefaultCellStyle.SelectionForeColor = If(lb, dg.DefaultCellStyle.ForeColor, mSelSt.ForeColor)
            dg.Invalidate()
        End Sub

        Public Property Editable() As EditableSettings
            Get
                Return mEdit
            End Get
            Set(ByVal value As EditableSettings)
                mEdit = value
                ' flexEDKbd and flexEDKbdMouse both simply make every cell editable here; in the
                ' real grid flexEDKbd starts editing from the keyboard only.
                dg.ReadOnly = (value = EditableSettings.flexEDNone)
            End Set
        End Property

        Public Property FontSize() As Single
            Get
                Return Font.Size
            End Get
            Set(ByVal value As Single)
                Font = New Font(Font.FontFamily, value, Font.Style)
            End Set
        End Property

        ' Only the first number, the column count, is used.
        Public Property ColumnInfo() As String
            Get
                Return mInfo
            End Get
            Set(ByVal value As String)
                mInfo = value
                Cols = CInt(Val(Split(value, ",")(0)))
            End Set
        End Property

        Public Property RowHeightMin() As Integer
            Get
                Return dg.RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                If value <= 0 Then Exit Property
                ' Sets every row to exactly this height, where the real grid treats the value as a
                ' minimum; zero or less is ignored.
                dg.RowTemplate.Height = value
                For Each r As DataGridViewRow In dg.Rows
                    r.Height = value
                Next
            End Set
        End Property

        Public Property BackColorBkg() As Color
            Get
                Return dg.BackgroundColor
            End Get
            Set(ByVal value As Color)
                dg.BackgroundColor = value
            End Set
        End Property

        Public Property BackColorFixed() As Color
            Get
                Return mFix.BackColor
            End Get
            Set(ByVal value As Color)
                mFix.BackColor = value
                mFix.SelectionBackColor = value
                dg.Invalidate()
            End Set
        End Property

        Public Property BackColorSel() As Color
            Get
                Return mSelSt.BackColor
            End Get
            Set(ByVal value As Color)
                mSelSt.BackColor = value
                mSelSt.SelectionBackColor = value
                ApplySel()
            End Set
        End Property

        Public Property ForeColorSel() As Color
            Get
                Return mSelSt.ForeColor
            End Get
            Set(ByVal value As Color)
                mSelSt.ForeColor = value
                mSelSt.SelectionForeColor = value
                ApplySel()
            End Set
        End Property

        Public Property ScrollBars() As ScrollBars
            Get
                Return dg.ScrollBars
            End Get
            Set(ByVal value As ScrollBars)
                dg.ScrollBars = value
            End Set
        End Property
    End Class
End Namespace

Namespace C1.Win.C1FlexGrid.Classic

    Public Enum SelModeSettings
        flexSelectionFree
        flexSelectionByRow
        flexSelectionByColumn
        flexSelectionListBox
    End Enum

    Public Enum AlignmentSettings
        flexAlignLeftTop
        flexAlignLeftCenter
        flexAlignLeftBottom
        flexAlignCenterTop
        flexAlignCenterCenter
        flexAlignCenterBottom
        flexAlignRightTop
        flexAlignRightCenter
        flexAlignRightBottom
        flexAlignGeneral
    End Enum

    Public Enum EditableSettings
        flexEDNone
        flexEDKbd
        flexEDKbdMouse
    End Enum

    Public Class C1FlexGridClassic
        Inherits Global.C1.Win.C1FlexGrid.C1FlexGrid
    End Class
End Namespace
