' Runs one-time data migrations for a client database, most of which move files from the web
' server's disk into binary columns or into per-client folders, then drop the columns or links
' that pointed at the old layout. Atualizar reads the last stored step number from configuration
' and runs each registered step in key order from that number up to the highest key. After each
' success it writes the next step number back, so a later call resumes where the previous one
' stopped. Every SQL statement and lookup goes through the MOD_Modulo held in modi. Disk paths are
' resolved through HttpContext.Current, so the steps have to run inside a web request.
Imports System.IO
Imports System.Text
Imports System.Web
Imports Jalritor.Util
Imports Jalritor.Util.Conn

Namespace Scripts_ERP
    Friend Class FuncoesAtualizacaoDataBase

        ''' <summary>
        ''' Runs every SQL statement and table lookup in this class, and also supplies the
        ''' configuration read and the error check used by Atualizar.
        ''' </summary>
        Private modi As MOD_Modulo
        ''' <summary>
        ''' Used only for CodigoCliente when locating report-generator files.
        ''' </summary>
        Private dataBase As DataBase
        ''' <summary>
        ''' Gates every conversion: a value of zero or less makes each step skip its file work. It
        ''' also names the per-client folder under the site's parent directory that holds libraries,
        ''' messages and activities.
        ''' </summary>
        Private codigoClientePlanoContratado As Integer

        Public Sub New(ByVal modi As MOD_Modulo, ByVal dataBase As DataBase, ByVal codigoClientePlanoContratado As Integer)
            Me.modi = modi
            Me.dataBase = dataBase
            Me.codigoClientePlanoContratado = codigoClientePlanoContratado
        End Sub

