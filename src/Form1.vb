Imports System.IO
Imports System.IO.Compression
Imports System.Net.Http

''' <summary>
''' Acts as a game launcher: on load it restores a saved executable path from application settings,
''' and Button1's caption then switches between launching and installing. In launch mode the click
''' handler starts the saved executable with the server address as its argument. In install mode it
''' downloads a zip from the DownloadUrl setting, extracts it into a folder the user picks, searches
''' that folder for samp.exe, saves the path and launches it. sampPath and the button caption must
''' stay in step, since the click handler trusts the caption to choose its path.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Fixed download target next to the application; FileMode.Create overwrites it on every
    ''' install.
    ''' </summary>
    Private zipFilePath As String = Path.Combine(Application.StartupPath, "arquivo_baixado.zip")
    Private extractPath As String
    Private sampPath As String ' Variável para armazenar o caminho do executável do SAMP
    ''' <summary>
    ''' Passed as the entire command-line argument whenever the executable is started.
    ''' </summary>
    Private serverIP As String = "game.server.example:7777"

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A stored path only counts if the file still exists, so a moved or deleted install clears
        ' the setting and falls back to install mode.
        If Not String.IsNullOrEmpty(My.Settings.SampPath) AndAlso File.Exists(My.Settings.SampPath) Then
            sampPath = My.Settings.SampPath
            Button1.Text = "Iniciar"
        Else

            My.Settings.SampPath = ""
            My.Settings.Save()
            Button1.Text = "Instalar"
        End If
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Application.Exit()
    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click
    End Sub



    Private Async Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        ' The caption text, not a separate flag, selects launch versus install, so any caption
        ' change must keep these exact strings.
        If Button1.Text = "Iniciar" Then
            Try

                If File.Exists(sampPath) Then
                    Dim psi As New ProcessStartInfo()
                    psi.FileName = sampPath
                    psi.Arguments = serverIP


                    Process.Start(psi)
                Else
                    MessageBox.Show("O executável do SAMP não foi encontrado. Será necessário reinstalar.")
                    Button1.Text = "Instalar"

                    ' Clearing the setting makes the next load of the form open in install mode as
                    ' well.
                    My.Settings.SampPath = ""
                    My.Settings.Save()
                End If
            Catch ex As Exception
                MessageBox.Show("Erro ao iniciar o SAMP: " & ex.Message)
            End Try
            Exit Sub
        End If


        Dim url As String = My.Settings.DownloadUrl


        Using folderDialog As New FolderBrowserDialog()
            If folderDialog.ShowDialog() = DialogResult.OK Then
                extractPath = folderDialog.SelectedPath
            Else
                MessageBox.Show("Nenhum diretório selecionado. O processo será cancelado.")
                Exit Sub
            End If
        End Using

        Button1.Enabled = False
        ProgressBar1.Style = ProgressBarStyle.Blocks
        ProgressBar1.Value = 0
        Label6.Text = "0%"

        Try

            Using httpClient As New HttpClient()

                ' ResponseHeadersRead returns once the headers arrive, so the body is streamed in
                ' chunks below rather than buffered whole.
                Dim response As HttpResponseMessage = Await httpClient.GetAsync(url, HttpCompletionOption.ResponseHeadersRead)
                response.EnsureSuccessStatusCode()


                ' Without a Content-Length header this is 0, and the progress bar stays untouched
                ' until it is set to 100 after extraction.
                Dim totalBytes As Long = response.Content.Headers.ContentLength.GetValueOrDefault()
                Dim readBytes As Long = 0


                Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using fileStream As New FileStream(zipFilePath, FileMode.Create, FileAccess.Write, FileShare.None)
                        ' VB array bounds give the upper index, so this buffer holds 8193 bytes.
                        Dim buffer As Byte() = New Byte(8192) {}
                        Dim bytesRead As Integer
                        Dim percentage As Integer

                        ' Loop de leitura e atualização da barra de progresso
                        Do
                            bytesRead = Await responseStream.ReadAsync(buffer, 0, buffer.Length)
                            If bytesRead = 0 Then Exit Do

                            Await fileStream.WriteAsync(buffer, 0, bytesRead)
                            readBytes += bytesRead


                            If totalBytes > 0 Then
                                ' Multiplying before dividing keeps precision, e.g. 512 of 2048
                                ' bytes gives 25; Math.Min caps the bar value at 100 while the
                                ' label shows the raw figure.
                                percentage = CInt((readBytes * 100) / totalBytes)
                                ProgressBar1.Value = Math.Min(percentage, 100)
                                Label6.Text = percentage.ToString() & "%"
                            End If
                        Loop
                    End Using
                End Using
            End Using

            If Not Directory.Exists(extractPath) Then
                Directory.CreateDirectory(extractPath)
            End If
            ' The overwrite flag replaces files already in the folder, so reinstalling into the
            ' same place does not fail on existing files.
            ZipFile.ExtractToDirectory(zipFilePath, extractPath, True)


            ProgressBar1.Value = 100
            Label6.Text = "100%"

            MessageBox.Show("Download e extração concluídos com sucesso!")
            ' Every subfolder is searched and the first match is taken; the result is null when no
            ' samp.exe exists.
            sampPath = Directory.GetFiles(extractPath, "samp.exe", SearchOption.AllDirectories).FirstOrDefault()
            If Not String.IsNullOrEmpty(sampPath) AndAlso File.Exists(sampPath) Then

                My.Settings.SampPath = sampPath
                My.Settings.Save()

                MessageBox.Show("SAMP foi instalado com sucesso e será aberto agora no servidor " & serverIP)

                Dim psi As New ProcessStartInfo()
                psi.FileName = sampPath
                psi.Arguments = serverIP


                Process.Start(psi)


                Button1.Text = "Iniciar"
            Else
                MessageBox.Show("samp.exe não encontrado dentro da pasta extraída.")
            End If
        Catch ex As Exception

            MessageBox.Show("Erro: " & ex.Message)
        Finally

            ' Runs after success or failure, so the bar and label return to zero even after a
            ' completed install.
            Button1.Enabled = True

            ProgressBar1.Value = 0
            Label6.Text = "0%"
        End Try
    End Sub

End Class
