' Stand-in for the DevExpress printing system (XtraPrinting): pages, command handlers, printing and the preview window.
Imports System.Drawing.Printing
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.Control
Imports DevExpress.XtraReports.Parameters
Imports DevExpress.XtraReports.UI

Namespace DevExpress.XtraPrinting
    ''' <summary>
    ''' DevExpress's PrintingSystemCommand has many more members, such as export, zoom and
    ''' navigation commands; this stub defines only these six.
    ''' </summary>
    Public Enum PrintingSystemCommand
        None
        Print
        PrintDirect
        PageSetup
        ClosePreview
        SubmitParameters
    End Enum
    ''' <summary>
    ''' DevExpress's CommandVisibility also has Menu and Toolbar values, with All covering both;
    ''' this stub offers only None and All.
    ''' </summary>
    Public Enum CommandVisibility
        None
        All
    End Enum
    Public Class PrintProgressEventArgs
        Inherits EventArgs
        Public Property PageIndex As Integer
    End Class
    ''' <summary>
    ''' The real XtraPageSettings also carries margins, orientation and paper kind; this one holds
    ''' only a paper name.
    ''' </summary>
    Public Class XtraPageSettings
        Public Property PaperName As String = ""
    End Class

    Public Class PrintingSystem
        Inherits System.ComponentModel.Component
        Private ReadOnly Rep As XtraReport
        Private ReadOnly Vis As New Dictionary(Of PrintingSystemCommand, CommandVisibility)
        Private ReadOnly Handlers As New List(Of Native.ICommandHandler)
        Friend Created As Boolean, Preview As PreviewForm
        Public Property ShowMarginsWarning As Boolean = True
        Public Property ShowPrintStatusDialog As Boolean = True
        Public ReadOnly Property PageSettings As New XtraPageSettings
        Public ReadOnly Property Pages As New List(Of Page)
        Friend Sub New(r As XtraReport)
            Rep = r
        End Sub
        Public Sub SetCommandVisibility(command As PrintingSystemCommand, visibility As CommandVisibility)
            Vis(command) = visibility
        End Sub
        Public Function GetCommandVisibility(command As PrintingSystemCommand) As CommandVisibility
            Return If(Vis.ContainsKey(command), Vis(command), CommandVisibility.All)
        End Function
        Public Sub AddCommandHandler(handler As Native.ICommandHandler)
            Handlers.Add(handler)
        End Sub
        ''' What a preview button does: the handlers first, then the built-in action unless one handled it.
        Public Sub ExecCommand(command As PrintingSystemCommand)
            Dim ctl = If(Preview IsNot Nothing, Preview.Viewer, Nothing), handled As Boolean
            For Each h In Handlers.ToArray()
                If h.CanHandleCommand(command, ctl) Then h.HandleCommand(command, Nothing, ctl, handled)
                If handled Then Return
            Next
            Select Case command
                Case PrintingSystemCommand.Print, PrintingSystemCommand.PrintDirect
                    If Not Created Then Rep.CreateDocument()
                    PrintPages(Rep.PrinterName)
                Case PrintingSystemCommand.ClosePreview
                    If Preview IsNot Nothing Then Preview.Close()
                Case PrintingSystemCommand.SubmitParameters
                    If Preview IsNot Nothing Then Preview.Submit() Else Rep.OnParams(True, New ParametersRequestEventArgs(New ParameterInfo() {})) : Rep.BuildDocument()
            End Select
        End Sub
        ''' Sends the laid-out pages to a printer (the default one when the name is empty).
        Friend Sub PrintPages(printerName As String)
            If Pages.Count = 0 Then Return
            Dim i = 0
            Using pd As New PrintDocument()
                If printerName <> "" Then pd.PrinterSettings.PrinterName = printerName
                pd.DocumentName = If(Rep.Name <> "", Rep.Name, "Report")
                pd.PrintController = New StandardPrintController()
                AddHandler pd.QueryPageSettings, Sub(s, e)
                                                     Dim p = Pages(i), n = If(Rep.PaperName <> "", Rep.PaperName, "Custom")
                                                     e.PageSettings.Landscape = Rep.Landscape
                                                     e.PageSettings.PaperSize = If(Rep.Landscape, New PaperSize(n, p.Height, p.Width), New PaperSize(n, p.Width, p.Height))
                                                     e.PageSettings.Margins = New Margins(0, 0, 0, 0)
                                                 End Sub
                AddHandler pd.PrintPage, Sub(s, e)
                                             e.Graphics.PageUnit = GraphicsUnit.Point
                                             e.Graphics.ScaleTransform(0.72F, 0.72F)
                                             e.Graphics.TranslateTransform(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY)
                                             Pages(i).Draw(e.Graphics, True)
                                             i += 1
                                             e.HasMorePages = i < Pages.Count
                                         End Sub
                pd.Print()
            End Using
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraPrinting.Native
    Public Interface ICommandHandler
        Sub HandleCommand(command As PrintingSystemCommand, args() As Object, printControl As PrintControl, ByRef handled As Boolean)
        Function CanHandleCommand(command As PrintingSystemCommand, printControl As PrintControl) As Boolean
    End Interface
End Namespace

