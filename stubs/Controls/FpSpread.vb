' Stand-in for FarPoint Spread (the FpSpread grid control): only the members this program calls.
Imports System.ComponentModel
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread
    Public Class SheetViewCollection
        Inherits System.Collections.ObjectModel.Collection(Of SheetView)
        Private ReadOnly owner As FpSpread

        Friend Sub New(o As FpSpread)
            owner = o
        End Sub

        Public Sub AddRange(sheets As SheetView())
            For Each s In sheets
                Add(s)
            Next
        End Sub

        ' A sheet made on demand by ActiveSheet gives way to the first sheet really added.
        Protected Overrides Sub InsertItem(index As Integer, item As SheetView)
            If Count = 1 AndAlso Me(0).Auto Then RemoveItem(0) : index = 0
            item.Owner = owner
            MyBase.InsertItem(index, item)
            owner.Invalidate()
        End Sub
    End Class

    ' A painted grid of the first sheet, edited through a TextBox or ComboBox laid over the active cell.
    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        Public Event ButtonClicked As EventHandler(Of EditorNotifyEventArgs)
        Public Event ComboSelChange As EventHandler(Of EditorNotifyEventArgs)
        Public Event ComboCloseUp As EventHandler(Of EditorNotifyEventArgs)
        Public Event Change As EventHandler(Of ChangeEventArgs)
        Public Event Advance As EventHandler(Of AdvanceEventArgs)
        Public Event CellClick As EventHandler(Of CellClickEventArgs)

        Public ReadOnly Property Sheets As SheetViewCollection
        Public Property RetainSelectionBlock As Boolean
        Public Property EnterMovesAcross As Boolean
        ''' <summary>
        ''' AllowRowMove and EditModeReplace are stored but never read in this stub. Rows cannot be
        ''' dragged, and editing works the same whatever they hold. In Spread they turn on row
        ''' dragging and make a started edit replace the cell's text.
        ''' </summary>
        Public Property AllowRowMove As Boolean
        Public Property EditModeReplace As Boolean
        Public Property BorderStyle As BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        ''' <summary>
        ''' BorderCollapse, ButtonDrawMode and FocusRenderer are only stored here; nothing reads
        ''' them, so setting them changes no drawing, unlike Spread.
        ''' </summary>
        Public Property BorderCollapse As BorderCollapse
        Public Property ButtonDrawMode As ButtonDrawModes
        Public Property FocusRenderer As Object
        ''' <summary>
        ''' HorizontalScrollBarPolicy is never read, and this stub has only a vertical scroll bar,
        ''' so columns past the right edge cannot be scrolled into view, unlike Spread.
        ''' </summary>
        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
        Public Property VerticalScrollBarPolicy As ScrollBarPolicy

        Private ReadOnly tb As New EditBox, cb As New EditCombo, vs As New VScrollBar
        Private editing, loading, listOpen As Boolean, edR, edC, topRow As Integer, pick As Integer = -1
        Private xs(), ws(), ys(), hs() As Integer
        Private ReadOnly cover As New Dictionary(Of Long, Point)

        Private Class EditBox : Inherits TextBox
            Protected Overrides Function IsInputKey(k As Keys) As Boolean
                Return NavKey(k) OrElse MyBase.IsInputKey(k)
            End Function
        End Class

        Private Class EditCombo : Inherits ComboBox
            Protected Overrides Function IsInputKey(k As Keys) As Boolean
                Return NavKey(k) OrElse MyBase.IsInputKey(k)
            End Function
        End Class

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.Selectable, True)
            Sheets = New SheetViewCollection(Me)
            tb.BorderStyle = System.Windows.Forms.BorderStyle.None
            vs.Dock = DockStyle.Right
            For Each c As Control In New Control() {tb, cb, vs}
                c.Visible = False
                Controls.Add(c)
            Next
            For Each c As Control In New Control() {tb, cb}
                AddHandler c.KeyDown, AddressOf EdKeyDown
                AddHandler c.KeyPress, Sub(s, e) OnKeyPress(e)
                AddHandler c.KeyUp, Sub(s, e) OnKeyUp(e)
            Next
            AddHandler cb.SelectedIndexChanged, AddressOf ComboChanged
            AddHandler cb.DropDownClosed, AddressOf ComboClosed
            AddHandler cb.DropDown, Sub() listOpen = True
            AddHandler vs.ValueChanged, Sub() Scrolled()
        End Sub

        Private Sub Scrolled()
            topRow = vs.Value : Invalidate()
        End Sub

        ''' <summary>
        ''' This stub always returns the first sheet, whereas Spread's ActiveSheet follows
        ''' ActiveSheetIndex.
        ''' </summary>
        Public ReadOnly Property ActiveSheet As SheetView
            Get
                If Sheets.Count = 0 Then Sheets.Add(New SheetView With {.Auto = True})
                Return Sheets(0)
            End Get
        End Property

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, so nothing is held back between them,
        ''' while Spread uses them to defer layout until initialisation ends.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Shared Function NavKey(k As Keys) As Boolean
            Select Case k And Keys.KeyCode
                Case Keys.Tab, Keys.Enter, Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Escape
                    Return True
            End Select
            Return False
        End Function

        Protected Overrides Function IsInputKey(k As Keys) As Boolean
            Return NavKey(k) OrElse MyBase.IsInputKey(k)
        End Function

        ' ---- layout ----
        Private ReadOnly Property Edge As Integer
            Get
                Return If(BorderStyle = System.Windows.Forms.BorderStyle.None, 0, 1)
            End Get
        End Property

        Private Shared Function Px(v As Single, d As Single, fallback As Integer) As Integer
            Return CInt(If(v > 0, v, If(d > 0, d, fallback)))
        End Function

        ' Fills the left/width and top/height of every column and row (0 when hidden or scrolled away) and the span cover map.
        Private Sub Measure()
            Dim sh = ActiveSheet, x = Edge, y = Edge
            If sh.RowHeader.Visible Then x += Px(sh.RowHeader.Columns(0).Width, 0, 30)
            If sh.ColumnHeader.Visible Then y += Px(sh.ColumnHeader.Rows(0).Height, 0, 20)
            ReDim xs(sh.ColumnCount - 1), ws(sh.ColumnCount - 1), ys(sh.RowCount - 1), hs(sh.RowCount - 1)
            For c = 0 To sh.ColumnCount - 1
                xs(c) = x
                ws(c) = If(sh.Columns(c).Visible, Px(sh.Columns(c).Width, sh.Columns.Default.Width, 60), 0)
                x += ws(c)
            Next
            For r = 0 To sh.RowCount - 1
                ys(r) = y
                hs(r) = If(sh.Rows(r).Visible AndAlso r >= topRow, Px(sh.Rows(r).Height, sh.Rows.Default.Height, 20), 0)
                y += hs(r)
            Next
            cover.Clear()
            For Each cl In sh.Cells.Map.Values
                For r = cl.R To Math.Min(cl.R + cl.RowSpan, sh.RowCount) - 1
                    For c = cl.Index To Math.Min(cl.Index + cl.ColumnSpan, sh.ColumnCount) - 1
                        If r <> cl.R OrElse c <> cl.Index Then cover(CellCollection.Key(r, c)) = New Point(cl.Index, cl.R)
                    Next
                Next
            Next
        End Sub

        Private Function CellRect(r As Integer, c As Integer) As Rectangle
            Dim cl = ActiveSheet.Cells.Peek(r, c)
            Dim r2 = Math.Min(r + cl.RowSpan, hs.Length) - 1, c2 = Math.Min(c + cl.ColumnSpan, ws.Length) - 1
            Return New Rectangle(xs(c), ys(r), xs(c2) + ws(c2) - xs(c), ys(r2) + hs(r2) - ys(r))
        End Function

        Private Function HitTest(p As Point, ByRef r As Integer, ByRef c As Integer) As Boolean
            Measure()
            For r = 0 To hs.Length - 1
                If hs(r) > 0 AndAlso p.Y >= ys(r) AndAlso p.Y < ys(r) + hs(r) Then Exit For
            Next
            For c = 0 To ws.Length - 1
                If ws(c) > 0 AndAlso p.X >= xs(c) AndAlso p.X < xs(c) + ws(c) Then Exit For
            Next
            If r >= hs.Length OrElse c >= ws.Length Then Return False
            Dim a As Point
            If cover.TryGetValue(CellCollection.Key(r, c), a) Then r = a.Y : c = a.X
            Return True
        End Function

        Private Function CellFont(cl As Cell) As Font
            Dim sh = ActiveSheet
            Return If(cl.Font, If(sh.Columns(cl.Index).Font, If(sh.Rows(cl.R).Font, If(sh.DefaultStyle.Font, Font))))
        End Function

        Friend Sub EnsureVisible()
            If Not vs.Visible Then Return
            Dim r = ActiveSheet.ActiveRowIndex
            If r < topRow Then topRow = Math.Max(r, 0)
            Do While topRow < r
                Measure()
                If r >= hs.Length OrElse ys(r) + hs(r) <= ClientSize.Height Then Exit Do
                topRow += 1
            Loop
            vs.Value = Math.Min(topRow, vs.Maximum)
        End Sub

        ' ---- painting ----
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim sh = ActiveSheet, g = e.Graphics, fl = TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.NoPrefix
            Dim keep = topRow
            topRow = 0 : Measure()
            Dim need = VerticalScrollBarPolicy <> ScrollBarPolicy.Never AndAlso sh.RowCount > 0 AndAlso ys(sh.RowCount - 1) + hs(sh.RowCount - 1) > ClientSize.Height
            vs.Maximum = Math.Max(0, sh.RowCount - 1) : vs.LargeChange = 1
            If vs.Visible <> need Then vs.Visible = need
            topRow = If(need, Math.Min(keep, vs.Maximum), 0)
            Measure()
            If sh.ColumnHeader.Visible Then
                Dim h = Px(sh.ColumnHeader.Rows(0).Height, 0, 20)
                For c = 0 To ws.Length - 1
                    If ws(c) = 0 Then Continue For
                    Dim hc = sh.ColumnHeader.Cells.Peek(0, c), t = BaseCellType.Str(hc.Value)
                    ' Past 26 columns the automatic label wraps back to A here, where Spread goes
                    ' on with AA, AB and so on.
                    If t = "" Then t = If(sh.Columns(c).Label, If(sh.ColumnHeader.AutoText = HeaderAutoText.Blank, "", ChrW(65 + c Mod 26)))
                    Header(g, New Rectangle(xs(c), Edge, ws(c), h), t, If(hc.Font, Font), sh.ColumnHeader.DefaultStyle.BackColor, fl)
                Next
            End If
            If sh.RowHeader.Visible Then
                For r = 0 To hs.Length - 1
                    If hs(r) > 0 Then Header(g, New Rectangle(Edge, ys(r), Px(sh.RowHeader.Columns(0).Width, 0, 30), hs(r)), CStr(r + 1), Font, sh.RowHeader.DefaultStyle.BackColor, fl)
                Next
            End If
            For r = 0 To hs.Length - 1
                For c = 0 To ws.Length - 1
                    If hs(r) > 0 AndAlso ws(c) > 0 AndAlso Not cover.ContainsKey(CellCollection.Key(r, c)) Then DrawCell(g, r, c)
                Next
            Next
            ' Any border style other than None, Fixed3D included, is drawn as a flat one-pixel
            ' gray line in this stub rather than a three-dimensional border.
            If Edge > 0 Then ControlPaint.DrawBorder(g, ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
        End Sub

        Private Shared Sub Header(g As Graphics, rc As Rectangle, t As String, f As Font, back As Color, fl As TextFormatFlags)
            Using b As New SolidBrush(If(back.IsEmpty, SystemColors.Control, back))
                g.FillRectangle(b, rc)
            End Using
            g.DrawRectangle(Pens.Gray, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
            TextRenderer.DrawText(g, t, f, rc, Color.Black, fl Or TextFormatFlags.WordBreak)
        End Sub

        Private Sub DrawCell(g As Graphics, r As Integer, c As Integer)
            Dim sh = ActiveSheet, cl = sh.Cells.Peek(r, c), ct = cl.EffectiveType, rc = CellRect(r, c)
            Dim active = r = sh.ActiveRowIndex AndAlso c = sh.ActiveColumnIndex AndAlso (ContainsFocus OrElse RetainSelectionBlock)
            Dim back = If(active, Color.FromArgb(214, 228, 255), If(cl.Locked, If(sh.LockBackColor.IsEmpty, Color.FromArgb(240, 240, 240), sh.LockBackColor), Color.White))
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rc)
            End Using
            g.DrawRectangle(Pens.LightGray, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
            Dim inner = Rectangle.Inflate(rc, -3, -2), t = cl.Text
            Dim ha = cl.HorizontalAlignment
            If ha = CellHorizontalAlignment.General Then ha = sh.Columns(c).HorizontalAlignment
            If ha = CellHorizontalAlignment.General AndAlso TypeOf ct Is NumberCellType Then ha = CellHorizontalAlignment.Right
            Dim fl = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or
                If(ha = CellHorizontalAlignment.Right, TextFormatFlags.Right, If(ha = CellHorizontalAlignment.Center, TextFormatFlags.HorizontalCenter, TextFormatFlags.Left))
            If TypeOf ct Is ButtonCellType Then
                ControlPaint.DrawButton(g, inner, ButtonState.Normal)
                If CType(ct, ButtonCellType).Text <> "" Then t = CType(ct, ButtonCellType).Text
                fl = fl And Not TextFormatFlags.Right Or TextFormatFlags.HorizontalCenter
            ElseIf TypeOf ct Is CheckBoxCellType Then
                ControlPaint.DrawCheckBox(g, New Rectangle(rc.X + (rc.Width - 13) \ 2, rc.Y + (rc.Height - 13) \ 2, 13, 13),
                                          If(CheckBoxCellType.ToBool(cl.Value), ButtonState.Checked, ButtonState.Normal))
                t = ""
            ElseIf TypeOf ct Is ComboBoxCellType Then
                ControlPaint.DrawComboButton(g, New Rectangle(inner.Right - 16, inner.Y, 16, inner.Height), ButtonState.Normal)
                inner.Width -= 18
            End If
            TextRenderer.DrawText(g, t, CellFont(cl), inner, If(cl.Locked, Color.DimGray, Color.Black), fl)
            If active Then
                Using p As New Pen(Color.RoyalBlue, 2)
                    g.DrawRectangle(p, rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2)
                End Using
            End If
        End Sub

        ' ---- mouse and keyboard ----
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            EndEdit(True)
            If Not ContainsFocus Then Focus()
            Dim r, c As Integer
            If Not HitTest(e.Location, r, c) Then Return
            Dim sh = ActiveSheet
            If sh.Cells.Peek(r, c).CanFocus Then
                sh.ActiveRowIndex = r : sh.ActiveColumnIndex = c : Invalidate()
            End If
            RaiseEvent CellClick(Me, New CellClickEventArgs(Nothing, r, c, e.Button))
            If e.Button = MouseButtons.Left Then Act(r, c, Nothing)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If vs.Visible Then vs.Value = Math.Max(0, Math.Min(vs.Maximum, vs.Value - Math.Sign(e.Delta)))
        End Sub

        ' A click, Space or a typed character on a cell: press its button, toggle its check box or start editing it.
        Private Sub Act(r As Integer, c As Integer, typed As String)
            Dim cl = ActiveSheet.Cells.Peek(r, c), ct = cl.EffectiveType
            If cl.Locked OrElse Not cl.CanFocus Then Return
            If TypeOf ct Is ButtonCellType Then
                RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(Nothing, Me, r, c))
            ElseIf TypeOf ct Is CheckBoxCellType Then
                cl.Value = Not CheckBoxCellType.ToBool(cl.Value)
                RaiseEvent Change(Me, New ChangeEventArgs(Nothing, r, c))
            Else
                BeginEdit(r, c, typed)
            End If
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If Not e.Handled Then e.Handled = GridKey(e.KeyData)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse editing OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = " "c Then Return
            Dim sh = ActiveSheet
            Act(sh.ActiveRowIndex, sh.ActiveColumnIndex, e.KeyChar)
            e.Handled = True
        End Sub

        Private Sub EdKeyDown(sender As Object, e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse (sender Is cb AndAlso (cb.DroppedDown OrElse listOpen)) Then Return
            Dim k = e.KeyCode
            If k = Keys.Escape Then
                EndEdit(False)
            ElseIf k = Keys.Enter OrElse k = Keys.Tab OrElse (sender Is tb AndAlso (k = Keys.Up OrElse k = Keys.Down)) Then
                GridKey(e.KeyData)
            Else
                Return
            End If
            e.Handled = True : e.SuppressKeyPress = k <> Keys.Enter
        End Sub

        Private Function GridKey(k As Keys) As Boolean
            Dim sh = ActiveSheet, fwd = (k And Keys.Shift) = 0
            Select Case k And Keys.KeyCode
                Case Keys.Tab
                    If Not MoveNext(fwd, True) AndAlso ContainsFocus AndAlso Parent IsNot Nothing Then Parent.SelectNextControl(Me, fwd, True, True, True)
                Case Keys.Enter : MoveNext(True, EnterMovesAcross)
                Case Keys.Up : StepTo(-1, 0)
                Case Keys.Down : StepTo(1, 0)
                Case Keys.Left : StepTo(0, -1)
                Case Keys.Right : StepTo(0, 1)
                Case Keys.F2 : If Not editing Then Act(sh.ActiveRowIndex, sh.ActiveColumnIndex, Nothing)
                Case Keys.Space
                    Dim ct = sh.Cells.Peek(sh.ActiveRowIndex, sh.ActiveColumnIndex).EffectiveType
                    If TypeOf ct Is ButtonCellType OrElse TypeOf ct Is CheckBoxCellType Then Act(sh.ActiveRowIndex, sh.ActiveColumnIndex, Nothing)
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Private Function Navigable(r As Integer, c As Integer) As Boolean
            Dim sh = ActiveSheet
            Return sh.Rows(r).Visible AndAlso sh.Columns(c).Visible AndAlso sh.Columns(c).TabStop AndAlso
                sh.Cells.Peek(r, c).CanFocus AndAlso Not cover.ContainsKey(CellCollection.Key(r, c))
        End Function

        ' Moves to the next/previous focusable cell across rows or down columns; past the end raises Advance instead.
        Private Function MoveNext(fwd As Boolean, across As Boolean) As Boolean
            EndEdit(True)
            Measure()
            Dim sh = ActiveSheet, nr = sh.RowCount, nc = sh.ColumnCount
            Dim i = If(across, sh.ActiveRowIndex * nc + sh.ActiveColumnIndex, sh.ActiveColumnIndex * nr + sh.ActiveRowIndex)
            Do
                i += If(fwd, 1, -1)
                If i < 0 OrElse i >= nr * nc Then
                    RaiseEvent Advance(Me, New AdvanceEventArgs(Nothing, fwd, sh.ActiveRowIndex, sh.ActiveColumnIndex))
                    Return False
                End If
                Dim r = If(across, i \ nc, i Mod nr), c = If(across, i Mod nc, i \ nr)
                If Navigable(r, c) Then sh.SetActiveCell(r, c) : Return True
            Loop
        End Function

        Private Sub StepTo(dr As Integer, dc As Integer)
            EndEdit(True)
            Measure()
            Dim sh = ActiveSheet, r = sh.ActiveRowIndex + dr, c = sh.ActiveColumnIndex + dc
            Do While r >= 0 AndAlso c >= 0 AndAlso r < sh.RowCount AndAlso c < sh.ColumnCount
                If Navigable(r, c) Then sh.SetActiveCell(r, c) : Return
                r += dr : c += dc
            Loop
        End Sub

        ' ---- editing ----
        Private Sub BeginEdit(r As Integer, c As Integer, typed As String)
            Dim cl = ActiveSheet.Cells.Peek(r, c), combo = TryCast(cl.EffectiveType, ComboBoxCellType)
            Measure()
            Dim rc = CellRect(r, c)
            edR = r : edC = c : editing = True
            If combo IsNot Nothing Then
                cb.DropDownStyle = If(combo.Editable, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
                loading = True
                cb.Items.Clear()
                If combo.Items IsNot Nothing Then cb.Items.AddRange(combo.Items)
                cb.Font = CellFont(cl) : cb.Bounds = rc
                cb.SelectedIndex = cb.FindStringExact(cl.Text)
                If combo.Editable Then cb.Text = If(typed, cl.Text)
                cb.Visible = True : cb.Focus()
                If combo.Editable AndAlso typed IsNot Nothing Then cb.SelectionStart = cb.Text.Length Else cb.DroppedDown = True
                loading = False : pick = -1
            Else
                tb.Font = CellFont(cl)
                tb.Bounds = New Rectangle(rc.X + 3, rc.Y + Math.Max(1, (rc.Height - tb.PreferredHeight) \ 2), rc.Width - 6, tb.PreferredHeight)
                tb.Text = If(typed, cl.Text)
                tb.Visible = True : tb.Focus()
                If typed Is Nothing Then tb.SelectAll() Else tb.SelectionStart = tb.TextLength
            End If
        End Sub

        ' Closes the editor; with commit, typed text is parsed into the cell and Change is raised if the text differs.
        Friend Sub EndEdit(commit As Boolean)
            If Not editing Then Return
            editing = False
            Dim ed As Control = If(tb.Visible, CType(tb, Control), cb), t = ed.Text
            Dim hadFocus = ed.ContainsFocus
            ed.Visible = False
            If hadFocus Then Focus()
            If Not commit OrElse (ed Is cb AndAlso cb.DropDownStyle = ComboBoxStyle.DropDownList) Then Return
            Dim cl = ActiveSheet.Cells.Peek(edR, edC)
            If t <> cl.Text Then
                cl.Text = t
                RaiseEvent Change(Me, New ChangeEventArgs(Nothing, edR, edC))
            End If
        End Sub

        ' A user's choice in the list: remembered while the list is open, applied when it closes (or at once for a closed list).
        Private Sub ComboChanged(sender As Object, e As EventArgs)
            If loading OrElse Not editing OrElse cb.SelectedIndex < 0 Then Return
            pick = cb.SelectedIndex
            If Not cb.DroppedDown AndAlso cb.DropDownStyle = ComboBoxStyle.DropDownList Then ComboClosed(sender, e)
        End Sub

        ' Sets the cell's Value from the chosen item, then raises ComboSelChange, ComboCloseUp and Change.
        Private Sub ComboClosed(sender As Object, e As EventArgs)
            BeginInvoke(New MethodInvoker(Sub() listOpen = False)) ' the key that closed the list must not also move the cell
            If pick < 0 OrElse Not editing Then Return
            Dim r = edR, c = edC, i = pick
            pick = -1
            BeginInvoke(New MethodInvoker(
                Sub()
                    Dim cl = ActiveSheet.Cells.Peek(r, c), combo = TryCast(cl.EffectiveType, ComboBoxCellType)
                    EndEdit(False)
                    If combo Is Nothing OrElse i >= combo.Items.Length Then Return
                    cl.Value = combo.ValueAt(i)
                    Dim a As New EditorNotifyEventArgs(Nothing, cb, r, c)
                    RaiseEvent ComboSelChange(Me, a)
                    RaiseEvent ComboCloseUp(Me, a)
                    RaiseEvent Change(Me, New ChangeEventArgs(Nothing, r, c))
                End Sub))
        End Sub

        Protected Overrides Sub OnLeave(e As EventArgs)
            EndEdit(True)
            MyBase.OnLeave(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            Invalidate()
        End Sub
    End Class
End Namespace
