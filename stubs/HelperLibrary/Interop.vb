' Stand-ins for MSXML2 (over System.Xml) and WsPrinting's text printing (over System.Drawing.Printing): only the members this program calls.
Imports System.Drawing.Printing
Imports System.Xml

Namespace MSXML2
    Public Interface IXMLDOMElement
        Sub setAttribute(ByVal Name As String, ByVal Value As Object)
    End Interface

    Public Interface IXMLDOMDocument
        Function loadXML(ByVal Xml As String) As Boolean
        Function createElement(ByVal TagName As String) As IXMLDOMElement
    End Interface

    Public Class DOMDocument
        Implements IXMLDOMDocument
        Private ReadOnly Doc As New XmlDocument

        ''' <summary>
        ''' XmlDocument.LoadXml throws on malformed XML and success always returns True here,
        ''' whereas MSXML's loadXML returns False on a parse error and reports it through
        ''' parseError.
        ''' </summary>
        Public Function loadXML(ByVal Xml As String) As Boolean Implements IXMLDOMDocument.loadXML
            Doc.LoadXml(Xml)
            Return True
        End Function

        Public Function createElement(ByVal TagName As String) As IXMLDOMElement Implements IXMLDOMDocument.createElement
            Return New DOMElement(Doc.CreateElement(TagName))
        End Function

        Private Class DOMElement
            Implements IXMLDOMElement
            Private ReadOnly Element As XmlElement
            Public Sub New(ByVal Element As XmlElement)
                Me.Element = Element
            End Sub
            Public Sub setAttribute(ByVal Name As String, ByVal Value As Object) Implements IXMLDOMElement.setAttribute
                Element.SetAttribute(Name, CStr(Value))
            End Sub
        End Class
    End Class
End Namespace

Namespace WsPrinting
    Public Class PrintDos
        ''' <summary>Prints the lines of a text file on the named printer; True once printed.</summary>
        Public Function GenericPrint(ByVal FileName As String, ByVal PrinterName As String) As Boolean
            Dim Lines As New Queue(Of String)(IO.File.ReadAllLines(FileName, Text.Encoding.GetEncoding(1252)))
            Using Doc As New PrintDocument, Font As New Font(FontFamily.GenericMonospace, 10)
                If PrinterName <> "" Then Doc.PrinterSettings.PrinterName = PrinterName
                Doc.DocumentName = IO.Path.GetFileName(FileName)
                AddHandler Doc.PrintPage, Sub(Sender As Object, E As PrintPageEventArgs)
                                              Dim Y As Single = E.MarginBounds.Top
                                              While Lines.Count > 0 AndAlso Y + Font.GetHeight(E.Graphics) <= E.MarginBounds.Bottom
                                                  E.Graphics.DrawString(Lines.Dequeue(), Font, Brushes.Black, E.MarginBounds.Left, Y)
                                                  Y += Font.GetHeight(E.Graphics)
                                              End While
                                              E.HasMorePages = Lines.Count > 0
                                          End Sub
                Doc.Print()
            End Using
            Return True
        End Function
    End Class
End Namespace
