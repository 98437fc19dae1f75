' Test support: the program's forms run on one thread with a message loop, as in the program; its
' modal dialogs are answered from a timer on that thread; the MB stand-in runs as its own process.
Imports System.Reflection
Imports System.Threading

' The forms and the program's globals are shared, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Ui
    Private Host As Form
    Private ReadOnly Answers As New List(Of Func(Of Form, Boolean))
    ''' <summary>The captions of the message boxes answered so far.</summary>
    Public ReadOnly Captions As New List(Of String)
    ''' <summary>The texts of the message boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Waiting As New Dictionary(Of Form, Date)
    Private Unanswered As String
    Private Current As frmTerminal

    ''' <summary>Runs action on the UI thread and waits for it; its failure fails the test.</summary>
    Public Sub Run(ByVal action As Action)
        If Host Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim t As New Thread(Sub()
                                    Host = New Form()
                                    Dim h As IntPtr = Host.Handle
                                    Dim answerer As New System.Windows.Forms.Timer With {.Interval = 100}
                                    AddHandler answerer.Tick, AddressOf AnswerTick
                                    answerer.Start()
                                    ready.Set()
                                    Application.Run()
                                End Sub)
            t.IsBackground = True
            t.SetApartmentState(ApartmentState.STA)
            t.Start()
            ready.WaitOne()
        End If
        Dim failure As Exception = Nothing
        Dim done As IAsyncResult = Host.BeginInvoke(New MethodInvoker(Sub()
                                                                          Try
                                                                              action()
                                                                          Catch ex As Exception
                                                                              failure = ex
                                                                          End Try
                                                                      End Sub))
        If Not done.AsyncWaitHandle.WaitOne(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("the UI thread is still busy after 3 minutes")
        If Unanswered IsNot Nothing Then
            failure = New Exception("dialog not answered: " & Unanswered, failure)
            Unanswered = Nothing
        End If
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        If Answers.Count > 0 Then
            Dim left As Integer = Answers.Count
            Answers.Clear()
            Throw New Exception(left & " dialog answer(s) not used")
        End If
    End Sub

    ''' <summary>Pumps the UI thread's messages for ms milliseconds.</summary>
    Public Sub Pump(ByVal ms As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(ms)
        Do While Date.Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Pumps until the condition holds; fails after seconds.</summary>
    Public Sub PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal what As Func(Of String) = Nothing)
        Dim until As Date = Date.Now.AddSeconds(15)
        Do Until condition()
            If Date.Now > until Then Throw New TimeoutException(If(what Is Nothing, "condition", what()) & ": not met in 15 s")
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Private Sub AnswerTick(ByVal sender As Object, ByVal e As EventArgs)
        ' A dialog is answered as a user would: not while the program is still reading the MB's reply.
        If WaitCmd Or DoDir Then Exit Sub
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            If f Is Host OrElse Not f.Visible Then Continue For
            If Answers.Count > 0 Then
                ' Taken off first: an answer may pump messages, and this timer then ticks again.
                Dim answer As Func(Of Form, Boolean) = Answers(0)
                Answers.RemoveAt(0)
                If answer(f) Then Exit Sub
                Answers.Insert(0, answer)
            End If
            ' A dialog that no answer fits would hold the test for ever: it is cancelled, and the test fails.
            If f.Modal Then
                If Not Waiting.ContainsKey(f) Then Waiting(f) = Date.Now
                If Date.Now - Waiting(f) > TimeSpan.FromSeconds(20) Then
                    Unanswered = f.GetType().Name & " """ & f.Text & """"
                    f.DialogResult = DialogResult.Cancel
                End If
            End If
        Next
    End Sub

    ''' <summary>Clicks a button of the next dialog (or, not modal, window) of type T.</summary>
    Public Sub Click(Of T As Form)(ByVal button As Func(Of T, Button), Optional ByVal modal As Boolean = True)
        Answers.Add(Function(f)
                            If Not TypeOf f Is T OrElse f.Modal <> modal Then Return False
                            button(DirectCast(f, T)).PerformClick()
                            Return True
                        End Function)
    End Sub

    ''' <summary>Answers the next message box.</summary>
    Public Sub Reply(ByVal result As DialogResult)
        Answers.Add(Function(f)
                            If Not f.GetType().Name.Contains("MessageBox") Then Return False
                            Captions.Add(f.Text)
                            Messages.Add(CStr(Field(f, "msgbox_text")))
                            f.DialogResult = result
                            Return True
                        End Function)
    End Sub

    ''' <summary>Types a file name into the next file dialog and opens it; Nothing cancels.</summary>
    Public Sub ChooseFile(ByVal path As String)
        Answers.Add(Function(f)
                            If f.GetType().Name <> "DialogForm" Then Return False
                            Dim owner As Object = Field(f, "owner")
                            If path IsNot Nothing Then DirectCast(Field(owner, "fileNameComboBox"), ComboBox).Text = path
                            For Each c As Control In f.Controls
                                If TypeOf c Is Button AndAlso c.Text = If(path Is Nothing, "Cancel", "Open") Then DirectCast(c, Button).PerformClick()
                            Next
                            Return True
                        End Function)
    End Sub

    ''' <summary>Raises a control's event as the user's action would, through its protected OnX method.</summary>
    Public Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Public Sub Type(ByVal c As Control, ByVal text As String)
        For Each ch As Char In text
            Raise(c, "OnKeyPress", New KeyPressEventArgs(ch))
        Next
    End Sub

    Private Function Field(ByVal o As Object, ByVal name As String) As Object
        Dim t As Type = o.GetType()
        Do Until t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing
            t = t.BaseType
        Loop
        Return t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    ''' <summary>A fresh main window, shown as the program shows it, with no saved settings unless kept.</summary>
    Public Function NewTerminal(Optional ByVal keepSettings As Boolean = False) As frmTerminal
        Try
            If Not keepSettings Then DeleteSetting(Assembly.GetExecutingAssembly().GetName().Name)
        Catch
        End Try
        ' A new default instance registers itself only while none is recorded.
        If Current IsNot Nothing AndAlso Not Current.IsDisposed Then Current.Dispose()
        frmTerminal.DefInstance = Nothing
        Current = frmTerminal.DefInstance
        Current.Show()
        Pump(200)
        Return Current
    End Function
End Module

''' <summary>The MB stand-in as its own process, on a TCP port of its own; its console is kept.</summary>
Public Class StandIn
    Implements IDisposable

    Private Shared NextPort As Integer = 7900 + (Process.GetCurrentProcess().Id Mod 500) * 20
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly P As Process
    Private ReadOnly Printed As New StringBuilder()

    Public Sub New(ParamArray args() As String)
        NextPort += 10
        Environment.SetEnvironmentVariable("MBCOMM_PORT", CStr(NextPort))
        Directory.CreateDirectory(Folder)
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MBStandIn.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ --dir """ & Folder & """ " & String.Join(" ", args))
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        P = Process.Start(info)
        ' Read as it comes: what the MB brailles is printed without a line end.
        Dim reader As New Thread(Sub()
                                     Dim c As Integer = P.StandardOutput.Read()
                                     Do While c >= 0
                                         SyncLock Printed
                                             Printed.Append(ChrW(c))
                                         End SyncLock
                                         c = P.StandardOutput.Read()
                                     Loop
                                 End Sub)
        reader.IsBackground = True
        reader.Start()
        WaitFor("MB stand-in")
    End Sub

    ''' <summary>Everything the stand-in printed so far.</summary>
    Public ReadOnly Property Console As String
        Get
            SyncLock Printed
                Return Printed.ToString()
            End SyncLock
        End Get
    End Property

    ''' <summary>Waits (pumping the UI thread's messages) until the console shows text.</summary>
    Public Sub WaitFor(ByVal text As String)
        PumpUntil(Function() Console.Contains(text), Function() "stand-in printing '" & text & "'; it printed: " & Console)
    End Sub

    ''' <summary>A line typed on the stand-in's console.</summary>
    Public Sub Type(ByVal line As String)
        P.StandardInput.WriteLine(line)
        P.StandardInput.Flush()
    End Sub

    Public Function FileText(ByVal name As String) As String
        Return File.ReadAllText(Path.Combine(Folder, name), Encoding.GetEncoding(1252))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not P.HasExited Then P.Kill()
        P.WaitForExit()
    End Sub
End Class
