' Mono's WindowsFormsSynchronizationContext posts to the thread that first used it: the tests keep to one thread.
<Assembly: CollectionBehavior(MaxParallelThreads:=1)>

''' <summary>
''' Each test drives a real Form1 through its buttons. Settings are saved to disk beforehand, and
''' modal dialogs are answered from a timer while the click is still running.
''' </summary>
Public Class Form1Tests
    Implements IClassFixture(Of StubServer)

    ''' <summary>
    ''' This is the address the tests expect the launched client to receive as its arguments and the
    ''' install message to name.
    ''' </summary>
    Private Const ServerAddress As String = "game.server.example:7777"
    ''' <summary>
    ''' The tests write SampPath and DownloadUrl through this shared instance before opening a form
    ''' or clicking it.
    ''' </summary>
    Private ReadOnly settings As WinFormsApp2.My.MySettings = WinFormsApp2.My.MySettings.Default
    Private ReadOnly server As StubServer

    ''' <summary>
    ''' A shared constructor runs before any test instance exists, so the variable is set before
    ''' settings are first loaded or saved.
    ''' </summary>
    Shared Sub New()
        ' Mono keeps user.config under XDG_DATA_HOME: the tests' saved settings stay apart from a user's own.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Path.GetTempPath(), "WinFormsApp2.Tests"))
    End Sub

    Public Sub New(server As StubServer)
        Me.server = server
    End Sub

    ' Saves the client path as an earlier run would have, then opens the window as the program does.
    Private Function ShowForm1(savedSampPath As String) As WinFormsApp2.Form1
        settings.SampPath = savedSampPath
        ' Save writes user.config, so both a new form and SavedSampPath read this value from disk.
        settings.Save()
        Dim form As New WinFormsApp2.Form1()
        form.Show()
        Return form
    End Function

    Private Function SavedSampPath() As String
        ' A new MySettings instance loads from user.config instead of the cached Default, so this
        ' shows what the form actually persisted.
        Return New WinFormsApp2.My.MySettings().SampPath
    End Function

    Private Function NewFolder() As String
        ' Each call gives an empty folder of its own, so installs and logs from different tests
        ' never mix.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ' Clicks Button1 as a user would and answers the modal dialogs while they are up: the folder dialog
    ' picks folder (Nothing cancels it), each message box is noted and closed. Returns the messages.
    Private Function ClickButton1(form As WinFormsApp2.Form1, Optional folder As String = Nothing) As List(Of String)
        Dim messages As New List(Of String)()
        ' A dialog can still be open on the next tick, 50 ms later. Without this set it would be
        ' answered twice and its message recorded twice.
        Dim answered As New HashSet(Of Form)()
        Dim members As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        ' Await continuations in Button1_Click need this context to resume on this thread, whose
        ' message loop is pumped by DoEvents below.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' A Windows Forms Timer ticks from the message loop, so the handler also runs inside a
        ' modal dialog's own loop while ShowDialog blocks the click.
        Using timer As New Timer() With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If dialog Is form OrElse Not answered.Add(dialog) Then Continue For
                        ' A TreeView marks the folder browser. Any other new form is handled as a
                        ' message box.
                        Dim tree As TreeView = dialog.Controls.OfType(Of TreeView)().FirstOrDefault()
                        If tree Is Nothing Then
                            ' The message text is read by reflection from the dialog's msgbox_text
                            ' field, which is not public.
                            messages.Add(CStr(dialog.GetType().GetField("msgbox_text", members).GetValue(dialog)))
                            dialog.DialogResult = DialogResult.OK
                        ElseIf folder Is Nothing Then
                            dialog.CancelButton.PerformClick()
                        Else
                            ' The folder form reaches its FolderBrowserDialog through the tree's
                            ' parentDialog field. SelectedPath is set there before OK is pressed.
                            CType(tree.GetType().GetField("parentDialog", members).GetValue(tree), FolderBrowserDialog).SelectedPath = folder
                            dialog.AcceptButton.PerformClick()
                        End If
                    Next
                End Sub
            timer.Start()
            form.Button1.PerformClick()
            ' Button1_Click is Async: its work goes on in the message loop until it enables Button1 again.
            Dim deadline As DateTime = DateTime.Now.AddSeconds(60)
            ' The 60 second deadline makes a hung click end the wait instead of blocking the run.
            Do Until form.Button1.Enabled OrElse DateTime.Now > deadline
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
        End Using
        Return messages
    End Function

    ' The lines that the game-client stand-in logged beside itself, once there are count of them.
    Private Function WaitForLog(folder As String, count As Integer) As String()
        Dim log As String = Path.Combine(folder, "samp.log")
        ' This allows 300 tries of 100 ms, about 30 seconds. After that the file is read anyway,
        ' so a missing log throws and a short one fails the assertion.
        For attempt = 1 To 300
            If File.Exists(log) AndAlso File.ReadAllLines(log).Length >= count Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllLines(log)
    End Function

    <Fact>
    Public Sub StartReadsIniciarOnlyWhileTheSavedClientExists()
        ' GetTempFileName creates an empty file, and existence is all this check depends on.
        Dim exe As String = Path.GetTempFileName()
        Using form = ShowForm1(exe)
            Assert.Equal("Iniciar", form.Button1.Text)
        End Using

        File.Delete(exe)
        Using form = ShowForm1(exe)
            Assert.Equal("Instalar", form.Button1.Text)
        End Using
        ' After the saved client was found missing, the test expects the stored path to be
        ' cleared.
        Assert.Equal("", SavedSampPath())
    End Sub

    <Fact>
    Public Sub InstallExtractsSavesAndStartsTheClient_AgainOverIt()
        Dim folder As String = NewFolder()
        Dim exe As String = Path.Combine(folder, "GTA San Andreas", "samp.exe")
        settings("DownloadUrl") = server.BaseUrl & "installer_zipped_files.zip"
        ' The second pass installs over the first. samp.log is appended to, so after pass n it
        ' holds n copies of the address.
        For Each installs In {1, 2}
            Using form = ShowForm1("")
                Assert.Equal({"Download e extração concluídos com sucesso!",
                              "SAMP foi instalado com sucesso e será aberto agora no servidor " & ServerAddress},
                             ClickButton1(form, folder))
                Assert.Equal("Iniciar", form.Button1.Text)
            End Using
            Assert.Equal(exe, SavedSampPath())
            Assert.Equal(Enumerable.Repeat(ServerAddress, installs), WaitForLog(Path.GetDirectoryName(exe), installs))
        Next
    End Sub

    <Fact>
    Public Sub InstallErrorPathsSayWhatWentWrong()
        Dim folder As String = NewFolder()
        Using form = ShowForm1("")
            settings("DownloadUrl") = server.BaseUrl & "installer_zipped_files.zip"
            ' With no folder given, the folder dialog is cancelled.
            Assert.Equal({"Nenhum diretório selecionado. O processo será cancelado."}, ClickButton1(form))

            settings("DownloadUrl") = server.BaseUrl & "missing.zip"
            ' missing.zip is not served, so the download fails. The test expects exactly one error
            ' message and the progress display reset.
            Assert.StartsWith("Erro: ", Assert.Single(ClickButton1(form, folder)))
            Assert.True(form.Button1.Enabled)
            Assert.Equal(0, form.ProgressBar1.Value)
            Assert.Equal("0%", form.Label6.Text)

            Dim noClient As String = Path.Combine(StubServer.Stubs, "www/downloads/game/no-client.zip")
            ' ZipArchiveMode.Create will not open an existing file, so any zip left by a previous
            ' test run is deleted first.
            File.Delete(noClient)
            Using package = ZipFile.Open(noClient, ZipArchiveMode.Create)
                package.CreateEntry("game/readme.txt")
            End Using
            settings("DownloadUrl") = server.BaseUrl & "no-client.zip"
            Assert.Equal({"Download e extração concluídos com sucesso!", "samp.exe não encontrado dentro da pasta extraída."},
                         ClickButton1(form, folder))
            Assert.Equal("Instalar", form.Button1.Text)
        End Using
        Assert.Equal("", SavedSampPath())
    End Sub

    <Fact>
    Public Sub PlayStartsTheSavedClient_OrSendsBackToInstallWhenItIsGone()
        Dim folder As String = NewFolder()
        Dim exe As String = Path.Combine(folder, "samp.exe")
        ' The copied stub writes samp.log next to itself, which here is folder.
        File.Copy(Path.Combine(StubServer.Stubs, "samp/bin/Debug/net48/samp.exe"), exe)
        Using form = ShowForm1(exe)
            ' Starting a saved client that exists is expected to show no message at all.
            Assert.Empty(ClickButton1(form))
            Assert.Equal({ServerAddress}, WaitForLog(folder, 1))

            File.Delete(exe)
            Assert.Equal({"O executável do SAMP não foi encontrado. Será necessário reinstalar."}, ClickButton1(form))
            Assert.Equal("Instalar", form.Button1.Text)
        End Using
        Assert.Equal("", SavedSampPath())
    End Sub

    <Fact>
    Public Sub SairEndsTheApplication()
        Dim form As New WinFormsApp2.Form1()
        Dim ticks As Integer = 0
        Using timer As New Timer() With {.Interval = 500}
            ' The first tick clicks Sair; a later one only comes if the application is still running.
            AddHandler timer.Tick,
                Sub()
                    ticks += 1
                    ' Later ticks close the form so that Application.Run returns either way. A
                    ' count above 1 then fails the assertion.
                    If ticks = 1 Then form.Button2.PerformClick() Else form.Close()
                End Sub
            timer.Start()
            Application.Run(form)
        End Using
        Assert.Equal(1, ticks)
    End Sub

End Class
