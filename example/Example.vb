' Example: plays the report screen of the sample report (Sales Register, report 101) that prints
' it from its saved setting "Standard" through RepPrintUtil.PrintFromSettings.
' Usage: mono Example.exe [preview|print] [printer] [print count criteria]
Imports Fennoren.Win.Dshopaid.WindowsReportDesigner
Imports Fennoren.Win.DShopaid.Helper
Imports FarPoint.Win.Spread

Module Example
    Sub Main(ByVal Args As String())
        Dim Preview As Boolean = Args.Length = 0 OrElse Args(0) <> "print"
        Dim Printer As String = If(Args.Length > 1, Args(1), "PDF")
        Dim Criteria As String = If(Args.Length > 2, Args(2), "BillNo <= 6")
        ' What the program's start does: the connection and the organisation.
        Util.ServerIP = "localhost" : Util.Database = "deve" : Util.DbUser = "report" : Util.DbPassword = "report"
        Util.UserName = "user1" : Util.AppPath = Environment.CurrentDirectory
        Util.UserCon = Util.GetConnection : Util.UserCon.Open()
        Util.SaveOrgDetails(New Secure().GetOrgInformation(Util.UserCon))
        ' The screen's parameters, and its parameter sheet: caption/value rows, then its button row.
        Dim Params As New MyParameterCollection
        Params.Add(New MyParameter("FromDate", "2026-01-01"))
        Params.Add(New MyParameter("ToDate", "2026-12-31"))
        Dim Sheet As FpSpread = NewSheet()
        For Each P As MyParameter In Params
            Sheet.ActiveSheet.RowCount += 1
            Sheet.ActiveSheet.Cells(Sheet.ActiveSheet.RowCount - 1, 0).Text = P.ParameterName
            Sheet.ActiveSheet.Cells(Sheet.ActiveSheet.RowCount - 1, 1).Text = P.parameterValue
        Next
        Sheet.ActiveSheet.RowCount += 1
        Sheet.ActiveSheet.Cells(Sheet.ActiveSheet.RowCount - 1, 1).CellType = New CellType.ButtonCellType
        ' Prints on a thread of its own; the process ends when that thread does.
        Dim Printing As New RepPrintUtil
        Printing.PrintFromSettings(Params, 101, "S", "Standard", WINPRINTMODE.ORIGINAL, Printer, Preview, Criteria, Nothing, Sheet, NewSheet(), NewSheet())
    End Sub

    Private Function NewSheet() As FpSpread
        Dim Spread As New FpSpread
        Spread.Sheets.Add(New SheetView)
        Spread.ActiveSheet.ColumnCount = 2
        Return Spread
    End Function
End Module