#Region "Funções Privadas"

        ''' <summary>
        ''' Stores the number of the next step to run, and is called by Atualizar after each
        ''' successful step. The UPDATE has no WHERE, so every row of TAB_ConfiguradorGeral receives
        ''' the value.
        ''' </summary>
        Private Sub AtualizaCodigoAtualizacao(ByVal CodigoAtualizacaoDBControleProgramacao As Integer)
            modi.ExecutaSQL("Update TAB_ConfiguradorGeral Set CodigoAtualizacaoDBControleProgramacao = " & CodigoAtualizacaoDBControleProgramacao)
        End Sub

        Private Function ConverterArquivosGeradorRelatoriosPersonalizados() As String

            ' Without a client code no files are read, but the Arquivo column is still dropped, so
            ' the resulting schema is the same as on the full path.
            If codigoClientePlanoContratado <= 0 Then
                modi.ExecutaSQL("ALTER TABLE TAB_GeradorRelatoriosArquivos DROP COLUMN Arquivo;")
                Return String.Empty
            End If

            Dim sql As New StringBuilder
            Dim tabela As DataTable
            Dim caminhoCompleto As String
            Dim arquivoBytes As Byte()
            Dim hexadecimal As String

            sql.Clear()
            sql.AppendLine(" SELECT Cod, Arquivo, CodGeradorRelatorios ")
            sql.AppendLine(" FROM dbo.TAB_GeradorRelatoriosArquivos ")
            ' Only rows that still name a file are loaded.
            sql.AppendLine(" WHERE Arquivo <> '' ")

            tabela = modi.GeraTabela(sql.ToString, "tab")

            If tabela.Rows.Count > 0 Then

                For Each dr As DataRow In tabela.Rows

                    ' MapPath resolves the folder relative to the current request, and the stored
                    ' name is then appended. For example, CodGeradorRelatorios 12 and Arquivo
                    ' a.xlsx give the folder ../{CodigoCliente}/GeradorRelatorios/12/ followed by
                    ' a.xlsx.
                    caminhoCompleto = HttpContext.Current.Server.MapPath($"../{dataBase.CodigoCliente}/GeradorRelatorios/{dr("CodGeradorRelatorios")}/")
                    caminhoCompleto = caminhoCompleto & dr("Arquivo")

                    ' A row whose file is absent gets no bytes, and its file name is gone once the
                    ' column is dropped below.
                    If File.Exists(caminhoCompleto) Then
                        arquivoBytes = File.ReadAllBytes(caminhoCompleto)
                        ' Builds a SQL hex literal. For example, bytes 1F and A0 give "1F-A0" from
                        ' BitConverter, and removing the dashes yields 0x1FA0.
                        hexadecimal = "0x" & BitConverter.ToString(arquivoBytes).Replace("-", "")
                        ' CONVERT with style 1 reads the 0x-prefixed hex text as binary. The whole
                        ' file travels inside the statement text, at roughly twice its byte size.
                        modi.ExecutaSQL("UPDATE TAB_GeradorRelatoriosArquivos SET ArquivoBytes = CONVERT(Varbinary(Max), '" & hexadecimal & "', 1) WHERE Cod = " & dr("Cod"))
                    End If

                Next

            End If

            ' Runs after the loop, so every row's file name has been read before the column
            ' disappears.
            modi.ExecutaSQL("ALTER TABLE TAB_GeradorRelatoriosArquivos DROP COLUMN Arquivo;")

            Return String.Empty
        End Function

        Private Function ConverterCertificadosDigitaisEmpresas()
            ' Unlike the report conversion, a missing client code here leaves the
            ' CertificadoDigital column in place.
            If codigoClientePlanoContratado <= 0 Then
                Return String.Empty
            End If

            Dim sql As New StringBuilder
            Dim tabela As DataTable
            Dim caminhoCompleto As String
            Dim arquivoBytes As Byte()
            Dim hexadecimal As String

            sql.Clear()
            sql.AppendLine(" SELECT Cod ")
            sql.AppendLine(" FROM dbo.TAB_Empresas ")

            tabela = modi.GeraTabela(sql.ToString, "tab")

            If tabela.Rows.Count > 0 Then

                For Each dr As DataRow In tabela.Rows

                    ' Certificates are looked up by company code in the site's bin folder as
                    ' Certi_{Cod}.pfx, and companies without such a file are skipped.
                    caminhoCompleto = HttpContext.Current.Server.MapPath("~\bin\Certi_" & dr("Cod") & ".pfx")

                    If File.Exists(caminhoCompleto) Then
                        arquivoBytes = File.ReadAllBytes(caminhoCompleto)
                        hexadecimal = "0x" & BitConverter.ToString(arquivoBytes).Replace("-", "")
                        modi.ExecutaSQL("UPDATE TAB_Empresas SET CertificadoDigitalBytes = CONVERT(Varbinary(Max), '" & hexadecimal & "', 1) WHERE Cod = " & dr("Cod"))
                    End If

                Next

            End If

            ' The column is dropped even though the bytes came from disk rather than from it.
            ' Companies with no file are left untouched in CertificadoDigitalBytes.
            modi.ExecutaSQL("ALTER TABLE TAB_Empresas DROP COLUMN CertificadoDigital;")

            Return String.Empty
        End Function

        Private Function ConverterArquivosBibliotecas() As String
            If codigoClientePlanoContratado <= 0 Then
                Return String.Empty
            End If

            ' The source folder is shared rather than per client, with one subfolder per library
            ' code.
            Dim caminhoBaseBibliotecas As String = HttpContext.Current.Server.MapPath("~/../CRM/AnexosBiblioteca")

            If Not Directory.Exists(caminhoBaseBibliotecas) Then
                Return String.Empty
            End If

            Dim diretoriosCodBiblioteca As String() = Directory.GetDirectories(caminhoBaseBibliotecas)

            For Each caminhoDiretorioArquivoBiblioteca As String In diretoriosCodBiblioteca
                Dim nomeDiretorioCodBiblioteca As String = Path.GetFileName(caminhoDiretorioArquivoBiblioteca)
                ' The directory name, passed through SomenteNumeros and RetornaZero, becomes the
                ' library code. A result of zero skips the directory.
                Dim codigoBiblioteca As Integer = Convert.ToInt32(modi.RetornaZero(modi.SomenteNumeros(nomeDiretorioCodBiblioteca)))

                If codigoBiblioteca = 0 Then Continue For

                'Valida se o código da bibliote é valido
                codigoBiblioteca = Convert.ToInt32(modi.RetornaZero(modi.PegaCampo("crm.TAB_BibliotecaConteudo", "Cod", codigoBiblioteca, "", "", "Cod")))

                ' A positive result from the lookup in crm.TAB_BibliotecaConteudo is treated as an
                ' existing library. Any other directory is not processed and is removed by the
                ' final delete.
                If codigoBiblioteca > 0 Then

                    'Cada diretório possue o código de uma biblioteca válida, dentro do diretório haverão seus arquivos
                    Dim caminhosArquivos As String() = Directory.GetFiles(caminhoDiretorioArquivoBiblioteca)
                    ' The destination lives in the client's own folder, with one Anexos folder per
                    ' library.
                    Dim caminhoNovoDiretorio As String = HttpContext.Current.Server.MapPath($"~/../{codigoClientePlanoContratado}/CRM/Bibliotecas/{codigoBiblioteca}/Anexos")

                    For Each caminhoArquivoOriginal As String In caminhosArquivos

                        Dim nomeArquivo As String = Path.GetFileName(caminhoArquivoOriginal)
                        ' Quotes are doubled so that a name such as d'agua.pdf fits inside the SQL
                        ' string literals.
                        Dim nomeArquivoSql As String = nomeArquivo.Replace("'", "''")

                        ' The row is inserted before the file is moved, using the file name as
                        ' both description and stored name.
                        Dim res = modi.ExecutaSQL($"Insert Into crm.TAB_BibliotecaConteudoAnexos (CodBibliotecaConteudo, Descricao, Arquivo) Values ({codigoBiblioteca}, '{nomeArquivoSql}', '{nomeArquivoSql}')")

                        If modi.VerificaErro(res) <> "" Then
                            ' Returning here leaves the step number unchanged. Files already moved
                            ' have left the source folder, so a rerun inserts rows only for the
                            ' files that remain.
                            Return res
                        End If

                        'Cria o Diretório se ele não existir
                        If Not Directory.Exists(caminhoNovoDiretorio) Then
                            Directory.CreateDirectory(caminhoNovoDiretorio)
                        End If

                        ' File.Move throws if the destination name already exists, and that
                        ' exception reaches the catch in Atualizar.
                        File.Move(caminhoArquivoOriginal, Path.Combine(caminhoNovoDiretorio, nomeArquivo))

                    Next
                End If

            Next

            Threading.Thread.Sleep(2000)

            ' The recursive delete also removes directories skipped above, together with any files
            ' they still hold.
            Directory.Delete(caminhoBaseBibliotecas, True)

            Threading.Thread.Sleep(500)

            Return String.Empty
        End Function

        ''' <summary>
        ''' Recomputes the stored cost and average cost of selected invoice items from the stock
        ''' ledger, as a single server-side batch, and only for client codes in a fixed allow-list.
        ''' </summary>
        Private Function AjusteCustosNotasItens()

            If codigoClientePlanoContratado <= 0 Then
                Return String.Empty
            End If

            Dim listaAutorizacaoRodar = New List(Of Integer)({27332, 5690, 27014, 29360, 8044, 31186, 477, 12149, 24988, 736, 28240, 10197, 28932, 22616, 2470, 3760, 29823, 27995, 3522, 30112, 1864, 28142, 11584, 94, 3620, 23558, 4030, 2429, 4324, 31429, 28614, 31496, 21539, 21768, 2364, 2399, 29114, 20150, 25852, 3271, 28606, 6386, 10073, 22489, 2879, 19917, 22667, 15024, 20168, 10901, 32611, 30643, 25968, 33049, 9520, 33197, 1660, 3603, 26018, 2291, 21130, 1872, 28193, 31321, 4650, 6114, 18759, 25631, 3409, 12670, 20036, 12165, 12351, 29254, 3425, 23140, 28584, 30937, 30945, 30538, 27677, 33260, 25836, 12963, 31534, 21920, 24694, 493, 29289, 28924, 12858, 26891, 20362, 29637, 19380, 33766, 30040, 28983, 2569, 33073, 26646, 31755, 27901, 12513, 5509, 11339, 442, 1660, 2747, 3930, 5207, 6386, 10740, 10758, 12327, 12637, 12920, 12980, 20508, 20630, 21750, 21792, 21920, 22497, 23159, 23388, 23493, 23523, 23728, 26018, 26646, 27014, 27332, 28363, 29424, 29700, 31402, 31593, 31917, 32050, 32093, 32107, 12858, 2720, 1007, 12998, 30961, 24694, 2879, 19917, 21539, 21130})

            ' Any other client code returns at once with nothing changed. Repeated values in the
            ' list make no difference, since only membership is tested.
            If listaAutorizacaoRodar.Any(Function(x As Integer) x = codigoClientePlanoContratado) = False Then
                Return String.Empty
            End If

            Dim sql As New StringBuilder

            ' dmy makes the day-first date literal below parse correctly, and style 103 in the
            ' filter reads it the same way.
            sql.AppendLine("  Set dateformat dmy; ")
            sql.AppendLine("  Declare @Data as date='08/05/2025'; ")
            sql.AppendLine("  Declare @DataAtual as date = CAST(GETDATE() AS DATE);")
            sql.AppendLine("  ")
            sql.AppendLine("  ")
            ' Leftover temp tables are dropped first so the batch can run again in the same
            ' session.
            sql.AppendLine("  IF OBJECT_ID('tempdb..#NotasItensCorrigirCustos') IS NOT NULL DROP TABLE #NotasItensCorrigirCustos; ")
            sql.AppendLine("  If OBJECT_ID('tempdb..#FiltrosKardex') IS NOT NULL DROP TABLE #FiltrosKardex; ")
            sql.AppendLine("  If OBJECT_ID('tempdb..#KardexFiltrado') IS NOT NULL DROP TABLE #KardexFiltrado; ")
            sql.AppendLine("  ")
            sql.AppendLine("  ")
            sql.AppendLine("  SELECT ")
            sql.AppendLine("       n.CodEmpresas,")
            sql.AppendLine("       n.DataEmissao,")
            sql.AppendLine("       n.CodNaturezaOperacao,")
            sql.AppendLine("       i.CodNotas,")
            sql.AppendLine("       i.Cod AS CodNotaItem,")
            sql.AppendLine("       i.CodProdutos,")
            sql.AppendLine("       ISNULL(il.Lote, '') AS Lote,")
            sql.AppendLine("       i.ValorCusto AS ValorCustoAtual,")
            sql.AppendLine("       i.ValorCustoMedio AS ValorCustoMedioAtual")
            ' Keeps items of invoices with Situacao N, issued on or after the cutoff, whose nature
            ' has Tipo 1 and DevolucaoNotaOrigem 0. The LEFT JOIN gives items without a lot an
            ' empty Lote, which matches ledger rows whose Lote is null.
            sql.AppendLine("  INTO #NotasItensCorrigirCustos")
            sql.AppendLine("  FROM tab_notas n")
            sql.AppendLine("  INNER JOIN TAB_NotasItens i ON i.codnotas = n.cod ")
            sql.AppendLine("  LEFT JOIN TAB_NotasItensLote il ON il.CodNotasItens = i.cod ")
            sql.AppendLine("  INNER JOIN TAB_NaturezaOperacao nat ON nat.cod = n.CodNaturezaOperacao ")
            sql.AppendLine("  WHERE ")
            sql.AppendLine("  -- Filtra somente notas que tenha itens com e sem lote, trazendo todos os itens ")
            sql.AppendLine("  -- Exemplo se a nota tiver 5 itens e um tiver lote, traz os 5 itens  ")
            sql.AppendLine("  -- Se a nota tiver 3 itens e nenhum tiver lote, não traz nada ")
            sql.AppendLine("     i.CodNotas IN ( ")
            sql.AppendLine("                     Select DISTINCT i2.CodNotas  ")
            sql.AppendLine("                     From TAB_NotasItensLote l2 ")
            sql.AppendLine("                     INNER Join TAB_NotasItens i2 ON i2.Cod = l2.CodNotasItens) ")
            sql.AppendLine("     AND n.Situacao = 'N' ")
            sql.AppendLine("     AND n.DataEmissao >= convert(date, @Data,103) ")
            sql.AppendLine("     AND nat.Tipo = 1 ")
            sql.AppendLine("     AND nat.DevolucaoNotaOrigem = 0 ")
            sql.AppendLine("  ")
            sql.AppendLine("  ")
            sql.AppendLine(" -- 2. Tabela para filtro de empresas/produtos/datas ")
            ' Distinct company and product pairs limit the ledger copy to rows the cursor can
            ' actually ask for.
            sql.AppendLine(" Select DISTINCT ")
            sql.AppendLine("     CodEmpresas, ")
            sql.AppendLine("     CodProdutos ")
            sql.AppendLine(" INTO #FiltrosKardex ")
            sql.AppendLine(" FROM #NotasItensCorrigirCustos; ")
            sql.AppendLine("  ")
            sql.AppendLine(" -- 3. Carrega dados relevantes do Kardex para memória ")
            sql.AppendLine(" Select ")
            sql.AppendLine(" k.CodEmpresas, ")
            sql.AppendLine(" k.CodProdutos, ")
            sql.AppendLine(" ISNULL(k.Lote, '') AS Lote, ")
            sql.AppendLine(" k.TipoEstoque, ")
            sql.AppendLine(" k.Data, ")
            sql.AppendLine(" k.Cod, ")
            sql.AppendLine(" k.Custo, ")
            sql.AppendLine(" k.CustoMedio ")
            sql.AppendLine(" INTO #KardexFiltrado ")
            sql.AppendLine(" From TAB_Kardex k ")
            sql.AppendLine(" INNER Join #FiltrosKardex f  ")
            sql.AppendLine(" On k.CodEmpresas = f.CodEmpresas ")
            sql.AppendLine(" And k.CodProdutos = f.CodProdutos ")
            sql.AppendLine(" WHERE ")
            ' Only ledger rows with Situacao E or A and dated up to today are copied.
            sql.AppendLine(" k.Situacao IN ('E', 'A') ")
            sql.AppendLine(" And k.Data <= @DataAtual ;")
            sql.AppendLine(" ")
            sql.AppendLine(" --Aqui faz a magica acontecer, fica super rapido com o indice ")
            sql.AppendLine(" CREATE NONCLUSTERED INDEX IX_KardexTemp ")
            ' The index column order matches the cursor lookup: equality on company, product, lot
            ' and stock type, then newest Data and highest Cod first. That order lets TOP 1 take
            ' the first matching index entry.
            sql.AppendLine(" On #KardexFiltrado (CodEmpresas, CodProdutos, Lote, TipoEstoque, Data DESC, Cod DESC); ")
            sql.AppendLine(" ")
            sql.AppendLine(" ")
            sql.AppendLine("  -- Passo 4: Criar variáveis do cursor ")
            sql.AppendLine("  DECLARE ")
            sql.AppendLine("  @CodNotaItem INT, ")
            sql.AppendLine("  @CodNotas INT, ")
            sql.AppendLine("  @CodEmpresas INT, ")
            sql.AppendLine("  @DataEmissao DATETIME, ")
            sql.AppendLine("  @CodNaturezaOperacao int, ")
            sql.AppendLine("  @CodProdutos INT, ")
            sql.AppendLine("  @Lote VARCHAR(50), ")
            sql.AppendLine("  @Custo DECIMAL(18, 6), ")
            sql.AppendLine("  @CustoMedio DECIMAL(18, 6), ")
            sql.AppendLine("  @NovoCusto DECIMAL(18, 6), ")
            sql.AppendLine("  @NovoCustoMedio DECIMAL(18, 6), ")
            sql.AppendLine("  @TipoEstoqueNatureza int ")
            sql.AppendLine("  ")
            sql.AppendLine("  ")
            sql.AppendLine("   -- Passo 5: Abrir cursor ")
            sql.AppendLine("  Declare cursorNotas CURSOR FOR ")
            sql.AppendLine("  Select CodNotaItem, CodNotas, CodEmpresas, DataEmissao, CodNaturezaOperacao, CodProdutos, Lote, ValorCustoAtual,  ValorCustoMedioAtual ")
            sql.AppendLine("  FROM #NotasItensCorrigirCustos ")
            sql.AppendLine("  ")
            sql.AppendLine("  OPEN cursorNotas ")
            sql.AppendLine("  FETCH Next FROM cursorNotas INTO @CodNotaItem, @CodNotas, @CodEmpresas, @DataEmissao, @CodNaturezaOperacao, @CodProdutos, @Lote, @Custo, @CustoMedio ")
            sql.AppendLine("  While @@FETCH_STATUS = 0 ")
            sql.AppendLine("  BEGIN ")
            sql.AppendLine("  -- Pega o primeiro tipo de estoque que baixa(diminui)  ")
            ' Picks the lowest stock type marked '-' for the item's nature. When none exists or
            ' the value is 0, type 1 is used instead.
            sql.AppendLine("  set @TipoEstoqueNatureza = (select top 1 Tipoestoque ")
            sql.AppendLine("  	                                From VIEW_TipoEstoqueNaturezaOperacao ")
            sql.AppendLine("                                     Where CodNaturezaOperacao = @CodNaturezaOperacao  ")
            sql.AppendLine("                                     And ControlarEstoque = '-' ")
            sql.AppendLine("                                     Order by TipoEstoque); ")
            sql.AppendLine("  ")
            sql.AppendLine("  If ISNULL(@TipoEstoqueNatureza, 0) = 0 ")
            sql.AppendLine("  begin ")
            sql.AppendLine("     set @TipoEstoqueNatureza = 1;	 ")
            sql.AppendLine("  End ")
            sql.AppendLine("  ")
            sql.AppendLine("  ")
            sql.AppendLine("  ---- Buscar custo no kardex")
            ' Example: ledger rows for the same company, product, lot and type dated the 1st (cost
            ' 10), the 5th (cost 12) and the 9th (cost 15), with the invoice issued on the 7th,
            ' give cost 12. Two rows on the same day are decided by the higher Cod.
            sql.AppendLine("  Select TOP 1  ")
            sql.AppendLine("     @NovoCusto = Custo, ")
            sql.AppendLine("     @NovoCustoMedio = CustoMedio ")
            sql.AppendLine("  From #KardexFiltrado ")
            sql.AppendLine("  Where ")
            sql.AppendLine("     CodEmpresas = @CodEmpresas ")
            sql.AppendLine("     And CodProdutos = @CodProdutos ")
            sql.AppendLine("     And ISNULL(Lote, '') = @Lote ")
            sql.AppendLine("     And TipoEstoque = @TipoEstoqueNatureza ")
            sql.AppendLine("     And Data <= @DataEmissao ")
            sql.AppendLine("  ORDER BY Data DESC, Cod DESC; ")
            sql.AppendLine("  ")
            sql.AppendLine("  ")
            sql.AppendLine("  ---- Atualizar item da nota ")
            ' The update runs only when @NovoCusto holds a value. The fetched current costs are
            ' never compared with the new ones.
            sql.AppendLine("  If @NovoCusto Is Not NULL ")
            sql.AppendLine("  BEGIN ")
            sql.AppendLine("  UPDATE TAB_NotasItens ")
            sql.AppendLine("     Set ValorCusto = @NovoCusto, ")
            sql.AppendLine("         ValorCustoMedio = @NovoCustoMedio ")
            sql.AppendLine("  WHERE Cod = @CodNotaItem; ")
            sql.AppendLine("  End ")
            sql.AppendLine("  ")
            sql.AppendLine("  ")
            sql.AppendLine("  -- Próxima linha ")
            sql.AppendLine(" FETCH NEXT FROM cursorNotas INTO @CodNotaItem, @CodNotas, @CodEmpresas, @DataEmissao, @CodNaturezaOperacao, @CodProdutos, @Lote, @Custo,  @CustoMedio ")
            sql.AppendLine(" End ")
            sql.AppendLine(" CLOSE cursorNotas ")
            sql.AppendLine(" DEALLOCATE cursorNotas ")
            sql.AppendLine(" DROP TABLE #NotasItensCorrigirCustos; ")
            sql.AppendLine(" DROP TABLE #FiltrosKardex; ")
            sql.AppendLine(" DROP TABLE #KardexFiltrado; ")

            ' The batch result is not inspected, and the step returns an empty string either way.
            Dim res = modi.ExecutaSQL(sql.ToString())

            Return ""

        End Function

        Private Function ConverterMensagensParaContatos() As String

            If codigoClientePlanoContratado <= 0 Then Return String.Empty

            ' The old layout keeps message files per phone code under MensagensWhatsapp. The new
            ' layout keeps them per contact under MensagensContatos.
            Dim caminhoBase As String = HttpContext.Current.Server.MapPath($"~/../{codigoClientePlanoContratado}/MensagensWhatsapp")

            If Directory.Exists(caminhoBase) Then

                Dim sqlMensagensPorCodTelefone As New StringBuilder

                sqlMensagensPorCodTelefone.AppendLine(" SELECT contato.Cod as CodProvedoresContatos ")
                sqlMensagensPorCodTelefone.AppendLine("        , mensagem.CodTelefones ")
                sqlMensagensPorCodTelefone.AppendLine(" FROM TAB_ProvedoresContatos contato ")
                sqlMensagensPorCodTelefone.AppendLine(" INNER JOIN TAB_MensagensProvedores mensagem ")
                sqlMensagensPorCodTelefone.AppendLine("    ON mensagem.CodTelefones = contato.CodTelefones and mensagem.CaminhoArquivo > '' ")
                ' Returns one row per contact and phone pair among messages with a non-empty
                ' CaminhoArquivo, so a phone linked to several contacts yields several rows.
                sqlMensagensPorCodTelefone.AppendLine(" GROUP BY contato.Cod, mensagem.CodTelefones ")

                Dim tabelaMensagensPorCodTelefone As DataTable = modi.GeraTabela(sqlMensagensPorCodTelefone.ToString, "tab")

                Dim listaCaminhosDeletar As New List(Of String)

                If Not IsNothing(tabelaMensagensPorCodTelefone) AndAlso tabelaMensagensPorCodTelefone.Rows.Count > 0 Then

                    Dim caminhoNovoContato As String = String.Empty
                    Dim caminhoAntigoTelefone As String = String.Empty

                    For Each dr As DataRow In tabelaMensagensPorCodTelefone.Rows

                        Dim codTelefones As Decimal = modi.RetornaZero(dr("CodTelefones"))
                        caminhoAntigoTelefone = HttpContext.Current.Server.MapPath($"~/../{codigoClientePlanoContratado}/MensagensWhatsapp/{modi.RetornaZero(dr("CodTelefones"))}/Arquivos")

                        If Directory.Exists(caminhoAntigoTelefone) Then

                            ' The target folder is named by the contact code and is created on
                            ' demand.
                            caminhoNovoContato = HttpContext.Current.Server.MapPath($"~/../{codigoClientePlanoContratado}/MensagensContatos/{modi.RetornaZero(dr("CodProvedoresContatos"))}/Arquivos")

                            If Not Directory.Exists(caminhoNovoContato) Then
                                Directory.CreateDirectory(caminhoNovoContato)
                            End If

                            Dim arquivos As String() = Directory.GetFiles(caminhoAntigoTelefone)

                            For Each arquivo As String In arquivos

                                Dim caminhoNovo As String = Path.Combine(caminhoNovoContato, Path.GetFileName(arquivo))

                                ' The file is moved first. Then messages of that phone whose
                                ' stored path contains the old folder and the file's base name are
                                ' repointed to the new full path.
                                File.Move(arquivo, caminhoNovo)

                                Dim caminhoNovoSql As String = caminhoNovo.Replace("'", "''")
                                Dim nomeSemExtensaoSql As String = Path.GetFileNameWithoutExtension(arquivo).Replace("'", "''")

                                modi.ExecutaSQL($"UPDATE TAB_MensagensProvedores SET CaminhoArquivo = '{caminhoNovoSql}' WHERE CodTelefones = {codTelefones} and CaminhoArquivo like '%MensagensWhatsapp/{codTelefones}/Arquivos//{nomeSemExtensaoSql}%'")

                            Next

                            ' Old folders are collected and deleted only after all moves, so a
                            ' phone shared by several contacts still finds its directory on later
                            ' rows.
                            listaCaminhosDeletar.Add(caminhoAntigoTelefone)

                        End If
                    Next

                End If

                If listaCaminhosDeletar.Any() Then

                    Threading.Thread.Sleep(2000)

                    For Each caminho As String In listaCaminhosDeletar
                        Directory.Delete(caminho, True)
                    Next

                End If

            End If

            ' The index and foreign key on CodTelefones are dropped before the column, because SQL
            ' Server refuses to drop a column that an index or constraint still depends on. These
            ' statements run even when the MensagensWhatsapp folder does not exist.
            modi.ExecutaSQL(" DROP INDEX IDX_CodTelefones ON TAB_MensagensProvedores ")
            modi.ExecutaSQL(" ALTER TABLE TAB_MensagensProvedores DROP CONSTRAINT FK_TAB_Telefones_TAB_MensagensProvedores_CodTelefones ")
            modi.ExecutaSQL(" ALTER TABLE TAB_MensagensProvedores DROP COLUMN CodTelefones ")

            Return String.Empty
        End Function

        Private Function ConverteArquivosAtividades() As String

            ' Follows the same flow as the library conversion, applied to activity attachments and
            ' crm.TAB_Atividades.
            If codigoClientePlanoContratado <= 0 Then Return String.Empty

            ' Any exception in this step is caught and the step returns an empty string, so
            ' Atualizar records it as done.
            Try

                Dim caminhoAtividades As String = HttpContext.Current.Server.MapPath("~/../CRM/AnexosAtividades")

                If Not Directory.Exists(caminhoAtividades) Then Return String.Empty

                Dim diretoriosCodAtividades As String() = Directory.GetDirectories(caminhoAtividades)

                For Each caminhoDiretorioArquivosAtividade As String In diretoriosCodAtividades
                    Dim nomeDiretorioCodAtividade As String = Path.GetFileName(caminhoDiretorioArquivosAtividade)
                    Dim codAtividade As Integer = Convert.ToInt32(modi.RetornaZero(modi.SomenteNumeros(nomeDiretorioCodAtividade)))

                    If codAtividade = 0 Then Continue For

                    ' Only codes found in crm.TAB_Atividades keep their directory's files. All
                    ' other directories are removed by the final recursive delete.
                    codAtividade = Convert.ToInt32(modi.RetornaZero(modi.PegaCampo("crm.TAB_Atividades", "Cod", codAtividade, "", "", "Cod")))

                    If codAtividade > 0 Then

                        Dim caminhosArquivos As String() = Directory.GetFiles(caminhoDiretorioArquivosAtividade)
                        Dim caminhoNovoDiretorio As String = HttpContext.Current.Server.MapPath($"~/../{codigoClientePlanoContratado}/CRM/Atividades/{codAtividade}/Anexos")

                        For Each caminhoArquivoOriginal As String In caminhosArquivos

                            Dim nomeArquivo As String = Path.GetFileName(caminhoArquivoOriginal)

                            Dim nomeArquivoSql As String = nomeArquivo.Replace("'", "''")

                            ' As with libraries, the insert comes before the move. On an error the
                            ' step stops with the message, and the source folder is kept.
                            Dim res = modi.ExecutaSQL($"Insert Into crm.TAB_AtividadesArquivos (CodAtividades, Descricao, NomeArquivo) Values ({codAtividade}, '{nomeArquivoSql}', '{nomeArquivoSql}')")

                            If modi.VerificaErro(res) <> "" Then
                                Return res
                            End If

                            If Not Directory.Exists(caminhoNovoDiretorio) Then
                                Directory.CreateDirectory(caminhoNovoDiretorio)
                            End If

                            File.Move(caminhoArquivoOriginal, Path.Combine(caminhoNovoDiretorio, nomeArquivo))

                        Next
                    End If
                Next

                Threading.Thread.Sleep(2000)

                Directory.Delete(caminhoAtividades, True)

                Threading.Thread.Sleep(500)

                Return String.Empty

            Catch ex As Exception : End Try

            Return String.Empty

        End Function

        ''' <summary>
        ''' Entry point: runs the pending steps and returns an empty string when all of them finish,
        ''' or else the first error text.
        ''' </summary>
        Friend Function Atualizar() As String

            'ATENÇÃO
            'SEMPRE ADICIONE SUAS ATUALIZAÇÕES DE DADOS(UPDATE'S, FUNÇÕES DE CÓDIGO) NA ÚLTIMA ÓRDEM DE EXECUÇÃO, OU QUANDO NECESSÁRIO EXECUTAR COMANDO ANTES FAÇA EM UMA OVERLOAD DE CONVERSÃO DE
            'INSTRUÇÃO DEVIDO PARA ALTERAR A ESTRUTURA DA TABELA(ADICIONAR CAMPOS, CRIAR TABELAS, CHAVES, ETC)

            Dim codigoAtualizacaoDBControleProgramacao As Integer = modi.PegaConfiguracao("CodigoAtualizacaoDBControleProgramacao", "N")

            ' Keys are step numbers, and gaps are allowed. A new step needs a key above the
            ' current highest, because a database already past a lower key never runs it.
            Dim listaFuncoesAtualizacao As New Dictionary(Of Integer, Func(Of String)) From {
                    {0, Function() Me.ConverterArquivosGeradorRelatoriosPersonalizados()},
                   {1, Function() Me.ConverterCertificadosDigitaisEmpresas()},
                   {2, Function() Me.ConverterArquivosBibliotecas()},
                   {3, Function() Me.ConverterMensagensParaContatos()},
                   {6, Function() Me.ConverteArquivosAtividades()},
                   {7, Function()
                           ' Step 7 starts the cost adjustment on a background task and returns
                           ' immediately. The step number therefore advances to 8 without waiting
                           ' for the SQL batch or seeing its outcome.
                           Task.Run(Async Function()
                                        Await Me.AjusteCustosNotasItens()
                                    End Function)
                           Return String.Empty
                       End Function}
            }

            Try
                ' Example: a stored value of 3 runs key 3, skips the absent 4 and 5, then runs 6
                ' and 7, writing 4, 7 and 8 in turn. A stored value of 8 or more runs nothing.
                For index As Integer = codigoAtualizacaoDBControleProgramacao To listaFuncoesAtualizacao.Keys.Max
                    If Not listaFuncoesAtualizacao.ContainsKey(index) Then Continue For
                    Dim res = listaFuncoesAtualizacao(index).Invoke()
                    If modi.VerificaErro(res) <> "" Then Return res
                    ' Written after each step, so a later call starts at the first unfinished one.
                    AtualizaCodigoAtualizacao(index + 1)
                Next
            Catch ex As Exception
                ' An exception stops the loop, and the step that threw is not recorded, so it runs
                ' again on the next call.
                Return $"Erro: Erro na execução das funções de atualização: {ex.Message}"
            End Try

            Return String.Empty

        End Function

#End Region

    End Class
End Namespace
