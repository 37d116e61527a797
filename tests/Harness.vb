' Test harness: one UI thread with a message loop for the program's windows, the sample data loaded
' afresh, answers for the message boxes and modal dialogs, and reflection into the windows' members.
Imports System.Reflection
Imports System.Threading
Imports DevExpress.XtraEditors

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Harness
    Private Shared Host As Form
    Public Shared ReadOnly Messages As New List(Of String)
    Public Shared ReadOnly Answers As New Queue(Of DialogResult)
    Public Shared ReadOnly Root As String = FindRoot()

    Shared Sub New()
        ' The UI thread touches no shared member: this type is still being initialised.
        Dim Ready As New ManualResetEvent(False), Window As Form = Nothing
        Dim UiThread As New Thread(Sub()
                                       Window = New Form
                                       Dim Handle As IntPtr = Window.Handle
                                       Ready.Set()
                                       Application.Run()
                                   End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.IsBackground = True
        UiThread.Start()
        Ready.WaitOne()
        Host = Window
        XtraMessageBox.TestAnswer = Function(Text As String)
                                        Messages.Add(Text)
                                        Return If(Answers.Count > 0, Answers.Dequeue(), DialogResult.Yes)
                                    End Function
        Util.ServerIP = "localhost" : Util.Database = "deve" : Util.DbUser = "report" : Util.DbPassword = "report"
        Util.UserName = "user1" : Util.AppPath = Environment.CurrentDirectory
    End Sub

    Private Shared Function FindRoot() As String
        Dim Dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not IO.File.Exists(IO.Path.Combine(Dir, "db", "schema.sql"))
            Dir = IO.Path.GetDirectoryName(Dir.TrimEnd("/"c))
        End While
        Return Dir
    End Function

    ''' <summary>Loads the schema and the sample report afresh and opens the program's connection.</summary>
    Public Shared Sub ResetDatabase()
        Dim P As Process = Process.Start(New ProcessStartInfo("bash", "-c ""mariadb deve < db/schema.sql && mariadb deve < tests/data/sample.sql""") With {.WorkingDirectory = Root, .UseShellExecute = False})
        P.WaitForExit()
        Assert.Equal(0, P.ExitCode)
        Messages.Clear() : Answers.Clear()
        Ui(Sub()
               If Util.UserCon IsNot Nothing Then Util.UserCon.Close()
               Util.UserCon = Util.GetConnection() : Util.UserCon.Open()
               Util.SaveOrgDetails(New Secure().GetOrgInformation(Util.UserCon))
           End Sub)
    End Sub

    Public Shared Function Query(ByVal Sql As String) As DataTable
        Using Con As IDbConnection = Util.GetConnection()
            Con.Open()
            Dim Ds As DataSet = Util.GetDataSet4Query(Sql, Con, Nothing)
            Return If(Ds.Tables.Count > 0, Ds.Tables(0), Nothing)
        End Using
    End Function

    ''' <summary>Runs the action on the UI thread; its exceptions come back here.</summary>
    Public Shared Sub Ui(ByVal Action As Action)
        Host.Invoke(Action)
    End Sub

    Public Shared Function Ui(Of T)(ByVal Func As Func(Of T)) As T
        Return DirectCast(Host.Invoke(Func), T)
    End Function

    ''' <summary>When a modal window other than the given ones opens, hands it to Answer (on the UI thread).</summary>
    Public Shared Sub WhenModal(ByVal Answer As Action(Of Form))
        Ui(Sub()
               Dim Known As New List(Of Form)(Application.OpenForms.Cast(Of Form))
               Dim Poll As New Windows.Forms.Timer With {.Interval = 100}
               AddHandler Poll.Tick, Sub()
                                         For Each F As Form In Application.OpenForms
                                             If F.Visible AndAlso Not Known.Contains(F) AndAlso F.Modal Then
                                                 Poll.Stop()
                                                 Answer(F)
                                                 Exit For
                                             End If
                                         Next
                                     End Sub
               Poll.Start()
           End Sub)
    End Sub

    ''' <summary>A member of a window or object that the tests can't see: field, property or method.</summary>
    Public Shared Function Member(ByVal Target As Object, ByVal Name As String, ParamArray Args() As Object) As Object
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy
        Dim T As Type = If(TypeOf Target Is Type, DirectCast(Target, Type), Target.GetType())
        Dim Obj As Object = If(TypeOf Target Is Type, Nothing, Target)
        While T IsNot Nothing
            Dim M As MethodInfo = T.GetMethods(Flags).FirstOrDefault(Function(X) X.Name = Name AndAlso X.GetParameters().Length = Args.Length)
            If M IsNot Nothing Then
                Try
                    Return M.Invoke(Obj, Args)
                Catch Ex As TargetInvocationException
                    Throw Ex.InnerException
                End Try
            End If
            Dim P As PropertyInfo = T.GetProperty(Name, Flags Or BindingFlags.DeclaredOnly)
            If P IsNot Nothing Then Return P.GetValue(Obj)
            Dim F As FieldInfo = T.GetField(Name, Flags Or BindingFlags.DeclaredOnly)
            If F IsNot Nothing Then Return F.GetValue(Obj)
            T = T.BaseType
        End While
        Throw New MissingMemberException(Name)
    End Function
End Class

''' <summary>What a user does in a modal window that the program opens.</summary>
Public Module Dialogs
    Public Function Controls(Of T As Control)(ByVal Parent As Control) As List(Of T)
        Dim Found As New List(Of T)
        For Each C As Control In Parent.Controls
            If TypeOf C Is T Then Found.Add(DirectCast(C, T))
            Found.AddRange(Controls(Of T)(C))
        Next
        Return Found
    End Function

    ''' <summary>Types the text into the dialog's text box and presses OK.</summary>
    Public Sub AnswerText(ByVal Text As String)
        Harness.WhenModal(Sub(F)
                              Controls(Of TextBox)(F)(0).Text = Text
                              Controls(Of Button)(F).First(Function(B) B.Text.Replace("&", "") = "OK").PerformClick()
                          End Sub)
    End Sub
End Module
