' Stand-in for the maker's data library: one row of a table loaded by criteria or new, written back by Update.
Imports MySqlConnector
Imports Fennoren.Win.DShopaid.Helper

Namespace Fennoren.DShopaid
    Public Class NotFoundException : Inherits Exception
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class
    Public Class reportssprintsettingNotFoundException : Inherits NotFoundException
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class
    Public Class reportssprintsettingsCustomizedNotFoundException : Inherits NotFoundException
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class
End Namespace

Namespace Fennoren.DShopaid.Data4Sql
    ''' <summary>A row of one table: loaded by criteria or new, written back by Update.</summary>
    Public MustInherit Class TableRow
        Protected Row As DataRow
        Private ReadOnly Con As IDbConnection
        Private ReadOnly Trans As IDbTransaction
        Private ReadOnly IsNew As Boolean
        Private ReadOnly Table As String
        Private ReadOnly Keys() As String

        Protected Sub New(ByVal Table As String, ByVal Keys() As String, ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction)
            Me.Table = Table : Me.Keys = Keys : Me.Con = If(Con, Util.UserCon) : Me.Trans = Trans
            IsNew = Criteria Is Nothing
            Dim Rows As DataRowCollection = Util.GetDataSet4Query("Select * From " & Table & " Where " & If(IsNew, "1=0", Criteria), Me.Con, Trans).Tables(0).Rows
            If IsNew Then
                Row = Rows.Add()
            ElseIf Rows.Count = 0 Then
                Throw NotFound(Table & " not found: " & Criteria)
            Else
                Row = Rows(0)
            End If
        End Sub

        Protected Overridable Function NotFound(ByVal Message As String) As Exception
            Return New NotFoundException(Message)
        End Function

        Protected Property Item(ByVal Column As String) As Object
            Get
                Return If(IsDBNull(Row(Column)), Nothing, Row(Column))
            End Get
            Set(ByVal Value As Object)
                Row(Column) = If(Value, DBNull.Value)
            End Set
        End Property

        ''' <summary>Inserts a new row, or updates the loaded one where its key had its loaded values.</summary>
        Public Sub Update()
            Dim Cmd As New MySqlCommand("", DirectCast(Con, MySqlConnection), DirectCast(Trans, MySqlTransaction))
            Dim Names As New List(Of String)
            For Each Col As DataColumn In Row.Table.Columns
                Names.Add(Col.ColumnName)
                Cmd.Parameters.AddWithValue("@v" & Col.Ordinal, Row(Col))
            Next
            If IsNew Then
                Cmd.CommandText = "Insert Into " & Table & " (" & String.Join(",", Names) & ") Values (" & String.Join(",", Names.ConvertAll(Function(N) "@v" & Row.Table.Columns(N).Ordinal)) & ")"
            Else
                Cmd.CommandText = "Update " & Table & " Set " & String.Join(",", Names.ConvertAll(Function(N) N & "=@v" & Row.Table.Columns(N).Ordinal)) &
                    " Where " & String.Join(" And ", Array.ConvertAll(Keys, Function(K) K & "=@k" & K))
                For Each K As String In Keys
                    Cmd.Parameters.AddWithValue("@k" & K, Row(K, DataRowVersion.Original))
                Next
            End If
            Cmd.ExecuteNonQuery()
            Row.AcceptChanges()
        End Sub
    End Class

    ''' <summary>A row of a settings or layout table, keyed by report, select mode and setting number.</summary>
    Public MustInherit Class SettingKeyRow : Inherits TableRow
        Protected Sub New(ByVal Table As String, ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction)
            MyBase.New(Table, {"Reportid", "Selectmode", "SettingNo"}, Criteria, Con, Trans)
        End Sub
        Public Property Reportid As Object
            Get
                Return Item("Reportid")
            End Get
            Set(ByVal Value As Object)
                Item("Reportid") = Value
            End Set
        End Property
        Public Property Selectmode As Object
            Get
                Return Item("Selectmode")
            End Get
            Set(ByVal Value As Object)
                Item("Selectmode") = Value
            End Set
        End Property
        Public Property SettingNo As Object
            Get
                Return Item("SettingNo")
            End Get
            Set(ByVal Value As Object)
                Item("SettingNo") = Value
            End Set
        End Property
    End Class

    ''' <summary>The columns shared by the two print settings tables.</summary>
    Public MustInherit Class SettingRow : Inherits SettingKeyRow
        Protected Sub New(ByVal Table As String, ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction)
            MyBase.New(Table, Criteria, Con, Trans)
        End Sub
        Public Property SettingName As Object
            Get
                Return Item("SettingName")
            End Get
            Set(ByVal Value As Object)
                Item("SettingName") = Value
            End Set
        End Property
        Public Property IsDefault As Object
            Get
                Return Item("IsDefault")
            End Get
            Set(ByVal Value As Object)
                Item("IsDefault") = Value
            End Set
        End Property
        Public Property HeaderMessage1 As Object
            Get
                Return Item("HeaderMessage1")
            End Get
            Set(ByVal Value As Object)
                Item("HeaderMessage1") = Value
            End Set
        End Property
        Public Property HeaderMessage2 As Object
            Get
                Return Item("HeaderMessage2")
            End Get
            Set(ByVal Value As Object)
                Item("HeaderMessage2") = Value
            End Set
        End Property
        Public Property HeaderMessage3 As Object
            Get
                Return Item("HeaderMessage3")
            End Get
            Set(ByVal Value As Object)
                Item("HeaderMessage3") = Value
            End Set
        End Property
        Public Property FooterMessage1 As Object
            Get
                Return Item("FooterMessage1")
            End Get
            Set(ByVal Value As Object)
                Item("FooterMessage1") = Value
            End Set
        End Property
        Public Property FooterMessage2 As Object
            Get
                Return Item("FooterMessage2")
            End Get
            Set(ByVal Value As Object)
                Item("FooterMessage2") = Value
            End Set
        End Property
        Public Property FooterMessage3 As Object
            Get
                Return Item("FooterMessage3")
            End Get
            Set(ByVal Value As Object)
                Item("FooterMessage3") = Value
            End Set
        End Property
    End Class

    Public Class reportssprintsetting : Inherits SettingRow
        Public Sub New(ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Lock As Boolean)
            MyBase.New("reportssprintsettings", Criteria, Con, Trans)
        End Sub
        Protected Overrides Function NotFound(ByVal Message As String) As Exception
            Return New reportssprintsettingNotFoundException(Message)
        End Function
    End Class

    Public Class reportssprintsettingsCustomized : Inherits SettingRow
        Public Sub New(ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Lock As Boolean)
            MyBase.New("reportssprintsettingscustomized", Criteria, Con, Trans)
        End Sub
        Public Sub New(ByVal Con As IDbConnection, ByVal Trans As IDbTransaction)
            MyBase.New("reportssprintsettingscustomized", Nothing, Con, Trans)
        End Sub
        Protected Overrides Function NotFound(ByVal Message As String) As Exception
            Return New reportssprintsettingsCustomizedNotFoundException(Message)
        End Function
        ''' <summary>The highest setting number of the report and select mode, 0 when it has none.</summary>
        Public Shared Function GetLastSettingNo(ByVal Reportid As Integer, ByVal Selectmode As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction) As Integer
            Dim Cmd As New MySqlCommand("Select Coalesce(Max(SettingNo), 0) From reportssprintsettingscustomized Where Reportid = @Reportid And Selectmode = @Selectmode",
                                        DirectCast(If(Con, Util.UserCon), MySqlConnection), DirectCast(Trans, MySqlTransaction))
            Cmd.Parameters.AddWithValue("@Reportid", Reportid)
            Cmd.Parameters.AddWithValue("@Selectmode", Selectmode)
            Return CInt(Cmd.ExecuteScalar())
        End Function
    End Class

    ''' <summary>The columns shared by the two layout tables.</summary>
    Public MustInherit Class DesignRow : Inherits SettingKeyRow
        Protected Sub New(ByVal Table As String, ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction)
            MyBase.New(Table, Criteria, Con, Trans)
        End Sub
        Public Property Design As Object
            Get
                Return Item("Design")
            End Get
            Set(ByVal Value As Object)
                Item("Design") = Value
            End Set
        End Property
    End Class

    Public Class reportsprintdesign : Inherits DesignRow
        Public Sub New(ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Lock As Boolean)
            MyBase.New("reportsprintdesign", Criteria, Con, Trans)
        End Sub
    End Class

    Public Class reportsprintdesignCustomized : Inherits DesignRow
        Public Sub New(ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Lock As Boolean)
            MyBase.New("reportsprintdesigncustomized", Criteria, Con, Trans)
        End Sub
        Public Sub New(ByVal Con As IDbConnection, ByVal Trans As IDbTransaction)
            MyBase.New("reportsprintdesigncustomized", Nothing, Con, Trans)
        End Sub
    End Class

    Public Class ReportAction : Inherits TableRow
        Public Sub New(ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Lock As Boolean)
            MyBase.New("reportaction", {"Reportid", "Selectmode"}, Criteria, Con, Trans)
        End Sub
        Public ReadOnly Property Reportid As Object
            Get
                Return Item("Reportid")
            End Get
        End Property
        Public ReadOnly Property Selectmode As Object
            Get
                Return Item("Selectmode")
            End Get
        End Property
        Public ReadOnly Property ProcName As Object
            Get
                Return Item("ProcName")
            End Get
        End Property
        Public ReadOnly Property PrintId As Object
            Get
                Return Item("PrintId")
            End Get
        End Property
        Public ReadOnly Property SummaryRowsVisible As Object
            Get
                Return Item("SummaryRowsVisible")
            End Get
        End Property
        Public ReadOnly Property PrintCountTable As Object
            Get
                Return Item("PrintCountTable")
            End Get
        End Property
    End Class

    Public Class ReportsSetting : Inherits TableRow
        Public Sub New(ByVal Criteria As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Lock As Boolean)
            MyBase.New("reportssettings", {"Reportid"}, Criteria, Con, Trans)
        End Sub
        Public ReadOnly Property ReportId As Object
            Get
                Return Item("Reportid")
            End Get
        End Property
        Public ReadOnly Property ReportTitle As Object
            Get
                Return Item("ReportTitle")
            End Get
        End Property
    End Class

    Public Class BankChallanPrintInfo : Inherits TableRow
        Public Sub New(ByVal Con As IDbConnection, ByVal Trans As IDbTransaction)
            MyBase.New("bankchallanprintinfo", {}, Nothing, Con, Trans)
        End Sub
        Public Property ChequePresentedDate As Object
            Get
                Return Item("ChequePresentedDate")
            End Get
            Set(ByVal Value As Object)
                Item("ChequePresentedDate") = Value
            End Set
        End Property
    End Class
End Namespace
