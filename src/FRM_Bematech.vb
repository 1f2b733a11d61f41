' Generates COTEPE fiscal files from the fiscal printer one day at a time over a user-chosen
' period, lists them in a grid, and mails a zip of the ticked ones. The generate action runs
' CotepArquivoBematech, which calls OpenECF for each day and then CotepeExibeArquivo to rebuild
' the grid. CotepeExibeArquivo rebuilds the grid from the output folder through PreparaDataset and
' stores that folder in CaminhoArz. The e-mail action zips the rows marked in the grid into
' CaminhoArz and passes the zip to EnviaArquivoEmail. The generate action must run before the
' e-mail action, because only CotepeExibeArquivo sets CaminhoArz.
Imports DevExpress.XtraGrid.Columns
Imports System.IO
Public Class FRM_Bematech

    Public Sub New()
        MyBase.New()

        'Chamada requerida pelo Windows Form Designer.
        InitializeComponent()

        'Adicionar qualquer inicialização após a chamada InitializeComponent()

    End Sub

    ''' <summary>
    ''' ds, dt and dr are replaced on every grid rebuild, so they only ever hold the latest file
    ''' list.
    ''' </summary>
    Private ds As DataSet
    Private dt As DataTable
    Private dr As DataRow
    ''' <summary>
    ''' Output folder read from the printer ini file; the e-mail zip is written here.
    ''' </summary>
    Private CaminhoArz As String

    Private Sub FRM_Bematech_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Any failure in the initial setup closes the form before it is shown.
            If PageLoadFRM() = False Then
                Me.Close()
                Exit Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Function PageLoadFRM() As Boolean
        Dim Retorno As Boolean = False
        Try
            ' True also resets both period fields to today, so the form opens on a one-day period.
            LimpaTxtTela(True)
            ' False keeps quiet when no output folder is configured and only fills the grid with
            ' files already on disk.
            CotepeExibeArquivo(False)
            Retorno = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Retorno
    End Function
    ''' <summary>
    ''' Both branches stop the progress timer and zero the bar; only Data = True also resets the
    ''' period to today.
    ''' </summary>
    Private Sub LimpaTxtTela(ByVal Data As Boolean)
        Try
            If Data = False Then
                Timer1.Enabled = False
                pbPorcentagem.Value = 0
            Else
                Timer1.Enabled = False
                txtDataFim.DateTime = Now.ToShortDateString
                txtDataInicio.DateTime = Now.ToShortDateString
                pbPorcentagem.Value = 0
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub PbMenuSair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PbMenuSair.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub pbMenuArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbMenuArquivo.Click
        Try
            CotepArquivoBematech()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnArquivo.Click
        Try
            CotepArquivoBematech()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when every day in the period produced its file and the grid was refreshed.
    ''' Declining the warning or any failure returns False, and Finally stops the progress timer on
    ''' every path.
    ''' </summary>
    Private Function CotepArquivoBematech() As Boolean
        Dim Retorno As Boolean = False

        Try

            'verifica se o periodo colocado pelo usuario está certo
            If OpenFuncao.VerificaPeriodoValido(txtDataInicio.Text, txtDataFim.Text) = False Then
                LimpaeFoco(txtDataInicio, False)
                Exit Try
            End If
            If OpenFuncao.MontaMsgBox("Atenção !!! Será gerado o arquivo COTEPE, não desligue a impressora sob hipótese alguma. Caso desligue a impressora durante este processo, a memória do equipamento pode ser danificada de forma IRREPARÁVEL, continuar ?", 5, "BEMATECH") = vbYes Then
                Timer1.Enabled = True
            Else
                Return False
            End If
            ' Example: a three-day period makes three calls to CotepeArquivoECF, one per day in
            ' ascending order. If the second day fails, the loop stops there and the first day's
            ' file stays on disk.
            Dim i As Date = CDate(txtDataInicio.Text)
            Dim DataFim As Date = CDate(txtDataFim.Text)
            While i <= DataFim
                'faz a leitura MF da impressora, gerando o arquivo Cotepe a partir do parametro passado
                If OpenECF.CotepeArquivoECF(OpenFuncao.Config_Perifericos_Modelo_ECF, i.ToShortDateString, Nothing) = True Then
                    i = DateAdd(DateInterval.Day, 1, i)
                Else
                    LimpaTxtTela(False)
                    OpenFuncao.MontaMsgBox("Erro ao gerar o arquivo Cotepe do dia " & i, 3, "BEMATECH")
                    Exit Try
                End If
            End While
            LimpaTxtTela(False)
            ' True shows the result, so a missing output folder is reported here as a listing
            ' error after the files were generated.
            If CotepeExibeArquivo(True) = True Then
                OpenFuncao.MontaMsgBox("Operação realizada com sucesso !", 1, "BEMATECH")
            Else
                OpenFuncao.MontaMsgBox("Erro ao listar os arquivos gerados, confira-os no diretório configurado !", 3, "BEMATECH")
                Exit Try
            End If
            Retorno = True

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Timer1.Enabled = False
        End Try
        Return Retorno
    End Function

    ''' <summary>
    ''' Alerta = False is used at load time to return False silently; Alerta = True reports a
    ''' missing folder. Returns True once the listing finishes, even if no file matched.
    ''' </summary>
    Private Function CotepeExibeArquivo(ByVal Alerta As Boolean) As Boolean
        Dim Retorno As Boolean = False
        Try

            Dim Arquivo As System.IO.FileInfo
            Dim Aviso As Boolean = False

            Dim Caminho As String
            ' An empty configured value counts as not configured; a missing key falls back to a
            ' default folder.
            Caminho = OpenFuncao.LeDadoArquivoIni("Sistema", "Path", "C:\Bematech\", "C:\WINDOWS\System32\BemaFI32.ini")
            If StrComp(Caminho, "") = 0 Then
                If Alerta = True Then
                    OpenFuncao.MontaMsgBox("O diretório para geração do arquivo Cotepe nao está configurado !", 2, "BEMATECH")
                    Exit Try
                Else
                    Return False
                End If
            Else
                ' The configured folder, without its trailing separator: the zip name adds one.
                CaminhoArz = Caminho.TrimEnd("\"c)
            End If
            ' A fresh table is built on each call, so repeated generation never stacks rows or
            ' tables.
            PreparaDataset()
            VerificaDiretorio(CaminhoArz)
            Dim DiretorioInf As DirectoryInfo
            DiretorioInf = New DirectoryInfo(CaminhoArz)
            'preenche a grade com os arquivos gerados
            For Each Arquivo In DiretorioInf.GetFiles("BEF*")
                If StrComp(Arquivo.Extension, ".mfd") = 0 Then
                Else
                    dr = dt.NewRow
                    dr.Item("Arquivo") = Arquivo.FullName
                    dr.Item("Data") = CDate(OpenFuncao.CotepeArquivoDiaMesAno(Arquivo.Extension)).ToShortDateString
                    dr.Item("Marcar") = False
                    dt.Rows.Add(dr)
                    Aviso = True
                End If
            Next
            ' When no file matched, the grid keeps whatever source it had before.
            If Aviso = True Then
                ds.Tables.Add(dt)
                GridControl1.DataSource = ds.Tables.Item(0)
            End If
            Retorno = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Retorno
    End Function

    ''' <summary>
    ''' Each tick adds 10 to the bar, so it goes 0, 10, ... 100 and then back to 0. Each step sleeps
    ''' 100 ms on the UI thread.
    ''' </summary>
    Private Sub MovimentoPBR()
        Try
            If pbPorcentagem.Value = 100 Then
                pbPorcentagem.Value = 0
                System.Threading.Thread.Sleep(100)
            Else
                pbPorcentagem.Value = pbPorcentagem.Value + 10
                System.Threading.Thread.Sleep(100)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            MovimentoPBR()
        Catch ex As Exception

        End Try
    End Sub
    Private Function PreparaDataset() As Boolean
        Dim Retorno As Boolean = False
        ' Sets the routine name before any error is recorded, so MontaMsgErro and MontaInsertErro
        ' can tag it.
        OpenFuncao.RotinaErro = "PreparaDataset"
        Try
            ds = New DataSet
            dt = New DataTable
            ds.Tables.Clear()
            dt.TableName = "Tabela"
            ' No DataType is set, so this column keeps the default String type and holds the full
            ' file path.
            Dim CampoArquivo As New DataColumn
            CampoArquivo.ColumnName = "Arquivo"
            dt.Columns.Add(CampoArquivo)

            Dim CampoData As New DataColumn
            CampoData.ColumnName = "Data"
            CampoData.DataType = System.Type.GetType("System.DateTime")
            dt.Columns.Add(CampoData)

            Dim CampoMarcar As New DataColumn
            CampoMarcar.ColumnName = "Marcar"
            CampoMarcar.DataType = System.Type.GetType("System.Boolean")
            dt.Columns.Add(CampoMarcar)

            Retorno = True
        Catch ex As Exception
            OpenFuncao.MontaMsgErro(ex.Message, True)
            OpenFuncao.MontaInsertErro(ex.Message)
        End Try
        Return Retorno
    End Function
    Private Sub pbMenuSelecionaPeriodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbMenuSelecionaPeriodo.Click
        Try
            Dim Column As GridColumn = GridView1.Columns.Item("Data")
            Dim Criterio As String
            ' The date literals are written month/day/year because the filter parser reads # dates
            ' in that order whatever the culture. Both bounds are midnight, which includes both
            ' ends of the period since the Data values carry no time.
            Criterio = "[Data] >= #" & CDate(txtDataInicio.Text).Month & "/" & CDate(txtDataInicio.Text).Day & "/" & CDate(txtDataInicio.Text).Year & " 00:00:00.00000# AND [Data] <= #" & CDate(txtDataFim.Text).Month & "/" & CDate(txtDataFim.Text).Day & "/" & CDate(txtDataFim.Text).Year & " 00:00:00.00000#"

            ' The last argument is only the text the grid shows for the filter; Criterio is what
            ' actually filters.
            Column.FilterInfo = New ColumnFilterInfo(ColumnFilterType.Value, Nothing, Criterio, "(([Data]>='" & txtDataInicio.Text & "' AND [Data]<= '" & txtDataFim.Text & "'))")
            GridView1.OptionsView.ColumnAutoWidth = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub ClickFiltroMarcado(ByVal Marca As Boolean)
        Try
            Dim Linha As Integer
            ' DataRowCount counts the rows that pass the active filter, so Mark/Unmark affects
            ' only the rows currently shown, for example those in the selected period.
            For Linha = 0 To GridView1.DataRowCount - 1
                GridView1.SetRowCellValue(Linha, "Marcar", Marca)
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub MenuMarcar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbMenuMarcar.Click
        Try
            ClickFiltroMarcado(True)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub MenuDesmarcar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbMenuDesmarcar.Click
        Try
            ClickFiltroMarcado(False)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub pbMenuEnviaEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbMenuEnviaEmail.Click
        Try
            LimpaeFoco(txtDataInicio, False)
            Dim ArquivoFinalEmail As String
            ' Day, month and year are joined without padding, and any existing zip of that name is
            ' deleted so CreateZip starts an empty archive.
            ArquivoFinalEmail = CaminhoArz & "\Cotepe" & Now.Day & Now.Month & Now.Year & ".zip"
            If IO.File.Exists(ArquivoFinalEmail) Then
                IO.File.Delete(ArquivoFinalEmail)
            End If

            AxActiveZip1.CreateZip(ArquivoFinalEmail, VazioTxt)
            Try
                ' PreservePaths = False stores each file by name only, not with its folder.
                AxActiveZip1.PreservePaths = False
                AxActiveZip1.BasePath = VazioTxt
                Dim i As Integer
                For i = 0 To GridView1.DataRowCount - 1
                    ' A row is included when its check cell shows the text "Checked", so only
                    ' ticked rows that pass the filter go in.
                    If StrComp(GridView1.GetRowCellDisplayText(i, "Marcar"), "Checked") = 0 Then
                        AxActiveZip1.AddFile(GridView1.GetRowCellDisplayText(i, "Arquivo"), VazioTxt)
                    End If
                Next
            Finally
                ' Close runs even if adding a file fails, so the zip is finished before it is
                ' sent.
                AxActiveZip1.Close()
            End Try
            ' Sending is attempted even when no row was ticked; the zip then has no files.
            EnviaArquivoEmail(ArquivoFinalEmail)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both addresses come from prompts pre-filled from the ini file. Each valid address is written
    ''' back as the next default. Returns True once the send has been attempted, whether the send
    ''' reported success or failure.
    ''' </summary>
    Private Function EnviaArquivoEmail(ByVal Arquivo As String) As Boolean
        Dim Retorno As Boolean = False
        Try
            If GridView1.DataRowCount = 0 Then
                OpenFuncao.MontaMsgBox("Nenhum arquivo na lista para ser enviado !", 2, "BEMATECH")
                Exit Try
            End If
            Dim Result, Destinatario, Remetente As String
            Result = InputBox("Confirme o seu e-mail:", "BEMATECH", OpenFuncao.LeDadoArquivoIni("ECF", "Email Cliente", "", "C:\Ms\Sellerionet\Sellerionet.ini"))
            ' InputBox returns an empty string on Cancel, so an empty answer aborts the send
            ' without a message.
            If StrComp(Result, "") = 0 Then
                Return False
            End If
            If OpenFuncao.ValidaEMail(Result) = True Then
                OpenFuncao.EscreveDadoArquivoIni("ECF", "Email Cliente", Result, "C:\Ms\Sellerionet\Sellerionet.ini")
            Else
                Return False
            End If

            ' The customer's own address becomes the sender, and the accountant's address becomes
            ' the recipient.
            Remetente = Result
            Result = InputBox("Confirme o e-mail do contador:", "BEMATECH", OpenFuncao.LeDadoArquivoIni("ECF", "Email Contador", "", "C:\Ms\Sellerionet\Sellerionet.ini"))
            If StrComp(Result, "") = 0 Then
                Return False
            End If
            If OpenFuncao.ValidaEMail(Result) = True Then
                OpenFuncao.EscreveDadoArquivoIni("ECF", "Email Contador", Result, "C:\Ms\Sellerionet\Sellerionet.ini")
            Else
                Return False
            End If

            Destinatario = Result
            If OpenFuncao.MontaMsgBox("Confirma o envio dos arquivos da lista para o e-mail " & Destinatario & " ?", MsgBoxStyle.YesNo, "BEMATECH") = vbNo Then
                Return False
            End If
            If Not File.Exists(Arquivo) Then
                OpenFuncao.MontaMsgBox("Arquivo " & Arquivo & " não encontrado para o envio !", 2, "Envio de e-mail")
                Exit Try
            End If
            Dim Msg As String
            ' The body is HTML; <BR> breaks the lines, and the Config values add the licensed
            ' company's details.
            Msg = "Segue no anexo arquivos cotepe do período " & txtDataInicio.Text & " a " & txtDataFim.Text & " do cliente:" & "<BR>"
            Msg = Msg & Space(1) & "<BR>"
            Msg = Msg & "Razao Social: " & OpenFuncao.ConfigProprietarioLicenca & "<BR>"
            Msg = Msg & "Nome Fantasia: " & OpenFuncao.ConfigNomeFantasia & "<BR>"
            Msg = Msg & "Endereco: " & OpenFuncao.ConfigEndereco & "<BR>"
            Msg = Msg & "Cidade: " & OpenFuncao.ConfigCidade & "<BR>"
            Msg = Msg & "Estado: " & OpenFuncao.ConfigEstado & "<BR>"
            Msg = Msg & "CEP: " & OpenFuncao.ConfigCEP & "<BR>"
            Msg = Msg & "Telefone: " & OpenFuncao.ConfigTelefone & "<BR>"
            Msg = Msg & "CNPJ: " & OpenFuncao.ConfigCNPJ & "<BR>"
            Msg = Msg & "Inscricao: " & OpenFuncao.ConfigIE & "<BR>"
            Msg = Msg & Space(1) & "<BR>"
            Msg = Msg & "O arquivo anexo está zipado, por favor descompacte o seu conteúdo em uma pasta para poder enviar os arquivos para o site." & "<BR>"
            ' The SMTP user and password are read from the ini file on every send, so changes to
            ' it apply without restarting.
            If OpenFuncaoInternet.EnviarEmail(Destinatario, Remetente, "smtp.servidor.example", "Arquivo Cotepe Zipado", Arquivo, Msg, OpenFuncao.LeDadoArquivoIni("BEMATECH", "Usuario Smtp", "", "C:\Ms\Sellerionet\Sellerionet.ini"), OpenFuncao.LeDadoArquivoIni("BEMATECH", "Senha Smtp", "", "C:\Ms\Sellerionet\Sellerionet.ini")) = True Then
                OpenFuncao.MontaMsgBox("E-mail enviado com sucesso !", 1, "Envio de e-mail")
            Else
                OpenFuncao.MontaMsgBox("Problemas ao enviar e-mail !", 3, "Envio de e-mail")
            End If
            Retorno = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Retorno
    End Function
End Class
