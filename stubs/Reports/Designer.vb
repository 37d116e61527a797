' Stand-in for the DevExpress report designer (XtraReports.UserDesigner): a tree of bands and controls, a property grid and the commands this program calls.
Imports DevExpress.XtraReports.UI

Namespace DevExpress.XtraReports.UserDesigner
    Public Enum ReportCommand
        None
        NewReport
        NewReportWizard
        OpenFile
        SaveFile
        SaveFileAs
        Closing
        EditQuery
        ShowPreviewTab
        Delete
    End Enum
    Public Enum CommandVisibility
        None
        All
    End Enum
    Public Enum ReportState
        None
        Opened
        Changed
        Saved
    End Enum
    Public Interface ICommandHandler
        Sub HandleCommand(command As ReportCommand, args() As Object, ByRef handled As Boolean)
        Function CanHandleCommand(command As ReportCommand) As Boolean
    End Interface
    Public Class DesignerLoadedEventArgs
        Inherits EventArgs
    End Class

    Public Class XRDesignPanel
        Inherits UserControl
        Private _rep As XtraReport
        Private ReadOnly Handlers As New List(Of ICommandHandler)
        Private ReadOnly Buttons As New Dictionary(Of ReportCommand, ToolStripItem)
        Private ReadOnly Tree As New TreeView With {.Dock = DockStyle.Top, .Height = 260, .HideSelection = False}
        Private ReadOnly Grid As New PropertyGrid With {.Dock = DockStyle.Fill}
        Private ReadOnly Canvas As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize}
        Public Property ReportState As ReportState

        Public Sub New()
            Dim bar As New ToolStrip, left As New Panel With {.Dock = DockStyle.Left, .Width = 330}
            Dim view As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.DarkGray}
            Dim cmds = {ReportCommand.SaveFile, ReportCommand.SaveFileAs, ReportCommand.ShowPreviewTab, ReportCommand.Delete}, names = {"Save", "Save As", "Preview", "Delete"}
            For i = 0 To cmds.Length - 1
                Dim cmd = cmds(i)
                Buttons(cmd) = bar.Items.Add(names(i), Nothing, Sub() Run(cmd))
            Next
            bar.Items.Add("Add Label", Nothing, Sub() AddLabel())
            left.Controls.Add(Grid) : left.Controls.Add(Tree)
            view.Controls.Add(Canvas)
            Controls.Add(view) : Controls.Add(New Splitter With {.Dock = DockStyle.Left}) : Controls.Add(left) : Controls.Add(bar)
            AddHandler Tree.AfterSelect, Sub() Grid.SelectedObject = Tree.SelectedNode?.Tag
            AddHandler Grid.PropertyValueChanged, Sub() Changed()
        End Sub

        Public ReadOnly Property Report As XtraReport
            Get
                Return _rep
            End Get
        End Property
        Public Sub OpenReport(report As XtraReport)
            _rep = report
            ReportState = ReportState.Opened
            Refill()
            report.OnDesignerLoaded(New DesignerLoadedEventArgs())
        End Sub
        Public Sub CloseReport()
            _rep = Nothing
            Tree.Nodes.Clear() : Grid.SelectedObject = Nothing : Canvas.Image = Nothing
            ReportState = ReportState.None
        End Sub
        Public Sub SetCommandVisibility(command As ReportCommand, visibility As CommandVisibility)
            ' Only Save, Save As, Preview and Delete have buttons, so any other command is
            ' silently ignored here; DevExpress shows or hides the UI items of any command.
            If Buttons.ContainsKey(command) Then Buttons(command).Visible = visibility <> CommandVisibility.None
        End Sub
        Public Sub AddCommandHandler(handler As ICommandHandler)
            Handlers.Add(handler)
        End Sub

        ''' Runs a command as its button would: the handlers first, then the built-in action unless
        ''' one handled it. Returns False when the user cancelled (closing with unsaved changes).
        Public Function ExecCommand(command As ReportCommand) As Boolean
            Dim handled As Boolean
            For Each h In Handlers.ToArray()
                If h.CanHandleCommand(command) Then h.HandleCommand(command, Nothing, handled)
                If handled Then Return True
            Next
            If _rep Is Nothing Then Return True
            ' NewReport, NewReportWizard, OpenFile and EditQuery have no built-in action here and
            ' do nothing unless a handler takes them; DevExpress acts on them, e.g. OpenFile opens
            ' a file dialog.
            Select Case command
                ' Both always show a dialog here; in DevExpress SaveFile writes straight to the
                ' report's current file once it has one.
                Case ReportCommand.SaveFile, ReportCommand.SaveFileAs
                    Using d As New SaveFileDialog With {.Filter = "Report layout|*.repx", .FileName = _rep.Name & ".repx"}
                        If d.ShowDialog(Me) <> DialogResult.OK Then Return False
                        _rep.SaveLayout(d.FileName)
                        ReportState = ReportState.Saved
                    End Using
                Case ReportCommand.ShowPreviewTab
                    _rep.PrintingSystem.Pages.Clear() : _rep.PrintingSystem.Created = False
                    ' This opens a separate modal preview window, where DevExpress switches to the
                    ' designer's own preview tab.
                    _rep.ShowPreviewDialog()
                Case ReportCommand.Delete
                    Dim c = TryCast(Grid.SelectedObject, XRControl)
                    If c IsNot Nothing AndAlso c.Parent IsNot Nothing Then c.Parent.Controls.Remove(c) : Changed(True)
                Case ReportCommand.Closing
                    If ReportState = ReportState.Changed Then
                        Select Case MessageBox.Show("The report has changed. Save it?", "Report Designer", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Case DialogResult.Cancel : Return False
                            Case DialogResult.Yes : Return ExecCommand(ReportCommand.SaveFile)
                        End Select
                    End If
            End Select
            Return True
        End Function

        Private Sub Run(cmd As ReportCommand)
            Try
                ExecCommand(cmd)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Report Designer", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub
        Private Sub AddLabel()
            Dim c = TryCast(Grid.SelectedObject, XRControl)
            If c Is Nothing OrElse TypeOf c Is XtraReportBase OrElse TypeOf c Is XRTable OrElse TypeOf c Is XRTableRow Then Return
            c.Controls.Add(New XRLabel With {.Name = "label" & (c.Controls.Count + 1), .Text = "Label"})
            Changed(True)
        End Sub
        Private Sub Changed(Optional rebuild As Boolean = False)
            ReportState = ReportState.Changed
            If rebuild Then Refill() Else Redraw()
            If Tree.SelectedNode IsNot Nothing Then Tree.SelectedNode.Text = Tree.SelectedNode.Tag.ToString()
        End Sub
        Private Sub Refill()
            Tree.Nodes.Clear()
            If _rep Is Nothing Then Return
            Dim root = Tree.Nodes.Add(_rep.ToString())
            root.Tag = _rep
            AddNodes(root, _rep)
            root.ExpandAll()
            Tree.SelectedNode = root
            Redraw()
        End Sub
        Private Sub AddNodes(n As TreeNode, c As XRControl)
            For Each k As XRControl In c.Controls
                Dim kn = n.Nodes.Add(k.ToString())
                kn.Tag = k
                AddNodes(kn, k)
            Next
        End Sub
        Private Sub Redraw()
            If _rep Is Nothing Then Return
            Canvas.Image?.Dispose()
            Canvas.Image = New DocBuilder(_rep).DesignPage().ToBitmap()
        End Sub
    End Class

    Public Class XRDesignFormEx
        Inherits Form
        Public ReadOnly Property DesignPanel As New XRDesignPanel With {.Dock = DockStyle.Fill}
        Public Sub New()
            Text = "Report Designer" : Width = 1100 : Height = 750 : StartPosition = FormStartPosition.CenterScreen
            Controls.Add(DesignPanel)
        End Sub
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If Not DesignPanel.ExecCommand(ReportCommand.Closing) Then e.Cancel = True
            MyBase.OnFormClosing(e)
        End Sub
    End Class
End Namespace
