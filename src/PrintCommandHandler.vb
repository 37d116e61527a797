''' <summary>
''' Counts prints made from a DevExpress print preview by adding one to a PrintCount column in a
''' database table. The printing system asks CanHandleCommand, then calls HandleCommand, which
''' repeats the same test. As a result, only the Print and PrintDirect commands reach the update,
''' which reads its table and row filter from the PrintParams given to the constructor.
''' </summary>
Public Class PrintCommandHandler
    Implements DevExpress.XtraPrinting.Native.ICommandHandler

    Private Params As PrintParams
    Public Sub New(ByVal Params As PrintParams)
        Me.Params = Params
    End Sub
    Public Overridable Sub HandleCommand(ByVal command As DevExpress.XtraPrinting.PrintingSystemCommand, ByVal args() As Object, ByVal PrintCont As DevExpress.XtraPrinting.Control.PrintControl, ByRef handled As Boolean) Implements DevExpress.XtraPrinting.Native.ICommandHandler.HandleCommand
        If Not CanHandleCommand(command, PrintCont) Then 'It is done to handle Fast print also (using print toolbar button)
            Return
        End If
        ' handled is left False, so the printing system still carries out the print itself after
        ' the count is raised.
        UpdatePrintCount()
    End Sub

    Private Sub UpdatePrintCount()
        ' If either setting is empty, no counting is configured, so the method returns before
        ' opening any connection.
        If Params.PrintCountTable = "" Or Params.PrintCountCriteria = "" Then Return
        Dim Con As IDbConnection = Util.GetConnection()
        Con.Open()
        Try
            Util.Update(Params.PrintCountTable, "PrintCount=PrintCount+1", Con, Nothing, Params.PrintCountCriteria, Nothing)
        Finally
            Con.Close()
        End Try
    End Sub

    Public Overridable Function CanHandleCommand(ByVal command As DevExpress.XtraPrinting.PrintingSystemCommand, ByVal PrintCont As DevExpress.XtraPrinting.Control.PrintControl) As Boolean Implements DevExpress.XtraPrinting.Native.ICommandHandler.CanHandleCommand
        If (command = DevExpress.XtraPrinting.PrintingSystemCommand.Print OrElse command = DevExpress.XtraPrinting.PrintingSystemCommand.PrintDirect) Then
            Return True
        End If
        Return False
    End Function
End Class
