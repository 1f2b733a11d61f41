' Jobs 1 and 2: the licence check at start and one copy at a time.
Public Class InicioTests
    Inherits TesteBase

    Private Shared Function Executa(ByVal Programa As String, ByVal Argumentos As String) As String
        Using Processo As Process = Process.Start(New ProcessStartInfo(Programa, Argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim Saida As String = Processo.StandardOutput.ReadToEnd()
            Processo.WaitForExit()
            Return Saida.Trim()
        End Using
    End Function

    <Fact>
    Public Sub SemLicencaMostraAvisoEEncerra()
        ' The program runs under mono with its path in quotes, so a base directory with spaces
        ' still works, and its output is not redirected.
        Dim Programa As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GeradordeArquivoCotep.exe") & """") With {.UseShellExecute = False})
        Try
            ' The search blocks until a window whose title matches ^Licen exists; timeout ends it
            ' after 60 seconds with empty output, which the next assertion turns into a failure.
            Dim Janela As String = Executa("timeout", "60 xdotool search --sync --name ^Licen")
            Assert.NotEqual("", Janela)
            ' After a second the program must still be running, so the notice waits for the user
            ' instead of closing by itself.
            Threading.Thread.Sleep(1000)
            Assert.False(Programa.HasExited)
            ' The search can print several window ids, one per line; Return goes to the first one
            ' to dismiss the notice.
            Executa("xdotool", "key --window " & Janela.Split(CChar(vbLf))(0) & " Return")
            Assert.True(Programa.WaitForExit(30000))
        Finally
            ' A failed assertion would otherwise leave the program running into the next test.
            If Not Programa.HasExited Then Programa.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub LicencaLidaDoArquivoOuVazia()
        ' The check returns an empty string while Licenca.seg holds nothing, and afterwards
        ' returns the file's text exactly as written.
        Dim Seguranca As New ClassesSelleRioNet.ClasseSegurancaInterna
        Assert.Equal("", Seguranca.VerificaSeguranca())
        File.WriteAllText("C:\Ms\MisterChefNet\Licenca.seg", "Erro na licença")
        Assert.Equal("Erro na licença", Seguranca.VerificaSeguranca())
    End Sub

    <Fact>
    Public Sub SegundaCopiaNaoTrancaOArquivo()
        Dim Caminho As String = Path.Combine(Environment.CurrentDirectory, "Cotepe.txt")
        ' The second process runs Programa.Main with the same path; its first line "True" means it
        ' now holds the lock, so this process's own call must fail, and closing its input lets its
        ' ReadLine return so it exits.
        Using Outro As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Tests.exe") & """ """ & Caminho & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True})
            Assert.Equal("True", Outro.StandardOutput.ReadLine())
            Assert.False(Util.File.tranca(Caminho))
            Outro.StandardInput.Close()
            Outro.WaitForExit()
        End Using
    End Sub
End Class
