' Stand-in for the DevExpress report layout files: a plain XML of the report, its bands and controls.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml

Namespace DevExpress.XtraReports.UI
    ''' <summary>
    ''' Layouts are kept in this module's own XML, with one element per control named by its library
    ''' type, not in the DevExpress layout format, so a layout saved by the real library does not
    ''' load here. Only the listed properties, fonts, fore colours, label summaries, the watermark,
    ''' data bindings and sort or group fields survive a save and load.
    ''' </summary>
    Friend Module LayoutXml
        ' Written in this order, so PaperKind (which sets a standard PageSize) comes before PageSize.
        Private ReadOnly Props As String() = {"Name", "PaperKind", "PaperName", "PageSize", "Landscape", "Margins", "DataMember",
            "Left", "Top", "Width", "Height", "Text", "TextAlignment", "Borders", "CanGrow", "CanShrink", "WordWrap", "Visible",
            "BackColor", "PageInfo", "StartPageNumber", "Format"}
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Sub Save(r As XtraReport, s As IO.Stream)
            Using w = XmlWriter.Create(s, New XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)})
                Write(w, r)
            End Using
        End Sub
        Sub Load(r As XtraReport, s As IO.Stream)
            Dim d As New XmlDocument
            d.Load(s)
            r.Bands.Clear()
            Read(d.DocumentElement, r)
        End Sub

        Private Function FontText(f As Font) As String
            Return String.Join(";", If(f.OriginalFontName, f.Name), f.Size.ToString(Inv), CInt(f.Style), CInt(f.Unit))
        End Function
        Private Function TextFont(s As String) As Font
            Dim p = s.Split(";"c)
            Return New Font(p(0), Single.Parse(p(1), Inv), CType(CInt(p(2)), FontStyle), CType(CInt(p(3)), GraphicsUnit))
        End Function

        Private Sub Write(w As XmlWriter, c As XRControl)
            Dim t = c.GetType()
            While t.Assembly IsNot GetType(XRControl).Assembly
                t = t.BaseType
            End While
            w.WriteStartElement(t.Name)
            ' Controls leave out values equal to a new control's; the report writes all of its own.
            Dim def = If(TypeOf c Is XtraReport, Nothing, Activator.CreateInstance(t))
            For Each p In Props
                Dim pi = t.GetProperty(p)
                If pi Is Nothing OrElse Not pi.CanWrite Then Continue For
                Dim v = pi.GetValue(c, Nothing), cv = TypeDescriptor.GetConverter(pi.PropertyType)
                If v Is Nothing OrElse (TypeOf v Is Color AndAlso CType(v, Color).IsEmpty) Then Continue For
                If def IsNot Nothing AndAlso cv.ConvertToInvariantString(v) = cv.ConvertToInvariantString(pi.GetValue(def, Nothing)) Then Continue For
                w.WriteAttributeString(p, cv.ConvertToInvariantString(v))
            Next
            If c.OwnFont IsNot Nothing Then w.WriteAttributeString("Font", FontText(c.OwnFont))
            If Not c.OwnFore.IsEmpty Then w.WriteAttributeString("ForeColor", ColorTranslator.ToHtml(c.OwnFore))
            Dim lb = TryCast(c, XRLabel)
            If lb IsNot Nothing AndAlso (lb.Summary.Running <> SummaryRunning.None OrElse lb.Summary.FormatString <> "") Then
                w.WriteAttributeString("SummaryFunc", lb.Summary.Func.ToString())
                w.WriteAttributeString("SummaryRunning", lb.Summary.Running.ToString())
                w.WriteAttributeString("SummaryFormat", lb.Summary.FormatString)
            End If
            Dim r = TryCast(c, XtraReport)
            If r IsNot Nothing Then
                w.WriteAttributeString("WatermarkText", r.Watermark.Text)
                w.WriteAttributeString("WatermarkColor", ColorTranslator.ToHtml(r.Watermark.ForeColor))
                w.WriteAttributeString("WatermarkFont", FontText(r.Watermark.Font))
            End If
            For Each b In c.DataBindings
                w.WriteStartElement("Binding")
                w.WriteAttributeString("Property", b.PropertyName)
                w.WriteAttributeString("Member", b.DataMember)
                w.WriteAttributeString("Format", b.FormatString)
                w.WriteEndElement()
            Next
            Dim fields = If(TypeOf c Is DetailBand, CType(c, DetailBand).SortFields, If(TypeOf c Is GroupHeaderBand, CType(c, GroupHeaderBand).GroupFields, Nothing))
            If fields IsNot Nothing Then
                For Each f In fields
                    w.WriteStartElement(If(TypeOf c Is DetailBand, "SortField", "GroupField"))
                    w.WriteAttributeString("Field", f.FieldName)
                    w.WriteAttributeString("Order", f.SortOrder.ToString())
                    w.WriteEndElement()
                Next
            End If
            For Each k As XRControl In c.Controls
                Write(w, k)
            Next
            w.WriteEndElement()
        End Sub

        Private Sub Read(e As XmlElement, c As XRControl)
            For Each a As XmlAttribute In e.Attributes
                Dim v = a.Value, lb = TryCast(c, XRLabel), r = TryCast(c, XtraReport)
                Select Case a.Name
                    Case "Font" : c.Font = TextFont(v)
                    Case "ForeColor" : c.ForeColor = ColorTranslator.FromHtml(v)
                    Case "SummaryFunc" : lb.Summary.Func = [Enum].Parse(GetType(SummaryFunc), v)
                    Case "SummaryRunning" : lb.Summary.Running = [Enum].Parse(GetType(SummaryRunning), v)
                    Case "SummaryFormat" : lb.Summary.FormatString = v
                    Case "WatermarkText" : r.Watermark.Text = v
                    Case "WatermarkColor" : r.Watermark.ForeColor = ColorTranslator.FromHtml(v)
                    Case "WatermarkFont" : r.Watermark.Font = TextFont(v)
                    Case Else
                        Dim pi = c.GetType().GetProperty(a.Name)
                        If pi IsNot Nothing AndAlso pi.CanWrite Then pi.SetValue(c, TypeDescriptor.GetConverter(pi.PropertyType).ConvertFromInvariantString(v), Nothing)
                End Select
            Next
            For Each k In e.ChildNodes.OfType(Of XmlElement)()
                Select Case k.Name
                    Case "Binding" : c.DataBindings.Add(k.GetAttribute("Property"), Nothing, k.GetAttribute("Member"), k.GetAttribute("Format"))
                    Case "SortField", "GroupField"
                        Dim f As New GroupField(k.GetAttribute("Field"), [Enum].Parse(GetType(XRColumnSortOrder), k.GetAttribute("Order")))
                        If TypeOf c Is DetailBand Then CType(c, DetailBand).SortFields.Add(f) Else CType(c, GroupHeaderBand).GroupFields.Add(f)
                    Case Else
                        Dim t = Type.GetType("DevExpress.XtraReports.UI." & k.Name)
                        If t Is Nothing OrElse Not GetType(XRControl).IsAssignableFrom(t) Then Continue For
                        Dim n As XRControl = Activator.CreateInstance(t)
                        c.Controls.Add(n)
                        Read(k, n)
                End Select
            Next
        End Sub
    End Module
End Namespace
