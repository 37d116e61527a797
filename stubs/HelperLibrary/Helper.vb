' Stand-in for the maker's helper library, working against MariaDB: only the members this program calls.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports MySqlConnector
Imports FarPoint.Win.Spread

Namespace Fennoren.Win.DShopaid.Helper

    Public Enum ErrorMsgFormat
        Notify
        [Long]
        Detailed
        MessageAllwithHeader
        TechnicalAndFriendly
    End Enum

    Public Enum OPTIONGROUP
        APPLICATIONS = 1
    End Enum

    Public Enum ORIENTATION
        VERTICAL
        HORIZONTAL
    End Enum

    Public Class MyParameter
        Public ParameterName As String
        Public parameterValue As Object
        Public Sub New(ByVal Name As String, ByVal Value As Object)
            ParameterName = Name
            parameterValue = Value
        End Sub
    End Class

    Public Class MyParameterCollection
        Inherits List(Of MyParameter)
    End Class

    Public Module modFTP
        Public msgheader As String = "Report Print"
        Public Function FormatErrorMessage(ByVal Ex As Exception) As String
            Return Util.FormatErrorMessage(Ex)
        End Function
    End Module

    Public Module MyForms
        Public FSpreadList As New Form
    End Module

    Public Class Secure
        Public Class OrgInfo
            Public OrganizationName, AddressLine1, AddressLine2, AddressLine3, LicenseNo As String
            Public PackageId As Integer
            Public PrintCompanyInfo As Boolean
        End Class

        ''' <summary>The organisation row of the database.</summary>
        Public Function GetOrgInformation(ByVal Con As IDbConnection) As OrgInfo
            Dim Row As DataRow = Util.GetDataSet4Query("Select * From organisation Order By OrgId Limit 1", Con, Nothing).Tables(0).Rows(0)
            Dim Org As New OrgInfo
            Org.OrganizationName = Row("OrganizationName").ToString
            Org.AddressLine1 = Row("AddressLine1").ToString
            Org.AddressLine2 = Row("AddressLine2").ToString
            Org.AddressLine3 = Row("AddressLine3").ToString
            Org.LicenseNo = Row("LicenseNo").ToString
            Org.PackageId = CInt(Row("PackageId"))
            Org.PrintCompanyInfo = CInt(Row("PrintCompanyInfo")) <> 0
            Return Org
        End Function
    End Class

    Public Class CalcUtil
        ''' <summary>The organisation's name followed by its three address lines.</summary>
        Public Shared Function GetOrganizationDetails(ByVal Con As IDbConnection, ByVal Trans As IDbTransaction) As String()
            Dim Org As Secure.OrgInfo = New Secure().GetOrgInformation(If(Con, Util.UserCon))
            Return New String() {Org.OrganizationName, Org.AddressLine1, Org.AddressLine2, Org.AddressLine3}
        End Function
    End Class

    Public Class Util
        Public Const WS_SHOW_IN_MSGBOX As ErrorMsgFormat = ErrorMsgFormat.Notify
        Public Shared AppPath, ServerIP, Database, DbUser, DbPassword, UserName, LoginName As String
        Public Shared TerminalNo, RoleID, PackageId As Integer
        Public Shared UserCon As IDbConnection
        Public Shared IsShowing, PrintCompanyInfo As Boolean
        Public Shared OrgName, LicenseNo As String
        Public Shared OrgAddress() As String

        Public Shared Sub SaveOrgDetails(ByVal Org As Secure.OrgInfo)
            OrgName = Org.OrganizationName
            OrgAddress = New String() {Org.AddressLine1, Org.AddressLine2, Org.AddressLine3}
            LicenseNo = Org.LicenseNo
            PackageId = Org.PackageId
            PrintCompanyInfo = Org.PrintCompanyInfo
        End Sub

        ''' <summary>A new, closed connection to the database that ServerIP and Database name.</summary>
        Public Shared Function GetConnection() As IDbConnection
            Return New MySqlConnection("Server=" & ServerIP & ";Database=" & Database & ";User ID=" & DbUser & ";Password=" & DbPassword &
                ";SslMode=None;AllowUserVariables=True;ConvertZeroDateTime=True;AllowZeroDateTime=False;TreatTinyAsBoolean=False")
        End Function

        Public Shared Function GetCommand() As IDbCommand
            Return New MySqlCommand
        End Function

        Public Shared Function GetDataAdapter() As IDbDataAdapter
            Return New MySqlDataAdapter
        End Function

        Public Shared Function GetParameter() As IDbDataParameter
            Return New MySqlParameter
        End Function

        Public Shared Function GetCommandBuilder(ByVal Adapter As IDbDataAdapter) As DbCommandBuilder
            Return New MySqlCommandBuilder(DirectCast(Adapter, MySqlDataAdapter))
        End Function

        Private Shared Function NewCommand(ByVal Sql As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction) As MySqlCommand
            Return New MySqlCommand(Sql, DirectCast(If(Con, UserCon), MySqlConnection), DirectCast(Trans, MySqlTransaction))
        End Function

        Private Shared Function Fill(ByVal Cmd As MySqlCommand) As DataSet
            Dim Ds As New DataSet
            Call New MySqlDataAdapter(Cmd).Fill(Ds)
            Return Ds
        End Function

        Public Shared Function GetDataSet4Query(ByVal Sql As String, ByVal Trans As IDbTransaction) As DataSet
            Return GetDataSet4Query(Sql, UserCon, Trans)
        End Function

        ''' <summary>
        ''' Runs the query; "SP_Help name" is answered from the catalog: table 0 names the procedure,
        ''' table 1 lists its parameters (Parameter_Name with "@", Type).
        ''' </summary>
        Public Shared Function GetDataSet4Query(ByVal Sql As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction) As DataSet
            ' Only stored routines are found here, with just Name and Type in table 0 and each
            ' parameter's name and type in table 1. SQL Server's sp_help also describes tables and
            ' other objects, and it returns more columns, such as owner, creation time, length,
            ' precision, scale and collation. It also reports an unknown object as a server error,
            ' not as an ArgumentException.
            Dim Help As Match = Regex.Match(Sql, "^\s*SP_Help\s+(\S+)\s*$", RegexOptions.IgnoreCase)
            If Not Help.Success Then Return Fill(NewCommand(Sql, Con, Trans))
            Dim Cmd As MySqlCommand = NewCommand("Select ROUTINE_NAME As Name, 'stored procedure' As Type From information_schema.ROUTINES Where ROUTINE_SCHEMA = Database() And ROUTINE_NAME = @Name;" &
                "Select Concat('@', PARAMETER_NAME) As Parameter_Name, DATA_TYPE As Type From information_schema.PARAMETERS Where SPECIFIC_SCHEMA = Database() And SPECIFIC_NAME = @Name And PARAMETER_NAME Is Not Null Order By ORDINAL_POSITION", Con, Trans)
            Cmd.Parameters.AddWithValue("@Name", Help.Groups(1).Value)
            Dim Ds As DataSet = Fill(Cmd)
            If Ds.Tables(0).Rows.Count = 0 Then Throw New ArgumentException("The object '" & Help.Groups(1).Value & "' does not exist in database '" & Database & "'.")
            Return Ds
        End Function

        Private Shared Function ProcCommand(ByVal Name As String, ByVal Params As MyParameterCollection, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction) As MySqlCommand
            Dim Cmd As MySqlCommand = NewCommand(Name, Con, Trans)
            Cmd.CommandType = CommandType.StoredProcedure
            If Params IsNot Nothing Then
                For Each P As MyParameter In Params
                    Cmd.Parameters.AddWithValue("@" & P.ParameterName.TrimStart("@"c), If(P.parameterValue, DBNull.Value))
                Next
            End If
            Return Cmd
        End Function

        Public Shared Function GetDataSet4SP(ByVal Name As String, ByVal Params As MyParameterCollection, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction) As DataSet
            Return Fill(ProcCommand(Name, Params, Con, Trans))
        End Function

        Public Shared Sub ExecuteSP(ByVal Name As String, ByVal Params As MyParameterCollection, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction)
            ProcCommand(Name, Params, Con, Trans).ExecuteNonQuery()
        End Sub

        Public Shared Sub Update(ByVal Table As String, ByVal SetValues As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Criteria As String, ByVal Extra As Object)
            NewCommand("Update " & Table & " Set " & SetValues & " Where " & Criteria, Con, Trans).ExecuteNonQuery()
        End Sub

        Public Shared Sub Delete(ByVal Table As String, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Criteria As String)
            NewCommand("Delete From " & Table & " Where " & Criteria, Con, Trans).ExecuteNonQuery()
        End Sub

        ''' <summary>The database server's date and time.</summary>
        Public Shared Function GetDate(ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Extra As String) As Date
            Return CDate(NewCommand("Select Now()", Con, Trans).ExecuteScalar())
        End Function

        ''' <summary>The option's value as text, "0" when the option is not set.</summary>
        Public Shared Function GetOptionParameter(ByVal Group As Object, ByVal Name As String, ByVal Flag1 As Boolean, ByVal Flag2 As Boolean, ByVal Con As IDbConnection, ByVal Trans As IDbTransaction, ByVal Extra As Object) As String
            Dim Cmd As MySqlCommand = NewCommand("Select OptionValue From optionparameters Where OptionGroup = @Group And OptionName = @Name", Con, Trans)
            Cmd.Parameters.AddWithValue("@Group", CInt(Group))
            Cmd.Parameters.AddWithValue("@Name", Name)
            Dim Value As Object = Cmd.ExecuteScalar()
            Return If(Value Is Nothing OrElse IsDBNull(Value), "0", Value.ToString)
        End Function

        Public Shared Function FormatErrorMessage(ByVal Ex As Exception, Optional ByVal Format As ErrorMsgFormat = ErrorMsgFormat.Detailed) As String
            Dim Text As String = Ex.Message
            If Format <> ErrorMsgFormat.Notify Then
                Dim Inner As Exception = Ex.InnerException
                While Inner IsNot Nothing
                    Text &= vbCrLf & Inner.Message
                    Inner = Inner.InnerException
                End While
            End If
            Return Text
        End Function

        Public Shared Function FormatDateParameter(ByVal Value As Object) As String
            Return Microsoft.VisualBasic.Format(CDate(Value), "yyyy-MM-dd HH:mm:ss")
        End Function

        Private Shared ReadOnly Ones() As String = {"", "One", "Two", "Three", "Four", "Five", "Six", "Seven", "Eight", "Nine", "Ten", "Eleven", "Twelve",
            "Thirteen", "Fourteen", "Fifteen", "Sixteen", "Seventeen", "Eighteen", "Nineteen"}
        Private Shared ReadOnly Tens() As String = {"", "", "Twenty", "Thirty", "Forty", "Fifty", "Sixty", "Seventy", "Eighty", "Ninety"}

        Private Shared Function Words(ByVal N As Long) As String
            If N < 20 Then Return Ones(CInt(N))
            If N < 100 Then Return Trim(Tens(CInt(N \ 10)) & " " & Ones(CInt(N Mod 10)))
            If N < 1000 Then Return Trim(Ones(CInt(N \ 100)) & " Hundred " & Words(N Mod 100))
            If N < 100000 Then Return Trim(Words(N \ 1000) & " Thousand " & Words(N Mod 1000))
            If N < 10000000 Then Return Trim(Words(N \ 100000) & " Lakh " & Words(N Mod 100000))
            Return Trim(Words(N \ 10000000) & " Crore " & Words(N Mod 10000000))
        End Function

        ''' <summary>The amount in words, e.g. 1234.50 gives "One Thousand Two Hundred Thirty Four and Fifty Paise Only".</summary>
        Public Shared Function AmountInWords(ByVal Amount As Object) As String
            Dim Value As Decimal = Math.Round(CDec(Val(Amount)), 2)
            Dim Whole As Long = CLng(Fix(Value))
            Dim Paise As Integer = CInt((Value - Whole) * 100)
            Dim Text As String = If(Whole = 0, "Zero", Words(Whole))
            If Paise > 0 Then Text &= " and " & Words(Paise) & " Paise"
            Return Text & " Only"
        End Function

        ''' <summary>Highlights the active cell of the grid that has the focus.</summary>
        Public Shared Sub SetFocusIndicator(ByVal Spread As FpSpread)
            Spread.RetainSelectionBlock = True
        End Sub

        Public Shared Sub ReSetFocusIndicator(ByVal Spread As FpSpread)
            Spread.RetainSelectionBlock = False
        End Sub

        ''' <summary>Enter moves across a row (HORIZONTAL) or down a column (VERTICAL).</summary>
        Public Shared Sub SetCursorMovementForSpread(ByVal Spread As FpSpread, ByVal Direction As ORIENTATION)
            Spread.EnterMovesAcross = (Direction = ORIENTATION.HORIZONTAL)
        End Sub

        Public Sub TB_CenterFormInMDI(ByVal Parent As Form, ByVal Child As Form)
            If Parent Is Nothing OrElse Child.WindowState = FormWindowState.Maximized Then Return
            Dim Area As Size = Parent.ClientSize
            Child.Location = New Point(Math.Max(0, (Area.Width - Child.Width) \ 2), Math.Max(0, (Area.Height - Child.Height) \ 2))
        End Sub
    End Class
End Namespace
