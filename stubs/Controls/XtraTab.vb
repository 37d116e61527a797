' Stand-in for DevExpress XtraTab (tab control and pages): only the members this program calls.
Imports System.ComponentModel
Imports System.Linq

Namespace DevExpress.XtraTab
    Public Class TabPageChangedEventArgs : Inherits EventArgs
        Public ReadOnly Property PrevPage As XtraTabPage
        Public ReadOnly Property Page As XtraTabPage

        Public Sub New(prevPage As XtraTabPage, page As XtraTabPage)
            Me.PrevPage = prevPage : Me.Page = page
        End Sub
    End Class

    ' A hidden page (PageVisible = False) keeps its place and index in TabPages but shows no tab.
    Public Class XtraTabPage : Inherits Panel
        Friend Owner As XtraTabControl
        Private _shown As Boolean = True

        Public Property PageVisible As Boolean
            Get
                Return _shown
            End Get
            Set(v As Boolean)
                _shown = v
                If Owner IsNot Nothing Then Owner.Arrange()
            End Set
        End Property
    End Class

    Public Class XtraTabPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of XtraTabPage)
        Private ReadOnly owner As XtraTabControl

        Friend Sub New(o As XtraTabControl)
            owner = o
        End Sub

        Public Sub AddRange(pages As XtraTabPage())
            For Each p In pages
                Add(p)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As XtraTabPage)
            MyBase.InsertItem(index, item)
            item.Owner = owner
            owner.Controls.Add(item)
            owner.Arrange()
        End Sub
    End Class

    Public Class XtraTabControl
        Inherits Control
        Implements ISupportInitialize
        Private Const TabH As Integer = 24
        Private sel As XtraTabPage
        Public Event SelectedPageChanged As EventHandler(Of TabPageChangedEventArgs)
        Public ReadOnly Property TabPages As XtraTabPageCollection

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            TabPages = New XtraTabPageCollection(Me)
        End Sub

        Public Property SelectedTabPage As XtraTabPage
            Get
                Return sel
            End Get
            Set(p As XtraTabPage)
                If p Is sel Then Return
                Dim prev = sel
                sel = p
                Arrange()
                If prev IsNot Nothing AndAlso TabPages.Contains(p) Then RaiseEvent SelectedPageChanged(Me, New TabPageChangedEventArgs(prev, p))
            End Set
        End Property

        ' The index in TabPages, hidden pages included.
        Public Property SelectedTabPageIndex As Integer
            Get
                Return TabPages.IndexOf(sel)
            End Get
            Set(i As Integer)
                If i >= 0 AndAlso i < TabPages.Count Then SelectedTabPage = TabPages(i)
            End Set
        End Property

        Friend Sub Arrange()
            If (sel Is Nothing OrElse Not TabPages.Contains(sel)) AndAlso TabPages.Count > 0 Then sel = TabPages.FirstOrDefault(Function(p) p.PageVisible)
            For Each p In TabPages
                p.SetBounds(1, TabH, Math.Max(0, Width - 2), Math.Max(0, Height - TabH - 1))
                p.Visible = p Is sel
            Next
            Invalidate()
        End Sub

        Private Function TabRects() As Dictionary(Of XtraTabPage, Rectangle)
            Dim d As New Dictionary(Of XtraTabPage, Rectangle), x = 2
            For Each p In TabPages.Where(Function(t) t.PageVisible)
                Dim w = TextRenderer.MeasureText(p.Text, Font).Width + 16
                d(p) = New Rectangle(x, 2, w, TabH - 2)
                x += w + 2
            Next
            Return d
        End Function

        ''' <summary>
        ''' Tabs are drawn as plain gray rectangles with the selected one filled white, and no
        ''' DevExpress skin or paint style is applied as it is in the real tab control.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.Clear(SystemColors.Control)
            g.DrawRectangle(Pens.Gray, 0, TabH - 1, Width - 1, Height - TabH)
            For Each kv In TabRects()
                Dim rc = kv.Value
                If kv.Key Is sel Then rc.Inflate(0, 1) : g.FillRectangle(Brushes.White, rc)
                g.DrawRectangle(Pens.Gray, rc)
                TextRenderer.DrawText(g, kv.Key.Text, Font, rc, Color.Black, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            For Each kv In TabRects()
                If kv.Value.Contains(e.Location) Then SelectedTabPage = kv.Key
            Next
        End Sub

        Protected Overrides Function ProcessMnemonic(charCode As Char) As Boolean
            For Each p In TabPages
                If p.PageVisible AndAlso IsMnemonic(charCode, p.Text) Then SelectedTabPage = p : Return True
            Next
            Return False
        End Function

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Arrange()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
