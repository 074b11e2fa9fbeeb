Public Class Form1Tests

    Private ReadOnly settings As WinFormsApp2.My.MySettings = WinFormsApp2.My.MySettings.Default

    Shared Sub New()
        ' Mono keeps user.config under XDG_DATA_HOME: the tests' saved settings stay apart from a user's own.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Path.GetTempPath(), "WinFormsApp2.Tests"))
    End Sub

    Private Function ShowForm1() As WinFormsApp2.Form1
        Dim form As New WinFormsApp2.Form1()
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub StartReadsIniciarOnlyWhileTheSavedClientExists()
        Dim exe As String = Path.GetTempFileName()
        settings.SampPath = exe
        settings.Save()
        Using form = ShowForm1()
            Assert.Equal("Iniciar", form.Button1.Text)
        End Using

        File.Delete(exe)
        Using form = ShowForm1()
            Assert.Equal("Instalar", form.Button1.Text)
        End Using
        settings.Reload()
        Assert.Equal("", settings.SampPath)
    End Sub

End Class
