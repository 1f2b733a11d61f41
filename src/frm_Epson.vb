''' <summary>
''' Form that has the fiscal printer, through OpenECF, generate COTEPE files one day at a time over
''' a chosen date range, lists matching files from C:\Epson in a grid, and zips and e-mails the rows
''' the user ticks. On load it clears the date fields and fills the grid. Generation, started from
''' the menu or the button, loops over the days and then rebuilds the grid through
''' CotepeExibeArquivo, which recreates the shared ds and dt fields via PreparaDataset on every
''' call. Timer1 drives the progress bar while generation runs. The e-mail path reads its rows from
''' the grid, so files must be listed before anything can be sent.
''' </summary>
Public Class FRM_Epson
    Dim ds As DataSet
    Dim dt As DataTable
    Dim dr As DataRow
    ''' <summary>
    ''' Folder that is scanned for generated files and that receives the zip; CotepeExibeArquivo
    ''' passes it to VerificaDiretorio before reading it.
    ''' </summary>
    Dim CaminhoArz As String = "C:\Epson"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' When PageLoadFRM returns False the form closes at once, and any exception here is swallowed
    ''' so loading never raises.
    ''' </summary>
    Private Sub FRM_Epson_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Not PageLoadFRM() Then
                Me.Close()
                Exit Sub
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The result of CotepeExibeArquivo is not checked, so the form still opens when the first
    ''' listing fails; False comes back only if something throws past the inner handlers.
    ''' </summary>
    Private Function PageLoadFRM() As Boolean
        PageLoadFRM = False
        Try
            LimpaTxtTela(True)

            CotepeExibeArquivo(False)

            PageLoadFRM = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' With Data False it only stops the timer and resets the bar, which is what runs after
    ''' generation ends; with True it also sets both date pickers to today.
    ''' </summary>
    Private Sub LimpaTxtTela(ByVal Data As Boolean)
        Try
            If Not Data Then
                Timer1.Enabled = False
                pbPorcentagem.Value = 0
                Exit Sub
            End If

            Timer1.Enabled = False
            ' Now.ToShortDateString is a text that is turned back into a date, so the time part is
            ' dropped and both fields start at midnight today.
            txtDataFim.DateTime = Now.ToShortDateString
            txtDataInicio.DateTime = Now.ToShortDateString
            pbPorcentagem.Value = 0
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
            CotepArquivoEpson()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnArquivo.Click
        Try
            CotepArquivoEpson()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when every day was generated and the list was rebuilt; an invalid period,
    ''' a declined warning, a failed day or a failed listing all return False.
    ''' </summary>
    Private Function CotepArquivoEpson() As Boolean
        CotepArquivoEpson = False
        Try
            ' When VerificaPeriodoValido rejects the two texts, LimpaeFoco is called on the start
            ' field and nothing else runs.
            If Not OpenFuncao.VerificaPeriodoValido(txtDataInicio.Text, txtDataFim.Text) Then
                LimpaeFoco(txtDataInicio, False)
                Exit Function
            End If

            ' Only Yes goes on. Any other answer leaves before the printer port is touched.
            If OpenFuncao.MontaMsgBox("Atenção !!! Será gerado o arquivo COTEPE, não desligue a impressora sob hipótese alguma. Caso desligue a impressora durante este processo, a memória do equipamento pode ser danificada de forma IRREPARÁVEL, continuar ?", 5, "Epson") = vbYes Then
                ' The timer is switched on here so the bar can move while the printer works; the
                ' Finally block switches it off on every exit path, including early ones.
                Timer1.Enabled = True
            Else
                CotepArquivoEpson = False
                Exit Function
            End If

            Dim Inicio As Date = CDate(txtDataInicio.Text)
            Dim Fim As Date = CDate(txtDataFim.Text)

            If OpenECF.AbrePortaECF(OpenFuncao.Config_Perifericos_Modelo_ECF, "") Then
            End If

            ' One request per day, with the same date as both start and end, and Fim is inclusive
            ' because of <=; a range of day 1 to day 3 makes three calls, and the first failing
            ' day ends the whole run.
            While Inicio <= Fim

                If OpenECF.CotepeArquivoECF(OpenFuncao.Config_Perifericos_Modelo_ECF, Inicio.ToShortDateString, Inicio.ToShortDateString) Then
                    Inicio = DateAdd(DateInterval.Day, 1, Inicio)
                Else
                    LimpaTxtTela(False)
                    OpenFuncao.MontaMsgBox("Erro ao gerar o arquivo Cotepe !", 3, "Epson")
                    Exit Function
                End If

            End While

            ' Stops the bar before the list is rebuilt so the grid shows the files just produced.
            LimpaTxtTela(False)
            If CotepeExibeArquivo(True) Then
                OpenFuncao.MontaMsgBox("Operação realizada com sucesso !", 1, "Epson")
            Else
                OpenFuncao.MontaMsgBox("Erro ao listar os arquivos gerados, confira-os no diretório configurado !", 3, "Epson")
                Exit Function
            End If

            CotepArquivoEpson = True

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Timer1.Enabled = False
        End Try

    End Function

    ''' <summary>
    ''' Builds a new DataSet and table on each call, so rows from an earlier listing are dropped;
    ''' Alerta is not read in the body, and True is returned when the scan finishes even if no file
    ''' matched.
    ''' </summary>
    Private Function CotepeExibeArquivo(ByVal Alerta As Boolean) As Boolean
        CotepeExibeArquivo = False
        Try
            Dim arquivo As System.IO.FileInfo
            Dim diretorio As System.IO.DirectoryInfo
            Dim Existe As Boolean = False

            PreparaDataset()

            VerificaDiretorio(CaminhoArz)

            diretorio = New System.IO.DirectoryInfo(CaminhoArz)

            ' Only names starting with EP are taken, and of those any with no extension or a .txt
            ' or .zip extension are skipped, because the extension is what the date is read from.
            For Each arquivo In diretorio.GetFiles("EP*")

                If arquivo.Extension <> "" And arquivo.Extension <> ".txt" And arquivo.Extension <> ".zip" Then

                    dr = dt.NewRow()
                    dr("Arquivo") = arquivo.FullName
                    ' CotepeArquivoDiaMesAno turns the extension into a date text for CDate; an
                    ' extension that cannot become a date throws, which ends the scan in the Catch
                    ' and returns False.
                    dr("Data") = CDate(OpenFuncao.CotepeArquivoDiaMesAno(arquivo.Extension)).ToShortDateString
                    dr("Marcar") = False
                    dt.Rows.Add(dr)


                    Existe = True

                End If

            Next

            ' The table is attached and bound only when at least one row was added; with no
            ' matching files the grid keeps whatever DataSource it had.
            If Existe Then
                ds.Tables.Add(dt)
                GridControl1.DataSource = ds.Tables(0)
            End If

            CotepeExibeArquivo = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each tick adds 10 until the bar reaches 100 and the next tick sets it back to 0, so a full
    ''' cycle takes eleven ticks, each followed by a 100 ms sleep.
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

    ''' <summary>
    ''' Creates a fresh DataSet and a table named Tabela with Arquivo (left at the default String
    ''' type), Data as DateTime and Marcar as Boolean; the grid, the period filter and the e-mail
    ''' step all refer to these three column names.
    ''' </summary>
    Private Function PreparaDataset() As Boolean
        PreparaDataset = False

        OpenFuncao.RotinaErro = "PreparaDataset"

        Try

            ds = New DataSet
            dt = New DataTable

            ds.Tables.Clear()

            dt.TableName = "Tabela"

            'Arquivo 
            Dim Arquivo As New DataColumn
            Arquivo.ColumnName = "Arquivo"
            dt.Columns.Add(Arquivo)

            'Data 
            Dim Data As New DataColumn
            Data.ColumnName = "Data"
            Data.DataType = Type.GetType("System.DateTime")
            dt.Columns.Add(Data)

            'Marcar
            Dim Marcar As New DataColumn
            Marcar.ColumnName = "Marcar"
            Marcar.DataType = Type.GetType("System.Boolean")
            dt.Columns.Add(Marcar)

            PreparaDataset = True

        Catch ex As Exception
            OpenFuncao.MontaMsgErro(ex.Message, True)
            OpenFuncao.MontaInsertErro(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Filters the Data column to the chosen period; the filter expression writes each date as a #
    ''' literal in month/day/year order, so day 5 of month 3 becomes #3/5/ followed by the year,
    ''' while the last string is built from the texts as typed.
    ''' </summary>
    Private Sub pbMenuSelecionaPeriodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbMenuSelecionaPeriodo.Click
        Try
            GridView1.Columns("Data").FilterInfo = _
            New DevExpress.XtraGrid.Columns.ColumnFilterInfo _
            (DevExpress.XtraGrid.Columns.ColumnFilterType.Custom, Nothing, _
            "[Data] >= #" & CDate(txtDataInicio.Text).Month & "/" & CDate(txtDataInicio.Text).Day & "/" & CDate(txtDataInicio.Text).Year & " 00:00:00.00000# AND [Data] <= #" & CDate(txtDataFim.Text).Month & "/" & CDate(txtDataFim.Text).Day & "/" & CDate(txtDataFim.Text).Year & " 00:00:00.00000#", _
            "(([Data]>='" & txtDataInicio.Text & _
            "' AND [Data]<= '" & txtDataFim.Text & "'))")

            GridView1.OptionsView.ColumnAutoWidth = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes Marca into each row the view counts; DataRowCount counts only the rows that pass the
    ''' current filter, so after the period filter only the visible rows are ticked or cleared.
    ''' </summary>
    Private Sub ClickFiltroMarcado(ByVal Marca As Boolean)
        Try
            Dim iCt As Integer
            For iCt = 0 To GridView1.DataRowCount - 1
                GridView1.SetRowCellValue(iCt, "Marcar", Marca)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub pbMarcaTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbMarcaTodos.Click
        Try
            Me.ClickFiltroMarcado(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub pbMenuDesmarcaTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbMenuDesmarcaTodos.Click
        Try
            Me.ClickFiltroMarcado(False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the zip on each click: an existing file with the same name is deleted, the ticked
    ''' rows are added, and the archive is closed in Finally before EnviaArquivoEmail is called.
    ''' </summary>
    Private Sub pbMenuEnviaEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbMenuEnviaEmail.Click
        Try
            LimpaeFoco(txtDataInicio, False)

            Dim iCt As Integer
            ' Day, month and year are joined with no padding or separators, so day 5 of month 12
            ' gives Cotepe512 followed by the year; a second run on the same day reuses and
            ' replaces that name.
            Dim Arquivo As String = CaminhoArz & "\Cotepe" & Now.Day & Now.Month & Now.Year & ".zip"

            If IO.File.Exists(Arquivo) Then IO.File.Delete(Arquivo)

            AxActiveZip1.CreateZip(Arquivo, VazioTxt)
            Try
                AxActiveZip1.PreservePaths = False
                AxActiveZip1.BasePath = VazioTxt

                For iCt = 0 To GridView1.DataRowCount - 1

                    ' Rows are chosen by the display text of Marcar rather than its Boolean value,
                    ' and the path added to the zip is likewise read as display text.
                    If GridView1.GetRowCellDisplayText(iCt, "Marcar") = "Checked" Then

                        AxActiveZip1.AddFile(GridView1.GetRowCellDisplayText(iCt, "Arquivo"), VazioTxt)

                    End If

                Next

            Finally
                AxActiveZip1.Close()
            End Try

            EnviaArquivoEmail(Arquivo)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True once a send has been attempted, whether or not EnviarEmail succeeded; an empty
    ''' list, a blank or rejected address, a No answer or a missing zip return False.
    ''' </summary>
    Private Function EnviaArquivoEmail(ByVal Arquivo As String) As Boolean
        EnviaArquivoEmail = False
        Try

            ' DataRowCount counts listed rows, not ticked ones, so a list with nothing ticked
            ' passes this check.
            If GridView1.DataRowCount = 0 Then
                OpenFuncao.MontaMsgBox("Nenhum arquivo na lista para ser enviado !", 2, "Epson")
                Exit Function
            End If

            ' Each address is offered with the value saved in the INI as its default and is
            ' written back only when ValidaEMail accepts it; a blank box, which is also what
            ' Cancel returns, ends without saving.
            Dim Email As String = InputBox("Confirme o seu e-mail:", "Epson", OpenFuncao.LeDadoArquivoIni("ECF", "Email Cliente", "", "C:\Ms\Sellerionet\Sellerionet.ini"))

            If Email = "" Then
                EnviaArquivoEmail = False
                Exit Function
            Else
                If OpenFuncao.ValidaEMail(Email) Then
                    OpenFuncao.EscreveDadoArquivoIni("ECF", "Email Cliente", Email, "C:\Ms\Sellerionet\Sellerionet.ini")
                Else
                    EnviaArquivoEmail = False
                    Exit Function
                End If
            End If

            Dim EmailContador As String = InputBox("Confirme o e-mail do contador:", "Epson", OpenFuncao.LeDadoArquivoIni("ECF", "Email Contador", "", "C:\Ms\Sellerionet\Sellerionet.ini"))

            If EmailContador = "" Then
                EnviaArquivoEmail = False
                Exit Function
            Else
                If OpenFuncao.ValidaEMail(EmailContador) Then
                    OpenFuncao.EscreveDadoArquivoIni("ECF", "Email Contador", EmailContador, "C:\Ms\Sellerionet\Sellerionet.ini")
                Else
                    EnviaArquivoEmail = False
                    Exit Function
                End If
            End If

            ' No ends without sending.
            If OpenFuncao.MontaMsgBox("Confirma o envio dos arquivos da lista para o e-mail " & EmailContador & " ?", 4, "Epson") = vbNo Then
                EnviaArquivoEmail = False
                Exit Function
            End If

            If Not System.IO.File.Exists(Arquivo) Then
                OpenFuncao.MontaMsgBox("Arquivo " & Arquivo & " não encontrado para o envio !", 2, "Envio de e-mail")
                Exit Function
            End If

            ' The body is HTML with <BR> line breaks and holds the period typed in the date fields
            ' plus the owner's registration data read from the OpenFuncao configuration
            ' properties.
            Dim Corpo As String = "Segue no anexo arquivos cotepe do período " & txtDataInicio.Text & " a " & txtDataFim.Text & " do cliente:" & "<BR>"
            Corpo = Corpo & Space(1) & "<BR>"
            Corpo = Corpo & "Razao Social: " & OpenFuncao.ConfigProprietarioLicenca & "<BR>"
            Corpo = Corpo & "Nome Fantasia: " & OpenFuncao.ConfigNomeFantasia & "<BR>"
            Corpo = Corpo & "Endereco: " & OpenFuncao.ConfigEndereco & "<BR>"
            Corpo = Corpo & "Cidade: " & OpenFuncao.ConfigCidade & "<BR>"
            Corpo = Corpo & "Estado: " & OpenFuncao.ConfigEstado & "<BR>"
            Corpo = Corpo & "CEP: " & OpenFuncao.ConfigCEP & "<BR>"
            Corpo = Corpo & "Telefone: " & OpenFuncao.ConfigTelefone & "<BR>"
            Corpo = Corpo & "CNPJ: " & OpenFuncao.ConfigCNPJ & "<BR>"
            Corpo = Corpo & "Inscricao: " & OpenFuncao.ConfigIE & "<BR>"
            Corpo = Corpo & Space(1) & "<BR>"
            Corpo = Corpo & "O arquivo anexo está zipado, por favor descompacte o seu conteúdo em uma pasta para poder enviar os arquivos para o site.<BR>"

            ' The accountant's address is passed first and the user's second, and the SMTP user
            ' and password are read from the Epson section of the same INI file.
            If OpenFuncaoInternet.EnviarEmail(EmailContador, Email, "smtp.mail.example", "Arquivo Cotepe Zipado", Arquivo, Corpo, OpenFuncao.LeDadoArquivoIni("Epson", "Usuario Smtp", "", "C:\Ms\Sellerionet\Sellerionet.ini"), OpenFuncao.LeDadoArquivoIni("Epson", "Senha Smtp", "", "C:\Ms\Sellerionet\Sellerionet.ini")) Then
                OpenFuncao.MontaMsgBox("E-mail enviado com sucesso !", 1, "Envio de e-mail")
            Else
                OpenFuncao.MontaMsgBox("Problemas ao enviar e-mail !", 3, "Envio de e-mail")
            End If


            EnviaArquivoEmail = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function


End Class
