' Copies the text of the first column of each row in the header and footer message grids into
' string arrays, one element per row in row order. Both functions size the array from the active
' sheet's row count and then fill it. On any exception they show a detailed error box and return
' Nothing, so callers must check for Nothing.
Imports Fennoren.Win.DShopaid.Helper
Imports DevExpress.XtraEditors
Imports DRpt = DevExpress.XtraReports.UI
Imports FpSpread = FarPoint.Win.Spread
Partial Public Class ReportsPrintSettings
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Windows Form Designer generated code "

#End Region

#Region " Private Methods "

    Private Function GetHeaderMessageInfo() As String()
        Try
            ' The upper bound is RowCount - 1, so a sheet with no rows gives an empty array rather
            ' than an error.
            Dim aryHeaderMsgInfo(SpHeaderMessage.ActiveSheet.RowCount - 1) As String
            'store header message
            Dim j As Integer
            For j = 0 To SpHeaderMessage.ActiveSheet.RowCount - 1
                aryHeaderMsgInfo(j) = SpHeaderMessage.ActiveSheet.Cells(j, 0).Text
            Next
            Return aryHeaderMsgInfo
        Catch ex As Exception

            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Reached only after the Try block has thrown and the error has been shown.
        Return Nothing
    End Function

    Private Function GetFooterMessageInfo() As String()
        Try
            ' Mirrors the header function, so footer row k becomes element k.
            Dim aryFooterMsgInfo(SpFooterMessage.ActiveSheet.RowCount - 1) As String
            'store footer message
            Dim k As Integer
            For k = 0 To SpFooterMessage.ActiveSheet.RowCount - 1
                aryFooterMsgInfo(k) = SpFooterMessage.ActiveSheet.Cells(k, 0).Text
            Next
            Return aryFooterMsgInfo
        Catch ex As Exception
            XtraMessageBox.Show(Util.FormatErrorMessage(ex, ErrorMsgFormat.Detailed), MsgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return Nothing
    End Function

#End Region
End Class
