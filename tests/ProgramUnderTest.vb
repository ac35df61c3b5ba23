Imports System.Reflection

''' <summary>
''' Starts the program the way its entry point does, on a thread of its own, and works the real
''' Form1, its file dialogs and its message boxes from the test thread. The current folder is the
''' program's folder, as the program needs.
''' </summary>
Friend Class ProgramUnderTest
    Implements IDisposable

    Public ReadOnly Form As Form
    Private ReadOnly uiThread As Threading.Thread
    Private lastClick As IAsyncResult

    ''' <summary>The tests' own folder, where the build puts the program and its tools.</summary>
    Private Shared ReadOnly builtFolder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar

    ''' <summary>Starts the program as if installed in folder (a copy from CopyWithSpace), else in the tests' folder.</summary>
    Public Sub New(Optional folder As String = Nothing)
        ' A program started on its own sees its folder with a trailing separator, which the code
        ' relies on; the test host's folder has none.
        Dim setup = CType(GetType(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(AppDomain.CurrentDomain), AppDomainSetup)
        setup.ApplicationBase = If(folder, builtFolder)
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim entry = GetType(WindowsApplication1.Form1).Assembly.EntryPoint
        uiThread = New Threading.Thread(Sub() entry.Invoke(Nothing, New Object() {New String() {}}))
        uiThread.SetApartmentState(Threading.ApartmentState.STA)
        uiThread.Start()
        Form = WaitForForm(Function(f) TypeOf f Is WindowsApplication1.Form1, 30)
    End Sub

    ''' <summary>A copy of the program's folder at a path with a space in it, as under "Program Files".</summary>
    Public Shared Function CopyWithSpace() As String
        Dim copy = IO.Path.Combine(Media.folder, "program files") & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(copy)
        Media.Run("cp", "-a """ & builtFolder & "."" """ & copy & """")
        Return copy
    End Function

    Public Function Control(Of T As Control)(name As String) As T
        Return CType(Form.Controls.Find(name, True)(0), T)
    End Function

    Public Function OnUi(Of T)(work As Func(Of T)) As T
        Return CType(Form.Invoke(work), T)
    End Function

    Public Sub OnUi(work As Action)
        Form.Invoke(work)
    End Sub

    ''' <summary>Clicks without waiting, since the handler may open a dialog or wait for a bat.</summary>
    Public Sub Click(name As String)
        lastClick = Form.BeginInvoke(New Action(Sub() Control(Of Button)(name).PerformClick()))
    End Sub

    ''' <summary>Answers the next message box and returns its text.</summary>
    Public Function Answer(result As DialogResult, Optional seconds As Integer = 60) As String
        Dim box = WaitForForm(Function(f) f.GetType().Name = "MessageBoxForm", seconds)
        Dim text = OnUi(Function() CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
        OnUi(Sub() box.DialogResult = result)
        WaitUntil(Function() Not FormsOpen().Contains(box), 10)
        Return text
    End Function

    ''' <summary>Types a file name into the next file dialog and presses its Open or Save button.</summary>
    Public Sub ChooseFile(path As String)
        Dim dialog = WaitForForm(Function(f) f IsNot Form AndAlso f.GetType().Name <> "MessageBoxForm", 30)
        OnUi(Sub()
                 Dim all = dialog.Controls.Cast(Of Control)().SelectMany(AddressOf Descendants).ToList()
                 all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                 all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save").PerformClick()
             End Sub)
        WaitUntil(Function() Not FormsOpen().Contains(dialog), 10)
    End Sub

    ''' <summary>Clicks a button, picks a file in the dialog that it opens, and waits for the handler.</summary>
    Public Sub ClickAndChoose(button As String, path As String)
        Click(button)
        ChooseFile(path)
        WaitIdle()
    End Sub

    ''' <summary>Presses Cancel in the next file dialog.</summary>
    Public Sub CancelFile()
        Dim dialog = WaitForForm(Function(f) f IsNot Form AndAlso f.GetType().Name <> "MessageBoxForm", 30)
        OnUi(Sub() dialog.DialogResult = DialogResult.Cancel)
        WaitUntil(Function() Not FormsOpen().Contains(dialog), 10)
    End Sub

    ''' <summary>Waits until the handler of the last click has returned.</summary>
    Public Sub WaitIdle(Optional seconds As Integer = 120)
        WaitUntil(Function() lastClick.IsCompleted, seconds)
    End Sub

    Private Shared Function Descendants(c As Control) As IEnumerable(Of Control)
        Return {c}.Concat(c.Controls.Cast(Of Control)().SelectMany(AddressOf Descendants))
    End Function

    Private Shared Function FormsOpen() As List(Of Form)
        Try
            Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
        Catch ex As InvalidOperationException
            Return New List(Of Form)
        End Try
    End Function

    Private Shared Function WaitForForm(match As Func(Of Form, Boolean), seconds As Integer) As Form
        Dim found As Form = Nothing
        WaitUntil(Function()
                      found = FormsOpen().FirstOrDefault(match)
                      Return found IsNot Nothing
                  End Function, seconds)
        Return found
    End Function

    Friend Shared Sub WaitUntil(condition As Func(Of Boolean), seconds As Integer)
        Dim limit = DateTime.Now.AddSeconds(seconds)
        While Not condition()
            If DateTime.Now > limit Then Throw New TimeoutException("Waited " & seconds & " s")
            Threading.Thread.Sleep(100)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each dialog In FormsOpen().Where(Function(f) f IsNot Form)
            Form.BeginInvoke(New Action(Sub() dialog.DialogResult = DialogResult.Cancel))
        Next
        Form.BeginInvoke(New Action(Sub() Form.Close()))
        uiThread.Join(10000)
    End Sub
End Class
