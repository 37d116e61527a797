' Stand-in for the DevExpress report engine (XtraReports/XtraPrinting): lays report bands out over data into pages and draws them.
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Namespace DevExpress.XtraPrinting
    ''' A laid-out page; sizes in hundredths of an inch.
    Public Class Page
        Public Property Width As Integer
        Public Property Height As Integer
        Friend Items As New List(Of PItem)
        Friend Mark As Watermark
        ''' Draws the page at 1/100 inch units with its top-left at the graphics origin.
        Public Sub Draw(g As Graphics, Optional printer As Boolean = False)
            If Mark IsNot Nothing AndAlso Mark.Text <> "" Then
                Dim st = g.Save()
                ' The watermark is always centred text on a 45-degree diagonal, with no image;
                ' DevExpress also honours the watermark's TextDirection (horizontal, vertical,
                ' backward diagonal) and its image settings.
                g.TranslateTransform(Width / 2.0F, Height / 2.0F) : g.RotateTransform(-45)
                Using br As New SolidBrush(Mark.ForeColor), sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}, f = WorldFont(Mark.Font)
                    g.DrawString(Mark.Text, f, br, 0, 0, sf)
                End Using
                g.Restore(st)
            End If
            For Each it In Items
                it.Draw(g, printer)
            Next
        End Sub
        ''' Renders the page to a bitmap at the given resolution (96 = screen).
        Public Function ToBitmap(Optional dpi As Single = 96) As Bitmap
            Dim b As New Bitmap(CInt(Width * dpi / 100), CInt(Height * dpi / 100))
            b.SetResolution(dpi, dpi)
            Using g = Graphics.FromImage(b)
                g.Clear(Color.White)
                Prepare(g)
                Draw(g)
            End Using
            Return b
        End Function
        ''' Makes one world unit a hundredth of an inch (pens in page units other than pixels fail in libgdiplus).
        Friend Shared Sub Prepare(g As Graphics, Optional dpi As Single = 0)
            g.PageUnit = GraphicsUnit.Pixel
            g.ScaleTransform(If(dpi > 0, dpi, g.DpiX) / 100, If(dpi > 0, dpi, g.DpiY) / 100)
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        End Sub
        ''' The font sized in world units, so the scale above does not apply twice.
        Friend Shared Function WorldFont(f As Font) As Font
            Return New Font(f.FontFamily, f.SizeInPoints * 100 / 72, f.Style, GraphicsUnit.Pixel)
        End Function
    End Class

    Friend Class PItem
        Public R As RectangleF, Text As String, Font As Font, Fore, Back As Color
        Public Align As TextAlignment, Borders As BorderSide, Wrap, Line As Boolean
        Public PI As XRPageInfo, PageNo As Integer
        Friend Function Format() As StringFormat
            Dim a = CInt(Align)
            Dim f As New StringFormat With {
                .Alignment = If((a And 273) <> 0, StringAlignment.Near, If((a And 546) <> 0, StringAlignment.Center, StringAlignment.Far)),
                .LineAlignment = If(a < 16, StringAlignment.Near, If(a < 256, StringAlignment.Center, StringAlignment.Far))}
            If Not Wrap Then f.FormatFlags = StringFormatFlags.NoWrap
            Return f
        End Function
        Sub Draw(g As Graphics, printer As Boolean)
            If Not Back.IsEmpty AndAlso Back.A > 0 Then
                Using b As New SolidBrush(Back) : g.FillRectangle(b, R) : End Using
            End If
            ' Borders and lines are always one unit wide in the fore color, and a line is always
            ' horizontal through the middle; DevExpress uses the control's BorderColor and
            ' BorderWidth, and XRLine's LineWidth and LineDirection (vertical, slant, back slant).
            Using p As New Pen(Fore, 1)
                If Line Then g.DrawLine(p, R.Left, R.Top + R.Height / 2, R.Right, R.Top + R.Height / 2)
                If (Borders And BorderSide.Left) <> 0 Then g.DrawLine(p, R.Left, R.Top, R.Left, R.Bottom)
                If (Borders And BorderSide.Top) <> 0 Then g.DrawLine(p, R.Left, R.Top, R.Right, R.Top)
                If (Borders And BorderSide.Right) <> 0 Then g.DrawLine(p, R.Right, R.Top, R.Right, R.Bottom)
                If (Borders And BorderSide.Bottom) <> 0 Then g.DrawLine(p, R.Left, R.Bottom, R.Right, R.Bottom)
            End Using
            If Text <> "" Then
                ' On a printer the world is 1/100 inch over points (Mono's printer graphics misplaces text in
                ' other units): the font is sized up to cancel the scale.
                Using b As New SolidBrush(Fore), f = Format(), wf = If(printer, New Font(Font.FontFamily, Font.SizeInPoints * 100 / 72, Font.Style, GraphicsUnit.Point), Page.WorldFont(Font))
                    ' The text inset is a fixed 2 units at each side and nothing at top or bottom,
                    ' whatever the control's Padding says, unlike DevExpress, which applies
                    ' Padding.
                    g.DrawString(Text, wf, b, New RectangleF(R.X + 2, R.Y, R.Width - 4, R.Height), f)
                End Using
            End If
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraReports.UI
    ''' Builds the pages of one document: report header once, page header/footer per page,
    ''' group headers/footers and detail per row, report footer, summaries and page numbers.
    Friend Class DocBuilder
        Private ReadOnly R As XtraReport, Pages As New List(Of Page), G As Graphics
        Private Pg As Page, Y, Bottom, W, H As Single, Roll, Design As Boolean
        Private PageRows As New List(Of DataRowView)
        ' Row context of the data band being printed.
        Private Rows As List(Of DataRowView), Idx As Integer, Groups As List(Of GroupHeaderBand), GStart() As Integer, Base As XtraReportBase

        Sub New(r As XtraReport)
            Me.R = r
            G = Graphics.FromImage(New Bitmap(1, 1))
            Page.Prepare(G)
        End Sub

        Function Build() As List(Of Page)
            Dim texts As New Dictionary(Of XRControl, String)
            Snap(R, texts)
            R.DoBefore(New PrintEventArgs())
            W = R.PageWidth : H = R.PageHeight : Roll = H <= 0
            If Roll Then H = 1000000
            Try
                NewPage(False)
                PrintBand(R.Bands.GetBandByType(GetType(ReportHeaderBand)))
                PageBand(GetType(PageHeaderBand))
                RunBase(R)
                PrintBand(R.Bands.GetBandByType(GetType(ReportFooterBand)))
                EndPage()
                For Each p In Pages
                    For Each it In p.Items
                        If it.PI IsNot Nothing Then it.Text = PageText(it.PI, it.PageNo, Pages.Count)
                    Next
                Next
            Finally
                For Each kv In texts
                    kv.Key.Text = kv.Value
                Next
                R.Cur = Nothing : R.Prev = Nothing
            End Try
            R.DoAfter()
            Return Pages
        End Function

        ''' The design view: every band under a caption bar, controls showing their bindings.
        Function DesignPage() As Page
            Design = True
            Dim texts As New Dictionary(Of XRControl, String)
            Snap(R, texts)
            W = R.PageWidth : Y = 0
            Pg = New Page With {.Width = CInt(W)}
            DesignBands(R)
            Pg.Height = CInt(Y) + 1
            For Each kv In texts
                kv.Key.Text = kv.Value
            Next
            Return Pg
        End Function
        Private Sub DesignBands(bs As XtraReportBase)
            For Each b As XRControl In bs.Bands
                Pg.Items.Add(New PItem With {.R = New RectangleF(0, Y, W, 16), .Text = b.ToString(), .Font = New Font("Arial", 7), .Fore = Color.DimGray, .Back = Color.Gainsboro, .Borders = BorderSide.All, .Align = TextAlignment.MiddleLeft})
                Y += 16
                If TypeOf b Is DetailReportBand Then
                    DesignBands(b)
                Else
                    Dim items As New List(Of PItem)
                    For Each c As XRControl In b.Controls
                        Lay(c, 0, 0, -1, items, -1)
                    Next
                    Place(items, b.Height)
                End If
            Next
        End Sub

        Private Sub Snap(c As XRControl, d As Dictionary(Of XRControl, String))
            d(c) = c.Text
            For Each k As XRControl In c.Controls
                Snap(k, d)
            Next
        End Sub

        Private Shared Function PageText(p As XRPageInfo, n As Integer, total As Integer) As String
            n += p.StartPageNumber - 1 : total += p.StartPageNumber - 1
            Dim v As Object
            Select Case p.PageInfo
                Case PageInfo.Number : v = n
                Case PageInfo.NumberOfTotal : Return If(p.Format <> "", String.Format(p.Format, n, total), n & " / " & total)
                Case PageInfo.DateTime : v = Now
                Case PageInfo.UserName : v = Environment.UserName
                Case Else : Return p.Text
            End Select
            Return Fmt(v, p.Format)
        End Function

        Friend Shared Function Fmt(v As Object, f As String) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If f = "" OrElse f.ToUpper().Contains("WORD") Then Return v.ToString()
            Try
                Return String.Format(f, v)
            Catch
                Return v.ToString()
            End Try
        End Function

        ' ---- pages ----
        Private Sub NewPage(withHeader As Boolean)
            Pg = New Page With {.Width = CInt(W), .Height = CInt(H), .Mark = R.Watermark}
            Pages.Add(Pg)
            PageRows.Clear()
            Y = R.Margins.Top
            Dim pf = R.Bands.GetBandByType(GetType(PageFooterBand))
            Bottom = H - R.Margins.Bottom - If(pf Is Nothing OrElse Not pf.Visible, 0, pf.Height)
            If withHeader Then PageBand(GetType(PageHeaderBand))
        End Sub
        Private Sub EndPage()
            Dim pf = R.Bands.GetBandByType(GetType(PageFooterBand))
            If Not Roll AndAlso pf IsNot Nothing Then Y = H - R.Margins.Bottom - pf.Height
            PageBand(GetType(PageFooterBand))
            If Roll Then Pg.Height = CInt(Y + R.Margins.Bottom)
        End Sub
        Private Sub PageBand(t As Type)
            Dim b = R.Bands.GetBandByType(t)
            If b Is Nothing Then Return
            Dim items = LayBand(b, -1)
            If items IsNot Nothing Then Place(items, b.Height)
        End Sub

        ' ---- data ----
        Private Sub RunBase(bs As XtraReportBase)
            Dim sv = New Object() {Rows, Idx, Groups, GStart, Base, R.Cur, R.Prev}
            Base = bs
            Groups = New List(Of GroupHeaderBand)
            Dim foots As New List(Of Band)
            For Each b As XRControl In bs.Bands
                ' Groups nest in the order their bands appear in Bands, and footers pair with
                ' headers by that same position; DevExpress orders and pairs them by each band's
                ' Level instead.
                If TypeOf b Is GroupHeaderBand Then Groups.Add(b)
                If TypeOf b Is GroupFooterBand Then foots.Add(b)
            Next
            ReDim GStart(Groups.Count)
            Rows = GetRows(bs)
            If bs IsNot R Then PrintBand(bs.Bands.GetBandByType(GetType(ReportHeaderBand)))
            Dim n = If(Rows Is Nothing, 1, Rows.Count)
            For i = 0 To n - 1
                Idx = i
                If Rows IsNot Nothing Then
                    R.Prev = If(i > 0, Rows(i - 1), Nothing) : R.Cur = Rows(i)
                    R.OnRowChanged(New DataSourceRowEventArgs(i, n))
                End If
                For k = Changed(i) To Groups.Count - 1
                    GStart(k) = i
                    PrintBand(Groups(k), k)
                Next
                PrintBand(bs.Bands.GetBandByType(GetType(DetailBand)), Groups.Count - 1)
                If Rows IsNot Nothing Then PageRows.Add(Rows(i))
                For Each b As XRControl In bs.Bands
                    If TypeOf b Is DetailReportBand AndAlso b.Visible Then RunBase(b)
                Next
                For k = Groups.Count - 1 To Changed(i + 1) Step -1
                    If k < foots.Count Then PrintBand(foots(k), k)
                Next
            Next
            If bs IsNot R Then PrintBand(bs.Bands.GetBandByType(GetType(ReportFooterBand)))
            Rows = sv(0) : Idx = sv(1) : Groups = sv(2) : GStart = sv(3) : Base = sv(4) : R.Cur = sv(5) : R.Prev = sv(6)
        End Sub

        ''' First group level whose value changes between row i-1 and row i (0 at both ends).
        Private Function Changed(i As Integer) As Integer
            If Rows Is Nothing OrElse i = 0 OrElse i >= Rows.Count Then Return 0
            For k = 0 To Groups.Count - 1
                For Each f In Groups(k).GroupFields
                    If Rows(0).Row.Table.Columns.Contains(f.FieldName) AndAlso Not Equals(Rows(i - 1)(f.FieldName), Rows(i)(f.FieldName)) Then Return k
                Next
            Next
            Return Groups.Count
        End Function

        Private Function GetRows(bs As XtraReportBase) As List(Of DataRowView)
            Dim ds = If(bs.DataSource, If(bs IsNot R, R.DataSource, Nothing)), t As DataTable = Nothing
            If TypeOf ds Is DataView Then t = CType(ds, DataView).Table
            If TypeOf ds Is DataTable Then t = ds
            If TypeOf ds Is DataSet Then
                Dim s As DataSet = ds, m = bs.DataMember
                If m = "" Then m = FirstTable(bs.Bands.GetBandByType(GetType(DetailBand)), s)
                t = If(m <> "" AndAlso s.Tables.Contains(m), s.Tables(m), If(s.Tables.Count > 0, s.Tables(0), Nothing))
            End If
            ' A data source other than a DataView, DataTable or DataSet, such as a list of
            ' objects, yields no rows here; DevExpress also binds reports to IList and other
            ' enumerable sources.
            If t Is Nothing Then Return If(ds Is Nothing, Nothing, New List(Of DataRowView))
            Dim sorts As New List(Of GroupField)
            For Each b As XRControl In bs.Bands
                If TypeOf b Is GroupHeaderBand Then sorts.AddRange(CType(b, GroupHeaderBand).GroupFields)
            Next
            Dim d = bs.Bands.GetBandByType(GetType(DetailBand))
            If d IsNot Nothing Then sorts.AddRange(CType(d, DetailBand).SortFields)
            Dim v As New DataView(t), srt As New List(Of String)
            For Each f In sorts
                If f.SortOrder <> XRColumnSortOrder.None AndAlso t.Columns.Contains(f.FieldName) Then srt.Add("[" & f.FieldName & "]" & If(f.SortOrder = XRColumnSortOrder.Descending, " DESC", ""))
            Next
            v.Sort = String.Join(",", srt)
            Return v.Cast(Of DataRowView).ToList()
        End Function

        ''' Table named by the first "table.column" binding found in the control tree.
        Private Shared Function FirstTable(c As XRControl, s As DataSet) As String
            If c Is Nothing Then Return ""
            For Each b In c.DataBindings
                Dim i = b.DataMember.IndexOf("."c)
                If i > 0 AndAlso s.Tables.Contains(b.DataMember.Substring(0, i)) Then Return b.DataMember.Substring(0, i)
            Next
            For Each k As XRControl In c.Controls
                Dim n = FirstTable(k, s)
                If n <> "" Then Return n
            Next
            Return ""
        End Function

        ''' Value of a binding for the current row, or the first row of another table.
        Private Function BindValue(b As XRBinding) As Object
            Dim i = b.DataMember.IndexOf("."c), tn = If(i < 0, "", b.DataMember.Substring(0, i)), col = b.Column
            If R.Cur IsNot Nothing AndAlso (tn = "" OrElse R.Cur.Row.Table.TableName = tn) AndAlso R.Cur.Row.Table.Columns.Contains(col) Then Return R.Cur(col)
            Dim t = FindTable(tn, b.DataSource)
            If t IsNot Nothing AndAlso t.Rows.Count > 0 AndAlso t.Columns.Contains(col) Then Return t.Rows(0)(col)
            Return DBNull.Value
        End Function
        ''' A table by name from the data sources in reach (the band's, the report's, the binding's, detail reports').
        Private Function FindTable(tn As String, Optional extra As Object = Nothing) As DataTable
            Dim cands As New List(Of Object) From {If(Base IsNot Nothing, Base.DataSource, Nothing), R.DataSource, extra}
            For Each b As XRControl In R.Bands
                If TypeOf b Is DetailReportBand Then cands.Add(CType(b, DetailReportBand).DataSource)
            Next
            For Each ds In cands
                If TypeOf ds Is DataTable Then
                    If tn = "" OrElse CType(ds, DataTable).TableName = tn Then Return ds
                    ds = CType(ds, DataTable).DataSet
                End If
                If TypeOf ds Is DataSet AndAlso CType(ds, DataSet).Tables.Contains(tn) Then Return CType(ds, DataSet).Tables(tn)
            Next
            Return Nothing
        End Function

        Private Function Summary(l As XRLabel, level As Integer) As Object
            Dim b = l.DataBindings(0), col = b.Column, det = InDetail(l)
            Dim src As IEnumerable(Of DataRow)
            If l.Summary.Running = SummaryRunning.Page Then
                src = PageRows.Concat(If(det AndAlso R.Cur IsNot Nothing AndAlso Not PageRows.Contains(R.Cur), {R.Cur}, {})).Select(Function(v) v.Row).Where(Function(r) r.Table.Columns.Contains(col))
            ElseIf Rows Is Nothing OrElse Rows.Count = 0 OrElse Not Rows(0).Row.Table.Columns.Contains(col) Then
                Dim t = FindTable(If(b.DataMember.Contains("."), b.DataMember.Substring(0, b.DataMember.IndexOf("."c)), ""), b.DataSource)
                If t Is Nothing OrElse Not t.Columns.Contains(col) Then Return DBNull.Value
                src = t.Rows.Cast(Of DataRow)
            Else
                Dim a = 0, z = Rows.Count - 1
                If l.Summary.Running = SummaryRunning.Group AndAlso level >= 0 Then
                    a = GStart(level) : z = a
                    While z + 1 < Rows.Count AndAlso Changed(z + 1) > level
                        z += 1
                    End While
                End If
                If det Then z = Idx
                src = Rows.Skip(a).Take(z - a + 1).Select(Function(v) v.Row)
            End If
            Dim vals = src.Select(Function(r) r(col)).Where(Function(v) Not IsDBNull(v)).ToList()
            If l.Summary.Func = SummaryFunc.Count Then Return vals.Count
            Dim nums = vals.Select(Function(v) Val(v)).ToList()
            If nums.Count = 0 Then Return If(l.Summary.Func = SummaryFunc.Sum, 0, DBNull.Value)
            ' Any function other than Count, Avg, Min and Max falls through to the sum here, while
            ' DevExpress computes its other summary functions (such as Median or StdDev) as named.
            Select Case l.Summary.Func
                Case SummaryFunc.Avg : Return nums.Average()
                Case SummaryFunc.Min : Return nums.Min()
                Case SummaryFunc.Max : Return nums.Max()
            End Select
            Return nums.Sum()
        End Function
        Private Shared Function InDetail(c As XRControl) As Boolean
            While c IsNot Nothing AndAlso Not TypeOf c Is Band
                c = c.Parent
            End While
            Return TypeOf c Is DetailBand
        End Function

        ' ---- bands and controls ----
        Private Sub PrintBand(b As Band, Optional level As Integer = -1)
            Dim items = LayBand(b, level)
            If items Is Nothing Then Return
            Dim hgt = b.Height
            For Each it In items
                hgt = Math.Max(hgt, it.R.Bottom)
            Next
            If Y + hgt > Bottom AndAlso Y > R.Margins.Top Then
                EndPage()
                NewPage(True)
            End If
            Place(items, hgt)
        End Sub
        Private Function LayBand(b As Band, level As Integer) As List(Of PItem)
            If b Is Nothing OrElse Not b.Visible Then Return Nothing
            Dim e As New PrintEventArgs()
            b.DoBefore(e)
            If e.Cancel Then Return Nothing
            Dim items As New List(Of PItem)
            For Each c As XRControl In b.Controls
                Lay(c, 0, 0, -1, items, level)
            Next
            b.DoAfter()
            Return items
        End Function
        Private Sub Place(items As List(Of PItem), hgt As Single)
            For Each it In items
                it.R.Offset(R.Margins.Left, Y)
                it.PageNo = Pages.Count
                Pg.Items.Add(it)
            Next
            Y += hgt
        End Sub

        ''' Lays one control out at (ox, oy) relative to its band; returns its item (or Nothing).
        Private Function Lay(c As XRControl, ox As Single, oy As Single, forceH As Single, items As List(Of PItem), level As Integer) As PItem
            If Not c.Visible Then Return Nothing
            If Not Design Then
                Dim lb = TryCast(c, XRLabel)
                ' Only a binding of the Text property is applied; bindings of other properties are
                ' ignored here, whereas DevExpress applies a binding to whichever property it
                ' names.
                Dim b = c.DataBindings.FirstOrDefault(Function(x) String.Equals(x.PropertyName, "Text", StringComparison.OrdinalIgnoreCase))
                If lb IsNot Nothing AndAlso lb.Summary.Running <> SummaryRunning.None AndAlso b IsNot Nothing Then
                    c.Text = Fmt(Summary(lb, level), If(lb.Summary.FormatString <> "", lb.Summary.FormatString, b.FormatString))
                ElseIf b IsNot Nothing Then
                    c.Text = Fmt(BindValue(b), b.FormatString)
                End If
                Dim e As New PrintEventArgs()
                c.DoBefore(e)
                If e.Cancel Then Return Nothing
            ElseIf c.DataBindings.Count > 0 Then
                c.Text = c.DataBindings(0).ToString()
            ElseIf TypeOf c Is XRPageInfo Then
                c.Text = "[" & CType(c, XRPageInfo).PageInfo.ToString() & "]"
            End If
            Dim it As New PItem With {.R = New RectangleF(ox + c.Left, oy + c.Top, c.Width, If(forceH >= 0, forceH, c.Height)),
                .Text = c.Text, .Font = c.Font, .Fore = c.ForeColor, .Back = c.BackColor, .Align = c.TextAlignment,
                .Borders = c.Borders, .Wrap = c.WordWrap, .Line = TypeOf c Is XRLine}
            If TypeOf c Is XRPageInfo AndAlso Not Design Then it.PI = c
            items.Add(it)
            If TypeOf c Is XRTable Then
                Dim ws = c.Controls.Select(Function(rw) If(rw.HasChildren, rw.Controls.Max(Function(x) x.Height), rw.Height)).ToList()
                Dim tot = Math.Max(1, ws.Sum()), ry = it.R.Y
                For i = 0 To c.Controls.Count - 1
                    Dim rw = c.Controls(i), rh = it.R.Height * ws(i) / tot
                    If Not rw.Visible Then Continue For
                    Dim ri = Lay(rw, it.R.X - rw.Left, ry - rw.Top, rh, items, level)
                    If ri IsNot Nothing Then ry = ri.R.Bottom
                Next
                it.R.Height = Math.Max(it.R.Height, ry - it.R.Y)
            ElseIf TypeOf c Is XRTableRow Then
                Dim cx = it.R.X, cells As New List(Of PItem)
                For Each cl As XRControl In c.Controls
                    Dim ci = Lay(cl, cx - cl.Left, it.R.Y - cl.Top, it.R.Height, items, level)
                    If ci IsNot Nothing Then cells.Add(ci)
                    cx += cl.Width
                Next
                it.R.Width = cx - it.R.X
                For Each ci In cells
                    it.R.Height = Math.Max(it.R.Height, ci.R.Height)
                Next
                For Each ci In cells
                    ci.R.Height = it.R.Height
                Next
            Else
                If c.CanGrow AndAlso it.Text <> "" Then
                    Using f = it.Format(), wf = Page.WorldFont(it.Font)
                        Dim need = G.MeasureString(it.Text, wf, New SizeF(Math.Max(1, it.R.Width - 4), 100000), f).Height + 2
                        If need > it.R.Height Then it.R.Height = need
                    End Using
                End If
                For Each k As XRControl In c.Controls
                    Lay(k, it.R.X, it.R.Y, -1, items, level)
                Next
            End If
            If Not Design Then c.DoAfter()
            Return it
        End Function
    End Class
End Namespace
