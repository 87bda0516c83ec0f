Imports System.Diagnostics
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Starts the stand-in server on 127.0.0.1:18766, the uploads host on 127.0.0.1:18768 (App.config
''' points the add-in at both) and the add-in inside the Word host once, in a program folder of its
''' own, on its first launch.
''' </summary>
Public Class AddInFixture
    Implements IDisposable

    Public Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "kca-tests")
    Public Const ADDIN_KEY As String = "HKEY_CURRENT_USER\Software\Amazon\KindleWordAddIn"
    Public ReadOnly Store As String = Path.Combine(Root, "store")
    Public ReadOnly Updates As String = Path.Combine(Root, "updates")
    Public ReadOnly Host As Host
    Public ReadOnly Uploads As UploadsHost
    Public TourShown As Integer
    Public ReadOnly ToursAtStart As Integer
    Private ReadOnly server As Process

    Public Sub New()
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "config"))
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim program As String = KindleAddInUtility.getProgramFolder()
        Directory.CreateDirectory(Path.Combine(program, "data"))
        For Each f In Directory.GetFiles(Path.Combine(bin, "data"))
            File.Copy(f, Path.Combine(program, "data", Path.GetFileName(f)))
        Next
        For Each f In Directory.GetFiles(Path.Combine(bin, "templates"))
            File.Copy(f, Path.Combine(program, Path.GetFileName(f)))
        Next
        ' What the installer sets; a new install has no install flag and no appId yet.
        Registry.SetValue(ADDIN_KEY, "Version", "1.0.0")
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Amazon\KindleWordAddIn", True)
            key.DeleteValue("install", False)
            key.DeleteValue("appId", False)
        End Using
        Directory.CreateDirectory(Path.Combine(program, Common.UPLOADS_FOLDER))
        File.WriteAllText(Path.Combine(program, Common.UPLOADS_FOLDER, "queued.log"), "queued")

        server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(bin, "StandInServer.exe") & """ 18766 """ & Store & """ """ & Updates & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        server.StandardOutput.ReadLine()
        Threading.Tasks.Task.Run(Function() server.StandardOutput.ReadToEnd())
        Uploads = New UploadsHost(Store)

        Host = New Host(Path.Combine(bin, "KindleCreateAddIn.dll"))
        Host.output = New StringWriter()
        Dialogs.Answer("ShowOOBEWindow", Sub(f)
                                              TourShown += 1
                                              f.Close()
                                          End Sub)
        Host.Start()
        ToursAtStart = TourShown
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
    End Sub

    ''' <summary>Writes a document in the stand-in's text form and opens it.</summary>
    Public Function Open(ParamArray lines As String()) As Word.Document
        Dim file As String = Path.Combine(Root, "doc" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllLines(file, lines)
        Return Host.App.Documents.Open(file)
    End Function

    ''' <summary>The stored metrics, as the flush would send them.</summary>
    Public Function Metrics() As String
        ' Synchronized logMetric locks the type, so an upload thread's metric waits for this read.
        SyncLock GetType(SqliteDBUtility)
            SqliteDBUtility.connectDb()
            Dim text As String = SqliteDBUtility.getMetricsString()
            SqliteDBUtility.CloseDB()
            Return text
        End SyncLock
    End Function

    Public Sub SelectParagraphs(first As Integer, Optional last As Integer = 0)
        Dim paragraphs As Word.Paragraphs = Host.App.ActiveDocument.Paragraphs
        Dim start As Integer = paragraphs(first).Range.Start
        Host.App.ActiveDocument.Range(start, If(last = 0, start, paragraphs(last).Range.End)).Select()
    End Sub

    Public Function Styles() As String
        Return String.Join(",", Host.App.ActiveDocument.Paragraphs.Cast(Of Word.Paragraph)().Select(Function(p) p.Style.ToString()))
    End Function

    Public Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Return Threading.SpinWait.SpinUntil(condition, 15000)
    End Function
End Class

''' <summary>
''' Answers each POST with Status, a while after the request (as a remote host does), and on 200
''' stores the body under its key, as the stand-in server does.
''' </summary>
Public Class UploadsHost
    Public Status As Integer = 200
    Private ReadOnly listener As New Net.HttpListener

    Public Sub New(store As String)
        listener.Prefixes.Add("http://127.0.0.1:18768/")
        listener.Start()
        Threading.Tasks.Task.Run(Sub()
                                     Do
                                         Dim context As Net.HttpListenerContext = listener.GetContext()
                                         Dim body As New MemoryStream
                                         context.Request.InputStream.CopyTo(body)
                                         Threading.Thread.Sleep(100)
                                         Dim answer As Integer = Status
                                         If answer = 200 Then File.WriteAllBytes(Path.Combine(store, context.Request.QueryString("key")), body.ToArray())
                                         context.Response.StatusCode = answer
                                         context.Response.Close()
                                     Loop
                                 End Sub)
    End Sub
End Class

<CollectionDefinition("AddIn")>
Public Class AddInCollection
    Implements ICollectionFixture(Of AddInFixture)
End Class

''' <summary>Answers the dialogs that a job opens, from a timer of the thread that shows them.</summary>
Public Module Dialogs
    Public Sub Answer(formType As String, action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim form As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = formType AndAlso f.Visible)
                                   If form IsNot Nothing Then
                                       timer.Stop()
                                       action(form)
                                   End If
                               End Sub
        timer.Start()
    End Sub

    Public Function Field(owner As Object, name As String) As Object
        Return owner.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(owner)
    End Function

    Public Sub Click(control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>Clicks the button of the form that shows this text.</summary>
    Public Sub Press(form As Form, text As String)
        Click(all(form).First(Function(c) TypeOf c Is ButtonBase AndAlso c.Text.Replace("&", "") = text))
    End Sub

    Private Function all(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(all(c)))
    End Function
End Module
