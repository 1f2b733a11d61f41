' Lets the user generate the fiscal printer's COTEPE file for a chosen period, list the generated
' files in a grid, tick some of them, zip the ticked ones and email the archive. On load the dates
' are reset to today and the grid is filled from the directory read from the registry. Generation
' validates the period, asks for confirmation, calls the ECF routine with shortened dates and then
' lists the directory again. The fields ds, dt and dr carry the grid's table from PreparaDataset
' to CotepeExibeArquivo, and CaminhoArz keeps the directory found by the last listing, which the
' email path reuses to place the zip. Timer1 drives the progress bar only during generation.
Option Strict Off
Option Explicit On 

Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraEditors.Controls
Imports System.IO

Public Class FRM_Daruma

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' ds and dt are replaced by PreparaDataset on every listing; dr only holds the row being
    ''' filled in the listing loop.
    ''' </summary>
    Private ds As System.Data.DataSet
    Private dt As System.Data.DataTable
    Private dr As System.Data.DataRow
    ''' <summary>
    ''' Set only by CotepeExibeArquivo after a non-empty registry value, so if no listing has
    ''' succeeded the zip path built for email starts with "\Cotepe".
    ''' </summary>
    Private CaminhoArz As String

    'Load Form
    Private Sub FRM_Daruma_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' PageLoadFRM ignores the result of CotepeExibeArquivo, so a missing or unconfigured
            ' directory at load leaves the form open with an empty grid; it only closes if an
            ' exception escapes the two calls.
            If Not PageLoadFRM() Then Me.Close()
        Catch erroException As Exception
        End Try
    End Sub
    'Carrega o PageLoad
    Private Function PageLoadFRM() As Boolean
        PageLoadFRM = False
        Try
            'Limpa os txt da tela
            LimpaTxtTela(True)
            'Exibe os arquivos cotp
            CotepeExibeArquivo(False)
            PageLoadFRM = True
        Catch erroException As Exception
            MsgBox(erroException.Message)
        End Try
    End Function
    'Limpa os textos da tela
    Private Sub LimpaTxtTela(ByVal Data As Boolean)
        Try
            ' False stops the timer and resets the bar but keeps the chosen dates, which is what
            ' the generation path needs afterwards; True also resets both dates to today.
            If Data = False Then
                Timer1.Enabled = False
                pbPorcentagem.Value = 0
            Else
                Timer1.Enabled = False
                ' The short date string is converted back to a date implicitly under Option Strict
                ' Off, so the time of day is dropped.
                txtDataFim.DateTime = Now.ToShortDateString
                txtDataInicio.DateTime = Now.ToShortDateString
                pbPorcentagem.Value = 0
            End If
        Catch erroException As Exception
            MsgBox(erroException.Message)
        End Try
    End Sub
    'Sai do sistema
    Private Sub PbMenuSair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PbMenuSair.Click
        Try
            Me.Close()
        Catch erroException As Exception
        End Try
    End Sub
    'Menu Gerar Arquivo tecla F2
    Private Sub pbMenuArquivo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMenuArquivo.Click
        Try
            ' The Boolean result is ignored here because CotepArquivoDaruma shows its own
            ' messages.
            CotepArquivoDaruma()
        Catch erroException As Exception
        End Try
    End Sub
    'Botao Gerar Arquivo
    Private Sub btnArquivo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnArquivo.Click
        Try
            CotepArquivoDaruma()
        Catch erroException As Exception
        End Try
    End Sub
    'Gera o arquivo Cotepe
    Private Function CotepArquivoDaruma() As Boolean
        CotepArquivoDaruma = False
        Try
            ' An invalid period sends focus back to the start date and stops before the user is
            ' asked to confirm.
            If Not Modulo.OpenFuncao.VerificaPeriodoValido(txtDataInicio.Text, txtDataFim.Text) Then
                Call Modulo.LimpaeFoco(txtDataInicio, False)
                Exit Function
            End If
            ' Only a No answer cancels; any other answer continues to the generation.
            If Modulo.OpenFuncao.MontaMsgBox("Atenção !!! Será gerado o arquivo COTEPE, não desligue a impressora sob hipótese alguma. Caso desligue a impressora durante este processo, a memória do equipamento pode ser danificada de forma IRREPARÁVEL, continuar ?", 5, "DARUMA") = vbNo Then
                CotepArquivoDaruma = False
                Exit Function
            End If
            Dim Inicio As String, Fim As String
            ' Characters 1–6 keep the day, month and both slashes, and characters 9–10 keep the
            ' last two year digits, so a ten-character day/month/four-digit-year text becomes an
            ' eight-character day/month/two-digit-year text for the ECF call.
            Inicio = Mid(txtDataInicio.Text, 1, 6) & Mid(txtDataInicio.Text, 9, 2)
            Fim = Mid(txtDataFim.Text, 1, 6) & Mid(txtDataFim.Text, 9, 2)
            ' Enabled just before the ECF call; the Finally block turns it off again on every
            ' exit, including the early Exit Function paths.
            Timer1.Enabled = True
            'Gera o arquivo cotepe zipado
            If Modulo.OpenECF.CotepeArquivoECF(Modulo.OpenFuncao.Config_Perifericos_Modelo_ECF, Inicio, Fim) Then
                ' Both branches call LimpaTxtTela(False) so the bar resets while the period stays
                ' on screen for the listing and the email body.
                Call LimpaTxtTela(False)
            Else
                Call LimpaTxtTela(False)
                Modulo.OpenFuncao.MontaMsgBox("Erro ao gerar o arquivo Cotepe !", 3, "DARUMA")
                Exit Function
            End If
            ' Alerta is True here so a missing directory is reported, and the success message
            ' appears only when the new listing works.
            If CotepeExibeArquivo(True) Then
                Modulo.OpenFuncao.MontaMsgBox("Operação realizada com sucesso !", 1, "DARUMA")
            Else
                Modulo.OpenFuncao.MontaMsgBox("Erro ao listar os arquivos gerados, confira-os no diretório configurado !", 3, "DARUMA")
                Exit Function
            End If
            CotepArquivoDaruma = True
        Catch erroException As Exception
            MsgBox(erroException.Message)
        Finally
            Timer1.Enabled = False
        End Try
    End Function
    'Exibe os arquivos cotepe
    Private Function CotepeExibeArquivo(ByVal Alerta As Boolean) As Boolean
        CotepeExibeArquivo = False
        Try
            Dim JaTem As Boolean = False
            ' ValorRegistryECF reports success as a Boolean and leaves the value in
            ' OpenECF.RetornoTexto, which the next check reads, so the two steps must stay in this
            ' order.
            If Modulo.OpenECF.ValorRegistryECF("ECF", Modulo.OpenFuncao.Config_Perifericos_Modelo_ECF, "Path") = False Then
                ' With Alerta False, as on load, failure is silent; with True a message is shown.
                ' Both ways the function returns False.
                If Alerta = False Then
                    CotepeExibeArquivo = False
                    Exit Function
                Else
                    Modulo.OpenFuncao.MontaMsgBox("Erro ao ler diretório para geração do arquivo Cotepe !", 2, "DARUMA")
                    Exit Function
                End If
            End If
            ' The files are listed from the configured path, which must not be empty.
            If Modulo.OpenECF.RetornoTexto <> "" Then
                CaminhoArz = Modulo.OpenECF.RetornoTexto
            Else
                If Alerta = False Then
                    CotepeExibeArquivo = False
                    Exit Function
                Else
                    Modulo.OpenFuncao.MontaMsgBox("O diretório para geração do arquivo Cotepe nao está configurado !", 2, "DARUMA")
                    Exit Function
                End If
            End If
            'Monta dataset e datatable
            Call PreparaDataset()
            Call Modulo.VerificaDiretorio(CaminhoArz)
            Dim Diretorio As DirectoryInfo = New DirectoryInfo(CaminhoArz)
            Dim FileInfo As FileInfo
            ' Only files whose names start with DR are listed.
            For Each FileInfo In Diretorio.GetFiles("DR*")
                dr = dt.NewRow
                dr("Arquivo") = FileInfo.FullName
                ' The date comes from the file extension through CotepeArquivoDiaMesAno; CDate
                ' then ToShortDateString drops the time before it is stored in the DateTime
                ' column. An extension that cannot be converted throws, and the catch shows the
                ' message while the grid keeps its previous data.
                dr("Data") = CDate(Modulo.OpenFuncao.CotepeArquivoDiaMesAno(FileInfo.Extension)).ToShortDateString
                dr("Marcar") = False
                dt.Rows.Add(dr)
                JaTem = True
            Next
            'Exibe o dataset
            If JaTem Then
                ds.Tables.Add(dt)
                GridControl1.DataSource = ds.Tables(0)
            End If
            CotepeExibeArquivo = True
        Catch erroException As Exception
            MsgBox(erroException.Message)
        End Try
    End Function
    'Movimenta a barra de progresso
    Private Sub MovimentoPBR()
        Try
            ' Each tick adds 10, so the bar goes 0, 10, … 100 and then back to 0, eleven ticks per
            ' cycle, and each tick also sleeps 100 ms on the form's thread.
            If pbPorcentagem.Value = 100 Then
                pbPorcentagem.Value = 0
                System.Threading.Thread.Sleep(100)
            Else
                pbPorcentagem.Value = pbPorcentagem.Value + 10
                System.Threading.Thread.Sleep(100)
            End If
        Catch erroException As Exception
        End Try
    End Sub
    'Timer que movimenta a barra de progresso
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            MovimentoPBR()
        Catch erroException As Exception
        End Try
    End Sub
    'Prepara dataset e o datatable
    Private Function PreparaDataset() As Boolean
        PreparaDataset = False
        Modulo.OpenFuncao.RotinaErro = "PreparaDataset"
        Try
            'Prepara os dataset
            ds = New DataSet
            dt = New DataTable
            ds.Tables.Clear()
            'prepara o datatable
            dt.TableName = "Tabela"
            'Arquivo
            Dim Arquivo As New DataColumn
            Arquivo.ColumnName = "Arquivo"
            dt.Columns.Add(Arquivo)
            'Data
            Dim Data As New DataColumn
            Data.ColumnName = "Data"
            ' The DateTime type lets the grid's period filter compare dates, and the Boolean
            ' Marcar column backs the check boxes set by the mark and unmark buttons.
            Data.DataType = System.Type.GetType("System.DateTime")
            dt.Columns.Add(Data)
            'Marcar
            Dim Marcar As New DataColumn
            Marcar.ColumnName = "Marcar"
            Marcar.DataType = System.Type.GetType("System.Boolean")
            dt.Columns.Add(Marcar)
            PreparaDataset = True
        Catch erroException As Exception
            Modulo.OpenFuncao.MontaMsgErro(erroException.Message, True)
            Modulo.OpenFuncao.MontaInsertErro(erroException.Message)
        End Try
    End Function
    'Selecina o periodo de resgate para o arquivo COTEPE
    Private Sub pbMenuSelecionaPeriodo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMenuSelecionaPeriodo.Click
        Try
            Dim dtColuna As GridColumn = GridView1.Columns("Data")
            ' The first string is the filter criteria: month/day/year date literals at midnight,
            ' inclusive at both ends. Because stored dates carry no time, files dated on the end
            ' day still pass. The second string is only the text shown for the filter. A date box
            ' that CDate cannot parse throws, and the message is shown.
            dtColuna.FilterInfo = New DevExpress.XtraGrid.Columns.ColumnFilterInfo(ColumnFilterType.Custom, Nothing, "[Data] >= #" & CDate(txtDataInicio.Text).Month & "/" & CDate(txtDataInicio.Text).Day & "/" & CDate(txtDataInicio.Text).Year & " 00:00:00.00000# AND [Data] <= #" & CDate(txtDataFim.Text).Month & "/" & CDate(txtDataFim.Text).Day & "/" & CDate(txtDataFim.Text).Year & " 00:00:00.00000#", "(([Data]>='" & txtDataInicio.Text & "' AND [Data]<= '" & txtDataFim.Text & "'))")
            GridView1.OptionsView.ColumnAutoWidth = True
        Catch erroException As Exception
            MsgBox(erroException.Message)
        End Try
    End Sub
    'Filtra os itens com acao marcado
    Private Sub ClickFiltroMarcado(ByVal Marca As Boolean)
        Try
            Dim QtdRow As Integer
            ' DataRowCount and the row handles 0 to DataRowCount-1 cover the rows the view
            ' currently shows, so with a period filter active only the filtered rows are marked or
            ' unmarked.
            For QtdRow = 0 To GridView1.DataRowCount - 1
                GridView1.SetRowCellValue(QtdRow, "Marcar", Marca)
            Next QtdRow
        Catch erroException As Exception
        End Try
    End Sub
    'Marca todos
    Private Sub pbMarcaTodos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMarcaTodos.Click
        Try
            ClickFiltroMarcado(True)
        Catch erroException As Exception
        End Try
    End Sub
    'desmarca todos
    Private Sub pbDesmarcaTodos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbDesmarcaTodos.Click
        Try
            ClickFiltroMarcado(False)
        Catch erroException As Exception
        End Try
    End Sub
    'envia os arquivos marcados spor email ao contador
    Private Sub pbMenuEnviaEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMenuEnviaEmail.Click
        Try
            Call Modulo.LimpaeFoco(txtDataInicio, False)
            ' Day, month and year are joined without padding, and any older file with the same
            ' name is deleted first so the archive holds only this run's files.
            Dim Arquivo As String = CaminhoArz & "\Cotepe" & Now.Day & Now.Month & Now.Year & ".zip"
            If System.IO.File.Exists(Arquivo) Then
                System.IO.File.Delete(Arquivo)
            End If
            ' The archive is created before files are added, and Close in Finally runs even if
            ' adding a file throws.
            AxActiveZip1.CreateZip(Arquivo, Modulo.VazioTxt)
            Try
                AxActiveZip1.PreservePaths = False
                AxActiveZip1.BasePath = Modulo.VazioTxt
                Dim QtdRow As Integer = 0
                For QtdRow = 0 To GridView1.DataRowCount - 1
                    ' Rows are chosen by comparing the cell's display text with "Checked", not by
                    ' reading the Boolean value, and only rows visible in the view are checked.
                    If GridView1.GetRowCellDisplayText(QtdRow, "Marcar") = "Checked" Then
                        AxActiveZip1.AddFile(GridView1.GetRowCellDisplayText(QtdRow, "Arquivo"), Modulo.VazioTxt)
                    End If
                Next QtdRow
            Finally
                AxActiveZip1.Close()
            End Try
            ' The zip is built and passed on even when no row is ticked, because EnviaArquivoEmail
            ' checks only that the grid has rows.
            Call EnviaArquivoEmail(Arquivo)
        Catch erroException As Exception
            MsgBox(erroException.Message)
        End Try
    End Sub
    Private Function EnviaArquivoEmail(ByVal Arquivo As String) As Boolean
        EnviaArquivoEmail = False
        Try
            ' Counts the rows in the view, not the ticked ones.
            If GridView1.DataRowCount = 0 Then
                Modulo.OpenFuncao.MontaMsgBox("Nenhum arquivo na lista para ser enviado !", 2, "DARUMA")
                Exit Function
            End If
            ' Both addresses are pre-filled from the ini file and written back only after
            ' ValidaEMail accepts them; empty input, including Cancel, and a rejected address both
            ' end the send without a message.
            Dim EmailCliente As String = InputBox("Confirme o seu e-mail:", "DARUMA", Modulo.OpenFuncao.LeDadoArquivoIni("ECF", "Email Cliente", "", "C:\Ms\Sellerionet\Sellerionet.ini"))
            If EmailCliente = "" Then
                EnviaArquivoEmail = False
                Exit Function
            Else
                If Modulo.OpenFuncao.ValidaEMail(EmailCliente) Then
                    Modulo.OpenFuncao.EscreveDadoArquivoIni("ECF", "Email Cliente", EmailCliente, "C:\Ms\Sellerionet\Sellerionet.ini")
                Else
                    EnviaArquivoEmail = False
                    Exit Function
                End If
            End If
            Dim EmailContador As String = InputBox("Confirme o e-mail do contador:", "DARUMA", Modulo.OpenFuncao.LeDadoArquivoIni("ECF", "Email Contador", "", "C:\Ms\Sellerionet\Sellerionet.ini"))
            If EmailContador = "" Then
                EnviaArquivoEmail = False
                Exit Function
            Else
                If Modulo.OpenFuncao.ValidaEMail(EmailContador) Then
                    Modulo.OpenFuncao.EscreveDadoArquivoIni("ECF", "Email Contador", EmailContador, "C:\Ms\Sellerionet\Sellerionet.ini")
                Else
                    EnviaArquivoEmail = False
                    Exit Function
                End If
            End If
            ' Last point where the user can cancel before the archive is checked and sent.
            If Modulo.OpenFuncao.MontaMsgBox("Confirma o envio dos arquivos da lista para o e-mail " & EmailContador & " ?", 4, "DARUMA") = vbNo Then
                EnviaArquivoEmail = False
                Exit Function
            End If
            ' Guards the case where the zip was never created on disk.
            If Not System.IO.File.Exists(Arquivo) Then
                Modulo.OpenFuncao.MontaMsgBox("Arquivo " & Arquivo & " não encontrado para o envio !", 2, "Envio de e-mail")
                Exit Function
            End If
            Dim Mensagem As String
            ' The body is HTML with <BR> breaks and lists the owner's data from the OpenFuncao
            ' configuration properties.
            Mensagem = "Segue no anexo arquivos cotepe do período " & txtDataInicio.Text & " a " & txtDataFim.Text & " do cliente:<BR>"
            Mensagem = Mensagem & Space(1) & "<BR>"
            Mensagem = Mensagem & "Razao Social: " & Modulo.OpenFuncao.ConfigProprietarioLicenca & "<BR>"
            Mensagem = Mensagem & "Nome Fantasia: " & Modulo.OpenFuncao.ConfigNomeFantasia & "<BR>"
            Mensagem = Mensagem & "Endereco: " & Modulo.OpenFuncao.ConfigEndereco & "<BR>"
            Mensagem = Mensagem & "Cidade: " & Modulo.OpenFuncao.ConfigCidade & "<BR>"
            Mensagem = Mensagem & "Estado: " & Modulo.OpenFuncao.ConfigEstado & "<BR>"
            Mensagem = Mensagem & "CEP: " & Modulo.OpenFuncao.ConfigCEP & "<BR>"
            Mensagem = Mensagem & "Telefone: " & Modulo.OpenFuncao.ConfigTelefone & "<BR>"
            Mensagem = Mensagem & "CNPJ: " & Modulo.OpenFuncao.ConfigCNPJ & "<BR>"
            Mensagem = Mensagem & "Inscricao: " & Modulo.OpenFuncao.ConfigIE & "<BR>"
            Mensagem = Mensagem & Space(1) & "<BR>"
            Mensagem = Mensagem & "O arquivo anexo está zipado, por favor descompacte o seu conteúdo em uma pasta para poder enviar os arquivos para o site.<BR>"
            ' The SMTP user and password are read again from the DARUMA section of the ini file on
            ' every send.
            If Modulo.OpenFuncaoInternet.EnviarEmail(EmailContador, EmailCliente, "smtp.mail.example", "Arquivo Cotepe Zipado", Arquivo, Mensagem, Modulo.OpenFuncao.LeDadoArquivoIni("DARUMA", "Usuario Smtp", "", "C:\Ms\Sellerionet\Sellerionet.ini"), Modulo.OpenFuncao.LeDadoArquivoIni("DARUMA", "Senha Smtp", "", "C:\Ms\Sellerionet\Sellerionet.ini")) = True Then
                Modulo.OpenFuncao.MontaMsgBox("E-mail enviado com sucesso !", 1, "Envio de e-mail")
            Else
                Modulo.OpenFuncao.MontaMsgBox("Problemas ao enviar e-mail !", 3, "Envio de e-mail")
            End If
            ' Set to True once a send was attempted, even when EnviarEmail reported failure and
            ' the error message was shown.
            EnviaArquivoEmail = True
        Catch erroException As Exception
            MsgBox(erroException.Message)
        End Try
    End Function
End Class
