Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Threading
Imports Microsoft.VisualBasic.ApplicationServices

' The forms share Module1's and Form1's state, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program's own Form1 as the program does, with a command line of the test's.
''' </summary>
Module Helpers
    Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "prgstarter-tests")
    Public ReadOnly Settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "PRG Starter")

    Sub New()
        Dim d As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(d, "stubs", "vice"))
            d = Path.GetDirectoryName(d.TrimEnd("/"c))
        Loop
        Environment.SetEnvironmentVariable("PATH", Path.Combine(d, "stubs", "vice") & ":" & Environment.GetEnvironmentVariable("PATH"))
        Directory.CreateDirectory(Work)
        Directory.CreateDirectory(Settings)
        Environment.CurrentDirectory = Work
    End Sub

    ''' <summary>
    ''' Writes a file in the work folder and gives its name.
    ''' </summary>
    Function Save(name As String, bytes As Byte()) As String
        IO.File.WriteAllBytes(Path.Combine(Work, name), bytes)
        Return name
    End Function

    ''' <summary>
    ''' Runs Load and Shown of a new Form1 started with args, on a thread of its own as at a new
    ''' start, calls check with it, then closes it. Timer1 is stopped so the test host never ends.
    ''' </summary>
    Sub Run(args As String(), check As Action(Of Form1), Optional before As Action = Nothing)
        OnThread(
            Sub()
                GetType(Module1).TypeInitializer.Invoke(Nothing, Nothing)
                GetType(Form1).TypeInitializer.Invoke(Nothing, Nothing)
                GetType(ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(My.MyProject.Application, New ReadOnlyCollection(Of String)(args))
                If before IsNot Nothing Then before()
                Dim f As Form1 = My.MyProject.Forms.Form1
                f.Show()
                Application.DoEvents()
                f.Timer1.Stop()
                check(f)
                f.Close()
            End Sub)
    End Sub

    ''' <summary>
    ''' Runs body on a new thread, which has default forms of its own.
    ''' </summary>
    Sub OnThread(body As Action)
        Dim err As Exception = Nothing
        Dim t As New Thread(
            Sub()
                Try
                    body()
                Catch ex As Exception
                    err = ex
                End Try
            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    ''' <summary>
    ''' Does what the user does in form once it shows (a modal dialog blocks the test otherwise).
    ''' </summary>
    Sub WhenShown(form As Form, action As Action)
        Dim h As EventHandler = Nothing
        h = Sub()
                RemoveHandler form.Shown, h
                action()
            End Sub
        AddHandler form.Shown, h
    End Sub

    Function Window(f As Form1) As String
        Return f.RichTextBox1.Text
    End Function

    Function Shared_(name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    ''' <summary>
    ''' The arguments that shell2 gave the first emulator it started.
    ''' </summary>
    Function Launched() As String
        Return CType(Shared_("objProcess"), Process).StartInfo.Arguments
    End Function

    ''' <summary>
    ''' A Basic program at load address sa, a line for each array of tokens and text.
    ''' </summary>
    Function Basic(sa As Integer, ParamArray lines As Byte()()) As Byte()
        Dim b As New List(Of Byte) From {sa And 255, sa >> 8}
        Dim addr As Integer = sa
        For Each ln In lines
            addr += 5 + ln.Length
            b.AddRange({addr And 255, addr >> 8, 10, 0})
            b.AddRange(ln)
            b.Add(0)
        Next
        b.AddRange({0, 0})
        Return b.ToArray()
    End Function

    Function Tok(token As Byte, text As String) As Byte()
        Return {token}.Concat(Ascii(text)).ToArray()
    End Function

    Function Ascii(text As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(text)
    End Function
End Module
