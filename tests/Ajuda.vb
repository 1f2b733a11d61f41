Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

' Shared by the tests: a working folder of their own, a user who answers the modal dialogs, and
' an SMTP server on 127.0.0.1:25 (the forms' SMTP host names point there through /etc/hosts).
Public Class TesteBase
    Implements IDisposable

    ' What each dialog showed, in order: "Titulo|Mensagem".
    Protected ReadOnly Mostrados As New List(Of String)
    Private ReadOnly Respostas As New Queue(Of String)
    Private ReadOnly Relogio As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Sub New()
        Dim Pasta As String = Path.Combine(Path.GetTempPath(), "cotepe-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Pasta)
        Environment.CurrentDirectory = Pasta
        AddHandler Relogio.Tick, AddressOf Responde
        Relogio.Start()
    End Sub

    ' Answers of the coming dialogs, in order: a button text ("Yes", "No", "OK"), or for an
    ' InputBox the text to type (OK is pressed after it). With none left, the first button.
    Protected Sub Responder(ByVal ParamArray Textos() As String)
        For Each Texto As String In Textos
            Respostas.Enqueue(Texto)
        Next
    End Sub

    Private Sub Responde(ByVal sender As Object, ByVal e As EventArgs)
        For Each Janela As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not Janela.Modal OrElse Janela.Tag IsNot Nothing Then Continue For
            Dim Campo = Janela.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim Caixa As TextBox = Janela.Controls.OfType(Of TextBox).FirstOrDefault()
            Dim Texto As String
            If Campo IsNot Nothing Then
                Texto = CStr(Campo.GetValue(Janela))
            ElseIf Caixa IsNot Nothing Then
                Texto = Janela.Controls.OfType(Of Label).First().Text
            Else
                Continue For
            End If
            Mostrados.Add(Janela.Text & "|" & Texto)
            Janela.Tag = "respondida"
            Dim Resposta As String = If(Respostas.Count > 0, Respostas.Dequeue(), "")
            If Caixa IsNot Nothing Then
                Caixa.Text = Resposta
                Resposta = "OK"
            End If
            Janela.Controls.OfType(Of Button).First(Function(b) b.Text = Resposta OrElse Resposta = "").PerformClick()
        Next
    End Sub

    Protected Function Mostrou(ByVal Mensagem As String) As Boolean
        Return Mostrados.Any(Function(m) m.Contains(Mensagem))
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Relogio.Stop()
        For Each Janela As Form In Application.OpenForms.Cast(Of Form).ToList()
            Janela.Dispose()
        Next
    End Sub
End Class

' One brand screen as the user sees it, opened after the model was picked as the chooser does.
Public Class Tela
    Public ReadOnly Janela As Form
    Public ReadOnly Pasta As String
    Public ReadOnly Prefixo As String

    Public Sub New(ByVal Marca As String)
        Select Case Marca
            Case "Bematech"
                Modulo.OpenFuncao.Config_Perifericos_Modelo_ECF = "BEMATECH MP2000"
                Janela = New FRM_Bematech : Pasta = "C:\Bematech" : Prefixo = "BEF"
            Case "Daruma"
                Modulo.OpenFuncao.Config_Perifericos_Modelo_ECF = "DARUMA 600"
                Janela = New FRM_Daruma : Pasta = "C:\DARUMA" : Prefixo = "DR"
            Case Else
                Modulo.OpenFuncao.Config_Perifericos_Modelo_ECF = "EPSON"
                Janela = New FRM_Epson : Pasta = "C:\Epson" : Prefixo = "EP"
        End Select
    End Sub

    ' The printer's files for the three days 14, 15 and 16/12/2026, before the screen opens.
    Public Function ComTresDias() As Tela
        Modulo.OpenECF.CotepeArquivoECF(Modulo.OpenFuncao.Config_Perifericos_Modelo_ECF, "14/12/2026", "16/12/2026")
        Return Abre()
    End Function

    Public Function Abre() As Tela
        Janela.Show()
        Application.DoEvents()
        Return Me
    End Function

    ' The menu "Operações": 0 Gerar Arquivo (F2), 1 Selecionar pelo Periodo (F3), 2 Marcar Todos (F8),
    ' 3 Desmarcar Todos (F9), 4 Enviar por Email, 5 Sair.
    Public Sub Menu(ByVal Item As Integer)
        Janela.Menu.MenuItems(0).MenuItems(Item).PerformClick()
    End Sub

    Public Function Data(ByVal Nome As String) As DevExpress.XtraEditors.DateEdit
        Return CType(Janela.Controls.Find(Nome, True)(0), DevExpress.XtraEditors.DateEdit)
    End Function

    Public Sub Periodo(ByVal Inicio As Date, ByVal Fim As Date)
        Data("txtDataInicio").DateTime = Inicio
        Data("txtDataFim").DateTime = Fim
    End Sub

    Public Function Grade() As DevExpress.XtraGrid.Views.Grid.GridView
        Return CType(CType(Janela.Controls.Find("GridControl1", True)(0), DevExpress.XtraGrid.GridControl).MainView, DevExpress.XtraGrid.Views.Grid.GridView)
    End Function

    ' The cell texts of one column over the rows the grid shows.
    Public Function Coluna(ByVal Campo As String) As List(Of String)
        Return Enumerable.Range(0, Grade().DataRowCount).Select(Function(i) Grade().GetRowCellDisplayText(i, Campo)).ToList()
    End Function

    Public Function Extensoes() As List(Of String)
        Return New DirectoryInfo(Pasta).GetFiles().Select(Function(f) f.Extension).OrderBy(Function(x) x).ToList()
    End Function
End Class

' Takes the mails of one test on 127.0.0.1:25 and keeps each message as text, and the account
' that each AUTH LOGIN gave.
Public Class ServidorSmtp
    Implements IDisposable

    Public ReadOnly Mensagens As New List(Of String)
    Public ReadOnly Contas As New List(Of String)
    Private ReadOnly Ouvinte As New TcpListener(IPAddress.Loopback, 25)
    Private ReadOnly Linha As Thread
    Private ReadOnly Recusa As Boolean

    ' With Recusa the server refuses every mail.
    Public Sub New(Optional ByVal Recusa As Boolean = False)
        Me.Recusa = Recusa
        Ouvinte.Start()
        Linha = New Thread(AddressOf Atende) With {.IsBackground = True}
        Linha.Start()
    End Sub

    Private Sub Atende()
        Try
            Do
                Using Cliente As TcpClient = Ouvinte.AcceptTcpClient(), Fluxo = Cliente.GetStream(),
                      Leitor As New StreamReader(Fluxo), Escritor As New StreamWriter(Fluxo) With {.AutoFlush = True, .NewLine = vbCrLf}
                    Escritor.WriteLine(If(Recusa, "554 recusado", "220 teste"))
                    Do
                        Dim Comando As String = Leitor.ReadLine()
                        If Comando Is Nothing Then Exit Do
                        Select Case UCase(Left(Comando, 4))
                            Case "EHLO"
                                Escritor.WriteLine("250-teste" & vbCrLf & "250 AUTH LOGIN")
                            Case "AUTH"
                                Escritor.WriteLine("334 VXNlcm5hbWU6")
                                Contas.Add(Text.Encoding.UTF8.GetString(Convert.FromBase64String(Leitor.ReadLine())))
                                Escritor.WriteLine("334 UGFzc3dvcmQ6")
                                Contas.Add(Text.Encoding.UTF8.GetString(Convert.FromBase64String(Leitor.ReadLine())))
                                Escritor.WriteLine("235 ok")
                            Case "DATA"
                                Escritor.WriteLine("354 fim com .")
                                Dim Texto As New Text.StringBuilder
                                Dim Parte As String = Leitor.ReadLine()
                                Do Until Parte = "."
                                    Texto.AppendLine(Parte)
                                    Parte = Leitor.ReadLine()
                                Loop
                                SyncLock Mensagens
                                    Mensagens.Add(Texto.ToString())
                                End SyncLock
                                Escritor.WriteLine("250 ok")
                            Case "QUIT"
                                Escritor.WriteLine("221 fim")
                                Exit Do
                            Case Else
                                Escritor.WriteLine("250 ok")
                        End Select
                    Loop
                End Using
            Loop
        Catch ex As Exception
        End Try
    End Sub

    ' The names of the files in the zip attached to the message.
    Public Shared Function ArquivosDoZip(ByVal Mensagem As String) As List(Of String)
        Dim Inicio As Integer = Mensagem.IndexOf(vbLf & vbLf, Mensagem.IndexOf("content-disposition: attachment", StringComparison.OrdinalIgnoreCase))
        Dim Fim As Integer = Mensagem.IndexOf("--", Inicio)
        Dim Bytes() As Byte = Convert.FromBase64String(Mensagem.Substring(Inicio, Fim - Inicio).Trim())
        Using Zip As New IO.Compression.ZipArchive(New MemoryStream(Bytes))
            Return Zip.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n).ToList()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Ouvinte.Stop()
    End Sub
End Class