Namespace DevExpress.XtraPrinting.Control
    ''' Shows the pages of a printing system one under another, at screen scale.
    Public Class PrintControl
        Inherits FlowLayoutPanel
        Public Property PrintingSystem As PrintingSystem
        Public Sub New()
            AutoScroll = True : FlowDirection = FlowDirection.TopDown : WrapContents = False : BackColor = Color.DarkGray
        End Sub
        Public Sub ShowPages()
            For Each c As System.Windows.Forms.Control In Controls.Cast(Of System.Windows.Forms.Control).ToArray()
                c.Dispose()
            Next
            If PrintingSystem Is Nothing Then Return
            For Each p In PrintingSystem.Pages
                Controls.Add(New PageBox(p))
            Next
        End Sub
        Private Class PageBox
            Inherits System.Windows.Forms.Control
            Private ReadOnly P As Page
            Sub New(p As Page)
                Me.P = p : DoubleBuffered = True : BackColor = Color.White : Margin = New Padding(10)
                Size = New Size(p.Width * 96 \ 100, p.Height * 96 \ 100)
            End Sub
            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                Page.Prepare(e.Graphics, 96)
                P.Draw(e.Graphics)
            End Sub
        End Class
    End Class
End Namespace

Namespace DevExpress.XtraReports.UI
    ''' The preview window: toolbar, optional parameter panel, pages.
    Friend Class PreviewForm
        Inherits Form
        Friend Viewer As New PrintControl With {.Dock = DockStyle.Fill}
        Private ReadOnly R As XtraReport, Info As New List(Of ParameterInfo), Count As New ToolStripLabel
        Sub New(r As XtraReport)
            Me.R = r
            Dim ps = r.PrintingSystem
            Text = "Preview - " & r.Name : Width = 1150 : Height = 850 : StartPosition = FormStartPosition.CenterScreen
            Viewer.PrintingSystem = ps
            Controls.Add(Viewer)
            If r.AsksForParameters Then
                Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Left, .Width = 220, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True, .Padding = New Padding(6)}
                For Each p In r.Parameters.Where(Function(x) x.Visible)
                    Dim ed As System.Windows.Forms.Control
                    Select Case p.ParameterType
                        Case ParameterType.DateTime : ed = New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Value = If(TypeOf p.Value Is Date, p.Value, Today)}
                        Case ParameterType.Boolean : ed = New CheckBox With {.Checked = CBool(If(p.Value, False))}
                        Case Else : ed = New TextBox With {.Text = If(p.Value, "").ToString()}
                    End Select
                    ed.Width = 200
                    Info.Add(New ParameterInfo(p, ed))
                Next
                r.OnParams(False, New ParametersRequestEventArgs(Info.ToArray()))
                For Each i In Info
                    pnl.Controls.Add(New Label With {.Text = If(i.Parameter.Description <> "", i.Parameter.Description, i.Parameter.Name), .AutoSize = True})
                    pnl.Controls.Add(i.Editor)
                Next
                Dim sb As New Button With {.Text = "Submit", .Width = 200}
                AddHandler sb.Click, Sub() Run(PrintingSystemCommand.SubmitParameters)
                pnl.Controls.Add(sb)
                Controls.Add(pnl)
            ElseIf Not ps.Created Then
                r.CreateDocument()
            End If
            Dim bar As New ToolStrip
            For Each c In {PrintingSystemCommand.Print, PrintingSystemCommand.ClosePreview}
                If ps.GetCommandVisibility(c) = CommandVisibility.None Then Continue For
                Dim cmd = c
                bar.Items.Add(If(c = PrintingSystemCommand.Print, "Print", "Close"), Nothing, Sub() Run(cmd))
            Next
            bar.Items.Add(Count)
            Controls.Add(bar)
            ps.Preview = Me
            AddHandler FormClosed, Sub() If ps.Preview Is Me Then ps.Preview = Nothing
            ShowPages()
        End Sub
        Private Sub Run(cmd As PrintingSystemCommand)
            Try
                R.PrintingSystem.ExecCommand(cmd)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub
        Private Sub ShowPages()
            Viewer.ShowPages()
            Count.Text = R.PrintingSystem.Pages.Count & " page(s)"
        End Sub
        ''' Reads the editors into the parameters, lets the report refetch, and rebuilds the pages.
        Friend Sub Submit()
            For Each i In Info
                Dim p = i.Parameter
                If TypeOf i.Editor Is DateTimePicker Then
                    p.Value = CType(i.Editor, DateTimePicker).Value.Date
                ElseIf TypeOf i.Editor Is CheckBox Then
                    p.Value = CType(i.Editor, CheckBox).Checked
                Else
                    Dim t = {GetType(String), GetType(Date), GetType(Short), GetType(Integer), GetType(Long), GetType(Single), GetType(Double), GetType(Decimal), GetType(Boolean)}(p.ParameterType)
                    Try
                        p.Value = Convert.ChangeType(i.Editor.Text, t)
                    Catch
                        p.Value = i.Editor.Text
                    End Try
                End If
            Next
            R.OnParams(True, New ParametersRequestEventArgs(Info.ToArray()))
            R.BuildDocument()
            ShowPages()
        End Sub
    End Class
End Namespace
