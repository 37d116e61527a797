' Stand-in for FarPoint Spread (sheet model: cells, rows, columns, headers, styles): only the members this program calls.
Imports System.ComponentModel
Imports System.Linq
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread.Model
    Public Enum ReferenceStyle
        A1
        R1C1
    End Enum
End Namespace

Namespace FarPoint.Win.Spread
    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
    End Enum

    Public Enum CellVerticalAlignment
        General
        Top
        Center
        Bottom
    End Enum

    Public Enum ScrollBarPolicy
        AsNeeded
        Never
        Always
    End Enum

    Public Enum BorderCollapse
        Separate
        Collapse
    End Enum

    Public Enum ButtonDrawModes
        Always
        CurrentCell
    End Enum

    Public Enum HeaderAutoText
        Letters
        Numbers
        Blank
    End Enum

    Public Class CustomFocusIndicatorRenderer
        ''' <summary>
        ''' The image and thickness are discarded here, so nothing draws the focus indicator,
        ''' whereas the library's renderer uses them to paint the indicator around the active cell.
        ''' </summary>
        Public Sub New(image As Bitmap, thickness As Integer)
        End Sub
    End Class

    Public Class StyleInfo
        Public Property BackColor As Color
        Public Property Locked As Boolean
        Public Property NoteIndicatorColor As Color
        Public Property Parent As String
        Public Property Font As Font
    End Class

    ' Shared by cells, rows and columns. Locked/CanFocus left unset fall back to the column, then the sheet.
    Public MustInherit Class SpreadItem
        Friend Sheet As SheetView
        Friend Index As Integer
        Friend LockedValue, CanFocusValue As Boolean?
        Private _type As BaseCellType
        Public Property Font As Font
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment
        Public Property Border As Object
        Public Property Visible As Boolean = True

        Public Property CellType As BaseCellType
            Get
                Return _type
            End Get
            Set(v As BaseCellType)
                _type = v : Changed()
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Return EffLocked()
            End Get
            Set(v As Boolean)
                LockedValue = v : Changed()
            End Set
        End Property

        Public Property CanFocus As Boolean
            Get
                Return EffFocus()
            End Get
            Set(v As Boolean)
                CanFocusValue = v
            End Set
        End Property

        Friend Overridable Function EffLocked() As Boolean
            Return If(LockedValue, Sheet IsNot Nothing AndAlso Sheet.DefaultStyle.Locked)
        End Function

        Friend Overridable Function EffFocus() As Boolean
            Return If(CanFocusValue, True)
        End Function

        Protected Sub Changed()
            If Sheet IsNot Nothing Then Sheet.Changed()
        End Sub
    End Class

    Public Class Row : Inherits SpreadItem
        Public Property Height As Single
    End Class

    Public Class Column : Inherits SpreadItem
        Public Property Width As Single
        Public Property Label As String
        Public Property TabStop As Boolean = True
        Public Property Resizable As Boolean = True
    End Class

    ' One cell holds a Value and a Tag; Text is the Value shown (and parsed) through the effective cell type.
    Public Class Cell : Inherits SpreadItem
        Friend R As Integer
        Private _value As Object
        Public Property Tag As Object
        Public Property RowSpan As Integer = 1
        Public Property ColumnSpan As Integer = 1
        Public Property ParseFormatInfo As IFormatProvider
        Public Property ParseFormatString As String

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(v As Object)
                _value = v : Changed()
            End Set
        End Property

        Public Property Text As String
            Get
                Dim t = EffectiveType
                Return If(t Is Nothing, BaseCellType.Str(_value), t.Format(_value))
            End Get
            Set(s As String)
                Dim t = EffectiveType
                Value = If(t Is Nothing, s, t.Parse(If(s, "")))
            End Set
        End Property

        Friend ReadOnly Property EffectiveType As BaseCellType
            Get
                Return If(CellType, Sheet.Columns(Index).CellType)
            End Get
        End Property

        Friend Overrides Function EffLocked() As Boolean
            Return If(LockedValue, Sheet.Columns(Index).EffLocked())
        End Function

        Friend Overrides Function EffFocus() As Boolean
            Return If(CanFocusValue, Sheet.Columns(Index).EffFocus())
        End Function
    End Class

    ' Cells are created on first use and kept, so the same position always returns the same Cell.
    Public Class CellCollection
        Private ReadOnly sheet As SheetView
        Friend ReadOnly Map As New Dictionary(Of Long, Cell)

        Friend Sub New(s As SheetView)
            sheet = s
        End Sub

        Public Function [Get](row As Integer, column As Integer) As Cell
            sheet.Changed()
            Return Peek(row, column)
        End Function

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Return [Get](row, column)
            End Get
        End Property

        Friend Function Peek(r As Integer, c As Integer) As Cell
            Dim x As Cell = Nothing
            If Not Map.TryGetValue(Key(r, c), x) Then
                x = New Cell With {.Sheet = sheet, .R = r, .Index = c}
                Map(Key(r, c)) = x
            End If
            Return x
        End Function

        Friend Shared Function Key(r As Integer, c As Integer) As Long
            Return CLng(r) * 100000 + c
        End Function

        Friend Sub Trim(rows As Integer, cols As Integer)
            For Each k In Map.Keys.ToList()
                If Map(k).R >= rows OrElse Map(k).Index >= cols Then Map.Remove(k)
            Next
        End Sub
    End Class

    Public Class SpreadItems(Of T As {SpreadItem, New})
        Private ReadOnly sheet As SheetView, isRows As Boolean
        Private ReadOnly map As New Dictionary(Of Integer, T)
        Public ReadOnly Property [Default] As New T

        Friend Sub New(s As SheetView, rows As Boolean)
            sheet = s : isRows = rows
        End Sub

        Public Function [Get](index As Integer) As T
            Dim x As T = Nothing
            If Not map.TryGetValue(index, x) Then
                x = New T With {.Sheet = sheet, .Index = index}
                map(index) = x
            End If
            Return x
        End Function

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return [Get](index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return If(isRows, sheet.RowCount, sheet.ColumnCount)
            End Get
        End Property

        Friend Sub Trim(n As Integer)
            For Each k In map.Keys.Where(Function(i) i >= n).ToList()
                map.Remove(k)
            Next
        End Sub
    End Class

    Public Class SheetHeader
        Public Property AutoText As HeaderAutoText
        Public Property Visible As Boolean = True
        Public ReadOnly Property DefaultStyle As New StyleInfo
        Public ReadOnly Property Cells As CellCollection
        Public ReadOnly Property Rows As SpreadItems(Of Row)
        Public ReadOnly Property Columns As SpreadItems(Of Column)

        Friend Sub New(s As SheetView)
            Cells = New CellCollection(s)
            Rows = New SpreadItems(Of Row)(s, True)
            Columns = New SpreadItems(Of Column)(s, False)
        End Sub
    End Class

    Public Class SheetView
        Implements ISupportInitialize
        Friend Owner As FpSpread
        Friend Auto As Boolean
        Private nRows, nCols As Integer
        Public Property SheetName As String
        Public Property ReferenceStyle As Model.ReferenceStyle
        Public Property LockBackColor As Color
        Public Property ActiveRowIndex As Integer
        Public Property ActiveColumnIndex As Integer
        Public ReadOnly Property DefaultStyle As New StyleInfo
        Public ReadOnly Property SheetCornerStyle As New StyleInfo
        Public ReadOnly Property Cells As CellCollection
        Public ReadOnly Property Rows As SpreadItems(Of Row)
        Public ReadOnly Property Columns As SpreadItems(Of Column)
        Public ReadOnly Property ColumnHeader As SheetHeader
        Public ReadOnly Property RowHeader As SheetHeader

        Public Sub New()
            Cells = New CellCollection(Me)
            Rows = New SpreadItems(Of Row)(Me, True)
            Columns = New SpreadItems(Of Column)(Me, False)
            ColumnHeader = New SheetHeader(Me)
            RowHeader = New SheetHeader(Me)
        End Sub

        ''' <summary>
        ''' Reset does nothing in this stub, whereas FarPoint Spread's SheetView.Reset restores the
        ''' sheet to its default settings.
        ''' </summary>
        Public Sub Reset()
        End Sub

        ' Shrinking drops the cells, rows and columns beyond the new size; the rest are kept.
        Public Property RowCount As Integer
            Get
                Return nRows
            End Get
            Set(v As Integer)
                nRows = Math.Max(0, v) : Cells.Trim(nRows, nCols) : Rows.Trim(nRows) : Changed()
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return nCols
            End Get
            Set(v As Integer)
                nCols = Math.Max(0, v) : Cells.Trim(nRows, nCols) : Columns.Trim(nCols) : Changed()
            End Set
        End Property

        Public Sub SetActiveCell(row As Integer, column As Integer)
            If Owner IsNot Nothing Then Owner.EndEdit(True)
            ActiveRowIndex = row : ActiveColumnIndex = column
            If Owner IsNot Nothing Then Owner.EnsureVisible()
            Changed()
        End Sub

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class EditorNotifyEventArgs : Inherits EventArgs
        Public ReadOnly Property View As Object
        Public ReadOnly Property EditingControl As Control
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(view As Object, editingControl As Control, row As Integer, column As Integer)
            Me.View = view : Me.EditingControl = editingControl : Me.Row = row : Me.Column = column
        End Sub
    End Class

    Public Class ChangeEventArgs : Inherits EventArgs
        Public ReadOnly Property View As Object
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(view As Object, row As Integer, column As Integer)
            Me.View = view : Me.Row = row : Me.Column = column
        End Sub
    End Class

    Public Class CellClickEventArgs : Inherits EventArgs
        Public ReadOnly Property View As Object
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property Button As MouseButtons

        Public Sub New(view As Object, row As Integer, column As Integer, button As MouseButtons)
            Me.View = view : Me.Row = row : Me.Column = column : Me.Button = button
        End Sub
    End Class

    Public Class AdvanceEventArgs : Inherits EventArgs
        Public ReadOnly Property View As Object
        Public ReadOnly Property AdvanceNext As Boolean
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(view As Object, advanceNext As Boolean, row As Integer, column As Integer)
            Me.View = view : Me.AdvanceNext = advanceNext : Me.Row = row : Me.Column = column
        End Sub
    End Class
End Namespace
