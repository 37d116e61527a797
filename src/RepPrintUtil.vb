' Starts a report print on its own thread so the caller is not blocked. PrintFromSettings builds a
' RepPrintUtility from the caller's arguments and passes the selected-bill text only for report
' 277. For a few reports it copies a month value from the first parameter grid, then runs
' WindowsPrint on a new STA thread. Errors raised while setting this up are shown in a message box
' instead of being thrown.
Imports FarPoint.Win.Spread
Imports Fennoren.Win.DShopaid.Helper
Public Class RepPrintUtil
    ''' <summary>
    ''' Kept per instance and used only to give each print thread a distinct name, counting up from
    ''' 0.
    ''' </summary>
    Dim nCount As Long

    Public Sub PrintFromSettings _
    (ByVal ParamColl As MyParameterCollection, ByVal reportid As Integer, ByVal selectmode As String, _
    ByVal SettingName As String, ByVal PrintMode As WINPRINTMODE, _
    ByVal PrinterName As String, _
    ByVal WithPreview As Boolean, _
    Optional ByVal PrintCntCriteria As String = "", Optional ByVal TCon As IDbConnection = Nothing, _
     Optional ByVal sprparams1 As FpSpread = Nothing, Optional ByVal sprparams2 As FpSpread = Nothing, _
     Optional ByVal sprparams3 As FpSpread = Nothing, Optional ByVal StrXml As String = "", _
     Optional ByVal SelectedBillPrint As String = "")
        Try
            Dim RepPrintUtility As RepPrintUtility
            If reportid = 277 Then 'Consignee bill
                RepPrintUtility = New RepPrintUtility(ParamColl, reportid, selectmode, SettingName, PrintMode, PrinterName, _
                                                      WithPreview, PrintCntCriteria, TCon, sprparams1, sprparams2, sprparams3, _
                                                      StrXml, SelectedBillPrint)
            Else
                RepPrintUtility = New RepPrintUtility(ParamColl, reportid, selectmode, SettingName, PrintMode, PrinterName, _
                                                      WithPreview, PrintCntCriteria, TCon, sprparams1, sprparams2, sprparams3, _
                                                      StrXml)
            End If
            If reportid = 296 Or reportid = 31 Or reportid = 44 Or reportid = 198 Then
                ' Takes the text at row 0, column 1 of the first parameter grid's active sheet.
                RepPrintUtility.month = sprparams1.ActiveSheet.Cells(0, 1).Text
            End If
            Dim printstart As New Threading.ThreadStart(AddressOf RepPrintUtility.WindowsPrint)
            Dim printthread As New System.Threading.Thread(printstart)
            printthread.Name = nCount
            printthread.Priority = Threading.ThreadPriority.Highest
            ' The apartment state has to be set before Start, because it cannot be changed once
            ' the thread is running.
            printthread.SetApartmentState(Threading.ApartmentState.STA)
            nCount += 1
            printthread.Start()
        Catch ex As Exception
            MessageBox.Show(FormatErrorMessage(ex), msgheader, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
