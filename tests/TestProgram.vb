Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once, as a user starts it (its Sub Main on an STA thread), with its settings
''' and registry in a folder of its own, and runs test code on the program's UI thread. While that
''' code runs, a message box is recorded and closed, and a file dialog is answered with Answer.
''' </summary>
Friend Module TestProgram
    Friend ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "PanoConvertorTests" & Guid.NewGuid().ToString("N"))).FullName
    Friend ReadOnly Messages As New List(Of String)
    Friend Answer As String
    Private mainForm As Form
    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase

    Friend Function Main() As Form
        If mainForm Is Nothing Then
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Folder, "config"))
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Folder, "registry"))
            Dim ui As New Thread(Sub() GetType(PanoConvertor.My.MyApplication).GetMethod("Main", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Nothing, {New String() {}}))
            ui.SetApartmentState(ApartmentState.STA)
            ui.IsBackground = True
            ui.Start()
            Dim until = Date.Now.AddSeconds(60)
            Do While mainForm Is Nothing And Date.Now < until
                Thread.Sleep(50)
                mainForm = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeOf f Is PanoConvertor.frmMain AndAlso f.Visible)
            Loop
        End If
        Return mainForm
    End Function

    ''' <summary>Runs code on the UI thread; returns what it returns, or throws what it throws.</summary>
    Friend Function Run(code As Func(Of Object)) As Object
        Dim pending = Main().BeginInvoke(code)
        Dim until = Date.Now.AddMinutes(2)
        Do Until pending.AsyncWaitHandle.WaitOne(50)
            If Date.Now > until Then Throw New TimeoutException()
            mainForm.Invoke(New Action(AddressOf AnswerDialogs))
        Loop
        Return mainForm.EndInvoke(pending)
    End Function

    Friend Sub Run(code As Action)
        Run(Function()
                code()
                Return Nothing
            End Function)
    End Sub

    Private Sub AnswerDialogs()
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If dialog.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(dialog.GetType().GetField("msgbox_text", Members).GetValue(dialog)))
                dialog.Close()
            End If
        Next
        Dim fileDialog As FileDialog = Field("SaveFileDialog1")
        If GetType(CommonDialog).GetField("form", Members).GetValue(fileDialog).Visible Then
            GetType(FileDialog).GetField("fileNameComboBox", Members).GetValue(fileDialog).Text = Answer
            GetType(FileDialog).GetField("openSaveButton", Members).GetValue(fileDialog).PerformClick()
        End If
    End Sub

    ''' <summary>Calls a member of the main form, private ones too, on the UI thread.</summary>
    Friend Function [Call](name As String, ParamArray args() As Object) As Object
        Return Run(Function() GetType(PanoConvertor.frmMain).GetMethod(name, Members).Invoke(mainForm, args))
    End Function

    Friend Function Field(name As String) As Object
        Dim member As MemberInfo = GetType(PanoConvertor.frmMain).GetMember(name, Members).First()
        If TypeOf member Is PropertyInfo Then Return DirectCast(member, PropertyInfo).GetValue(Main())
        Return DirectCast(member, FieldInfo).GetValue(Main())
    End Function

    Friend Sub SetField(name As String, value As Object)
        Run(Sub() GetType(PanoConvertor.frmMain).GetField(name, Members).SetValue(mainForm, value))
    End Sub

    Friend Sub Check(name As String)
        Run(Sub() CType(Field(name), RadioButton).Checked = True)
    End Sub
End Module
