/*
 * Imports financial titles from a semicolon-separated file stored under ~/Arquivos/Temp/, with the
 * current user's code in the file name. ImportarArquivo reads the file twice: a first pass counts
 * rows for the progress total, and a second pass takes each data row, resolves its client, checks
 * its fields and saves one title and one cost-center row through the db context built by
 * CarregarVariaveis. With Acao.ApagarImportar, every existing title and its occurrence, collection
 * and cost-center rows are deleted before the first row is handled. A failed row is added to the
 * progress log and the import moves on. Progress and the final status go to ProgressBar under
 * guidSessao, and the temporary file is deleted at the end.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.IO;
using Jalritor.Util.UI;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados
{
    /// <summary>
    /// Holds no state beyond the db context, so one instance carries one import at a time; the
    /// context is replaced during the run, and every use of db must read the field rather than keep
    /// a copy.
    /// </summary>
    public class FinanceiroTitulos
    {
        #region SOMENTE SQL

        #region Variaveis        

        /// <summary>
        /// Current Entity Framework context. CarregarVariaveis replaces it at the start, every 500
        /// imported rows and after any unexpected row error, so work tracked by an earlier instance
        /// is dropped.
        /// </summary>
        DataBaseEntities db;
        /// <summary>
        /// Builds a fresh context tied to the request's HttpContext and gives it an audit context
        /// on the audit connection string. Callers must set repository contexts again afterwards,
        /// which the row loop does on each pass.
        /// </summary>
        private void CarregarVariaveis(HttpContext contexto)
        {
            db = new DataBaseEntities(true);
            db.Context = contexto;
            db.Auditoria = new ContextAuditoria(new Conn(true, true).StrSQLAutitoria);
        }

        #endregion

        #region ImportarArquivo

        /// <summary>
        /// Runs the whole import and reports only through the progress entry for guidSessao; it
        /// throws nothing to the caller. The encoding argument is used only for the pass that reads
        /// row data.
        /// </summary>
        public void ImportarArquivo(string guidSessao, Acao acao, HttpContext contexto, Encoding encoding)
        {
            // A local status object is needed before the try, because every catch block writes
            // through it; each handler reloads the stored entry before changing it.
            ProgressBar.StatusProgresso StatusProgresso = new ProgressBar.StatusProgresso();
            try
            {
                // Declared outside the using blocks so the finally block can see it.
                StreamReader Reader = null;
                CarregarVariaveis(contexto);
                // The uploaded file must already exist under this exact name, built from the
                // logged-in user's code. Reading it fails with an IO error, which the outer
                // handlers report as a failed import.
                String nomeArquivo = "Planilha_FinanceiroTitulos_" + db.SessionUser.Cod + ".csv";
                string ArquivoTemp = contexto.Server.MapPath("~/Arquivos/Temp/" + nomeArquivo);
                try
                {
                    try
                    {
                        RepositorioEF<TAB_FinanceiroTitulos> repTab_FinanceiroTitulos = new RepositorioEF<TAB_FinanceiroTitulos>();

                        List<string> listaLeitura = new List<string>();
                        String linha;
                        bool cabecalho = false;
                        // Starts at -2, so the total shown is the line count minus two. For a
                        // 102-line file the progress reads "of 100".
                        int qtdeTotal = -2;

                        int i = 0;

                        #region Contar Linhas
                        // First pass only counts lines, so the encoding used here has no effect on
                        // the imported values.
                        using (Reader = new StreamReader(ArquivoTemp, Encoding.Default))
                        {
                            while ((linha = Reader.ReadLine()) != null)
                            {
                                qtdeTotal++;

                                listaLeitura.Add(linha);
                            }
                        }
                        #endregion
                        #region Exclusao
                        // Second pass, with the caller's encoding, does the deletion and the
                        // inserts.
                        using (Reader = new StreamReader(ArquivoTemp, encoding))
                        {


                            int codCliente = 0;

                            string[] colunas;

                            #region variaveis ja usada
                            string Tipo;
                            int codEmpresas;
                            int codClientes;
                            string Numero = "";
                            int Sequencia;
                            int codPlanoContas;
                            int codFinanceiroTipoDocumentos;
                            string DataEmissao;
                            string DataVencimento;
                            string DataProgramacao;
                            decimal Valor;
                            int? codBancos;
                            string NossoNumero;
                            string ObservacaoHistorico;
                            int? codFinanceiroTitulosSituacao;
                            int codCentroCustos;
                            int? codSubCentroCustos;
                            byte? TipoCartao;
                            byte? ParcelaCartao;
                            byte? TotalParcelasCartao;
                            string IDTransacaoCartao;
                            string NSUCartao;
                            int? codBandeirasCartao;
                            decimal? ValorTaxaCartao;
                            int? codPlanoContasTaxaCartao;
                            #endregion
                            // Each line is handled on its own: an error in one row is caught
                            // inside the loop, logged, and the next line is read.
                            while ((linha = Reader.ReadLine()) != null)
                            {
                                // Turned off again on every pass because db may have been replaced
                                // by CarregarVariaveis on the previous row; the finally block
                                // turns it back on.
                                db.Configuration.AutoDetectChangesEnabled = false;

                                // Points the repository at the current db so GetNext runs on the
                                // same context the new title is added to, including after a
                                // context swap.
                                repTab_FinanceiroTitulos.Context = db;

                                #region Acerto das colunas

                                // Turns the HTML entity text into a space before splitting, so it
                                // cannot end up inside a field value.
                                linha = linha.Replace("&nbsp", " ");
                                colunas = linha.Split(';');

                                #endregion

                                if (colunas.Count() == 0)
                                {
                                    continue;
                                }

                                // Runs once, on the first line read, whatever that line holds. The
                                // deletion therefore happens before any row is imported, and the
                                // first line then goes through the same checks as every other
                                // line.
                                if (!cabecalho)
                                {
                                    cabecalho = true;

                                    // Deletes in order from the occurrence, collection and
                                    // cost-center tables to the titles table. Each table is loaded
                                    // in full and saved separately before the next one is removed.
                                    if (acao == Acao.ApagarImportar)
                                    {
                                        StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                        StatusProgresso.StatusAtual = "Excluindo os títulos existentes.";
                                        ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);

                                        // ToList pulls every row into memory so RemoveRange can
                                        // mark each one; the time grows with table size.
                                        db.TAB_FinanceiroOcorrencias.RemoveRange(db.TAB_FinanceiroOcorrencias.ToList());
                                        db.SaveChanges();

                                        db.TAB_FinanceiroTitulosCobranca.RemoveRange(db.TAB_FinanceiroTitulosCobranca.ToList());
                                        db.SaveChanges();

                                        db.TAB_FinanceiroTitulosCentrosCusto.RemoveRange(db.TAB_FinanceiroTitulosCentrosCusto.ToList());
                                        db.SaveChanges();

                                        db.TAB_FinanceiroTitulos.RemoveRange(db.TAB_FinanceiroTitulos.ToList());
                                        db.SaveChanges();
                                    }
                                }

                                #region Persistência

                                try
                                {
                                    // Rows with an empty column 4 (the title number) are skipped
                                    // without a log entry. Rows with fewer than five columns throw
                                    // an index error here, which the general handler below logs.
                                    if (string.IsNullOrEmpty(colunas[4].Trim()))
                                    {
                                        continue;
                                    }

                                    #region Inserção

                                    // Skips a header row, recognised by the labels in columns 2,
                                    // 7, 9 and 12, compared case-insensitively. A header elsewhere
                                    // in the file is skipped too.
                                    if (colunas[2].ToString().ToLower().Contains("cliente") && colunas[9].ToString().ToLower().Contains("data de emissão") && colunas[7].ToString().ToLower().Contains("tipo de documento") && colunas[12].ToString().ToLower().Contains("valor"))
                                    {
                                        continue;
                                    }
                                    else
                                    {
                                        // Counts only rows that reach import, including ones that
                                        // later fail, so the "i of total" figure follows rows
                                        // attempted.
                                        i++;

                                        StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);

                                        StatusProgresso.StatusAtual = string.Format("Importando títulos: {0} de {1} ", i, qtdeTotal);
                                        // Whole-number percentage of the counted total. With i =
                                        // 50 and qtdeTotal = 200: 50 / 200 * 100 = 25. A zero or
                                        // negative total shows 0.
                                        StatusProgresso.Percentual = qtdeTotal > 0 ? (decimal)(ConversorHelper.Int(ConversorHelper.Decimal(i) / qtdeTotal * 100)) : 0;
                                        // Capped at 99 so the bar only reaches 100 when the
                                        // success message is set after the loop.
                                        StatusProgresso.Percentual = StatusProgresso.Percentual >= 100 ? 99 : StatusProgresso.Percentual;

                                        ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);

                                        codCliente = 0;

                                        string CPFCNPJ = "";

                                        #region Variaveis

                                        TAB_Clientes cli = null;
                                        TAB_FinanceiroTitulos t = null;
                                        TAB_FinanceiroTitulosCentrosCusto tc = null;

                                        // Fixed column layout: 0 company, 1 type, 2 client code, 3
                                        // CPF/CNPJ, 4 number, 5 sequence, 6 chart of accounts, 7
                                        // document type, 8 status, 9–11 issue, due and scheduled
                                        // dates, 12 value, 13 bank, 14 NossoNumero, 15–16 cost
                                        // centers, 17 note, 18–25 card data. A row with fewer than
                                        // 26 columns fails with an index error.
                                        Tipo = colunas[1].Trim();
                                        codClientes = ConversorHelper.Int(colunas[2].Trim());
                                        CPFCNPJ = TextoHelper.SomenteNumeros(colunas[3].Trim());
                                        Numero = colunas[4].Trim();
                                        codEmpresas = ConversorHelper.Int(colunas[0].Trim());
                                        Sequencia = ConversorHelper.Int(colunas[5].Trim());
                                        Valor = UtilImportador.ConversorHelper.Decimal(colunas[12].Trim());
                                        DataEmissao = colunas[9].Trim();
                                        DataVencimento = colunas[10].Trim();
                                        DataProgramacao = colunas[11].Trim();
                                        codFinanceiroTipoDocumentos = ConversorHelper.Int(colunas[7].Trim());
                                        codBancos = ConversorHelper.Int(colunas[13].Trim());
                                        codFinanceiroTitulosSituacao = ConversorHelper.Int(colunas[8].Trim());
                                        codPlanoContas = ConversorHelper.Int(colunas[6].Trim());
                                        NossoNumero = colunas[14].Trim();
                                        codCentroCustos = ConversorHelper.Int(colunas[15].Trim());
                                        codSubCentroCustos = ConversorHelper.Int(colunas[16].Trim());
                                        ObservacaoHistorico = colunas[17].Trim();
                                        TipoCartao = ConversorHelper.Byte(colunas[18].Trim());
                                        ParcelaCartao = ConversorHelper.Byte(colunas[19].Trim());
                                        TotalParcelasCartao = ConversorHelper.Byte(colunas[20].Trim());
                                        IDTransacaoCartao = colunas[21].Trim();
                                        NSUCartao = colunas[22].Trim();
                                        ValorTaxaCartao = UtilImportador.ConversorHelper.Decimal(colunas[23].Trim());
                                        codBandeirasCartao = ConversorHelper.Int(colunas[24].Trim());
                                        codPlanoContasTaxaCartao = ConversorHelper.Int(colunas[25].Trim());


                                        // A blank scheduled date falls back to the due date, so
                                        // both date fields are filled for the insert.
                                        if (string.IsNullOrEmpty(DataProgramacao))
                                            DataProgramacao = DataVencimento;

                                        // A sequence of 0 is stored as 1.
                                        if (Sequencia == 0)
                                            Sequencia = 1;

                                        #region Buscando cliente

                                        // Client code 0 means look the client up by document
                                        // instead; otherwise the code is looked up directly.
                                        if (codClientes == 0)
                                        {

                                            // The document is reduced to digits first, so a length
                                            // of 11 is taken as CPF and 14 as CNPJ.
                                            // "123.456.789-09" becomes 11 digits and is matched on
                                            // CPF. Any other length is rejected.
                                            if (CPFCNPJ.Length == 11)
                                            {
                                                cli = (from cliaux in db.TAB_Clientes
                                                       where cliaux.CPF.Equals(CPFCNPJ)
                                                       select cliaux).FirstOrDefault();
                                            }
                                            else if (CPFCNPJ.Length == 14)
                                            {
                                                cli = (from cliaux in db.TAB_Clientes
                                                       where cliaux.CNPJ.Equals(CPFCNPJ)
                                                       select cliaux).FirstOrDefault();
                                            }
                                            else
                                            {
                                                throw new RegraDeNegocioException(string.Format("CPF/CNPJ inválido para o título {0}.", Numero));
                                            }

                                            if (cli == null)
                                            {
                                                throw new RegraDeNegocioException(string.Format("Cliente não encontrado para o CPF/CNPJ {0}.", CPFCNPJ));
                                            }
                                        }
                                        else
                                        {
                                            // A code that matches no client is a business error
                                            // for this row only.
                                            cli = (from cliaux in db.TAB_Clientes
                                                   where cliaux.Cod == codClientes
                                                   select cliaux).FirstOrDefault();

                                            if (cli == null)
                                            {
                                                throw new RegraDeNegocioException(string.Format("Cliente {0} não encontrado.", codClientes));
                                            }
                                        }

                                        // The stored client code always comes from the found
                                        // record, whichever lookup found it.
                                        codCliente = cli.Cod;

                                        #endregion

                                        if (string.IsNullOrEmpty(Numero))
                                            throw new RegraDeNegocioException(string.Format("Número não informado para título do cliente {0}, data de emissão {1}.", codCliente, DataEmissao));

                                        // Only the exact uppercase values R and P are accepted;
                                        // the value was trimmed but not upper-cased.
                                        if (Tipo != "R" && Tipo != "P")
                                            throw new RegraDeNegocioException(string.Format("Tipo informado incorretamente para o título número {0}.", Numero));

                                        if (string.IsNullOrEmpty(DataEmissao))
                                            throw new RegraDeNegocioException(string.Format("Data de Emissão não informada para o título número {0}.", Numero));

                                        if (string.IsNullOrEmpty(DataVencimento))
                                            throw new RegraDeNegocioException(string.Format("Data de Vencimento não informada para o título número {0}.", Numero));

                                        if (codEmpresas == 0)
                                            throw new RegraDeNegocioException(string.Format("Empresa não informada para o título número {0}.", Numero));

                                        // Cost center 0 defaults to 1, while sub cost center 0
                                        // becomes null, so the sub center is optional and the
                                        // center is not.
                                        if (codCentroCustos == 0)
                                            codCentroCustos = 1;

                                        if (codSubCentroCustos == 0)
                                            codSubCentroCustos = null;

                                        #region Persiste o Título

                                        t = new TAB_FinanceiroTitulos();

                                        // The code comes from the repository rather than from the
                                        // file, so codes in the spreadsheet are never used for the
                                        // title.
                                        t.Cod = repTab_FinanceiroTitulos.GetNext(x => x.Cod);
                                        t.Tipo = Tipo;
                                        t.CodEmpresas = codEmpresas;
                                        t.CodClientes = codCliente;
                                        t.Numero = Numero;
                                        t.Sequencia = Sequencia;
                                        t.CodPlanoContas = codPlanoContas;
                                        t.CodFinanceiroTipoDocumentos = codFinanceiroTipoDocumentos;
                                        t.DataEmissao = UtilImportador.ConversorHelper.DateNull(DataEmissao);
                                        t.DataVencimento = UtilImportador.ConversorHelper.DateNull(DataVencimento);
                                        t.DataProgramacao = UtilImportador.ConversorHelper.DateNull(DataProgramacao);
                                        t.Valor = Valor;
                                        t.CodBancos = codBancos;
                                        t.NossoNumero = NossoNumero;
                                        // Fields with no column in the file get fixed values: zero
                                        // discounts, fees, commissions, salesperson and payment
                                        // amounts, and empty strings for bank-slip and
                                        // debit-account data.
                                        t.Taxa = 0;
                                        t.DescontoPontualidadePercentual = 0;
                                        t.DescontoPontualidadeValor = 0;
                                        t.DescontoAntecipacao = 0;
                                        t.DescontoPontualidade = 0;
                                        t.CodVendedores = 0;
                                        t.CodVendedoresAuxiliar = 0;
                                        t.ComissaoVendedor = 0;
                                        t.ComissaoVendedorAuxiliar = 0;
                                        // Fixed history code, payment form "P" and user codes for
                                        // every imported title, whoever runs the import.
                                        t.CodHistoricos = 1;
                                        t.ObservacaoHistorico = ObservacaoHistorico;
                                        t.CodFinanceiroTitulosSituacao = codFinanceiroTitulosSituacao;
                                        t.ValorPago = 0;
                                        t.FormaPagamento = "P";
                                        t.CodUsuarios = 20;
                                        t.CodUsuariosCriacao = 20;
                                        t.Registro = "";
                                        t.Boleto = 0;
                                        t.LinhaDigitavel = "";
                                        t.Adiantamento = 0;
                                        t.DebitoConta = false;
                                        t.DCAgencia = "";
                                        t.DCCOnta = "";
                                        t.CodNaturezaOperacao = 0;
                                        t.TipoCartao = TipoCartao;
                                        t.ParcelaCartao = ParcelaCartao;
                                        t.TotalParcelasCartao = TotalParcelasCartao;
                                        t.IDTransacaoCartao = IDTransacaoCartao;
                                        t.NSUCartao = NSUCartao;
                                        t.CodBandeirasCartao = codBandeirasCartao;
                                        t.ValorTaxaCartao = ValorTaxaCartao;
                                        t.CodPlanoContasTaxaCartao = codPlanoContasTaxaCartao;

                                        // Validation runs before Add, so a title that fails it
                                        // never enters the context and nothing is left to clean
                                        // up.
                                        t.Validar(TipoDeValidacao.Adicionar, db);

                                        db.TAB_FinanceiroTitulos.Add(t);

                                        #endregion
                                        #region Persiste o centro de custo

                                        // Each title gets exactly one cost-center row that carries
                                        // its full value.
                                        tc = new TAB_FinanceiroTitulosCentrosCusto();

                                        tc.CodCentrosCusto = codCentroCustos;
                                        tc.Valor = ConversorHelper.Decimal(t.Valor);
                                        // Linked through the navigation property, so the title's
                                        // code does not need copying into this row.
                                        tc.TAB_FinanceiroTitulos = t;
                                        tc.CodSubCentrosCusto = codSubCentroCustos;

                                        db.TAB_FinanceiroTitulosCentrosCusto.Add(tc);

                                        #endregion

                                        // One save per row writes the title and its cost-center
                                        // row together.
                                        db.SaveChanges();

                                        // Every 500 imported rows the context is rebuilt, so
                                        // tracked entities do not pile up over a long file; the
                                        // next pass sets the repository onto the new context.
                                        if (i % 500 == 0)
                                            CarregarVariaveis(contexto);
                                        #endregion
                                    }

                                    #endregion
                                }
                                catch (RegraDeNegocioException ex)
                                {
                                    // Business-rule failures are logged with the number, the
                                    // message without HTML tags and the raw line, and the context
                                    // is kept, since nothing was added for this row.
                                    StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                    StatusProgresso.Log.AppendLine(string.Format("Título {0} - {1} - [{2}] ", Numero, ex.Message.RetirarTagHtml(), linha));
                                    ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                                }
                                catch (Exception ex)
                                {
                                    // On any other error, such as a failed SaveChanges, the
                                    // context is rebuilt first. Entities that failed to save stay
                                    // in the Added state and would be sent again with the next
                                    // row's save.
                                    CarregarVariaveis(contexto);
                                    StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                    StatusProgresso.Log.AppendLine(string.Format("Título {0} - {1} - [{2}] ", Numero, ex.Message, linha));
                                    ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                                }
                                #endregion
                            }
                        }
                        #endregion

                        // Reached after the last line even if rows failed; those failures are only
                        // in the log.
                        StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                        StatusProgresso.Mensagem = "Títulos importados com sucesso!";
                        StatusProgresso.Percentual = 100;

                        ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                    }
                    catch (RegraDeNegocioException ex)
                    {
                        // Errors outside the row loop, including the deletion step and the first
                        // pass, end the import with 0% and the message.
                        StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                        StatusProgresso.Percentual = 0;
                        StatusProgresso.Mensagem = "Erro: " + ex.Message.RetirarTagHtml();
                        StatusProgresso.StatusAtual = "";

                        ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                    }
                    catch (Exception ex)
                    {
                        // Unexpected errors are reported the same way, with the message shown as
                        // is.
                        StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                        StatusProgresso.Percentual = 0;
                        StatusProgresso.Mensagem = "Erro: " + ex.Message;
                        StatusProgresso.StatusAtual = "";

                        ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                    }
                }
                finally
                {
                    // Closes the reader if an error left it open; on the normal path the using
                    // blocks have already disposed it.
                    if (Reader != null)
                    {
                        Reader.Close();
                        Reader.Dispose();
                    }

                    // Applied to whichever context db points to at this moment.
                    db.Configuration.AutoDetectChangesEnabled = true;

                    // The temporary file is deleted whether the import succeeded or failed, so a
                    // retry needs a new upload.
                    ArquivosHelper.DeletarArquivo("~/Arquivos/Temp/", nomeArquivo, contexto);
                }
            }
            catch (Exception ex)
            {

                // Reporting the failure may itself fail, for example when the progress entry
                // cannot be read; that second error is ignored so nothing reaches the caller.
                try
                {
                    StatusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    StatusProgresso.Percentual = 0;
                    StatusProgresso.Mensagem = "Erro: " + ex.Message;
                    StatusProgresso.StatusAtual = "";

                    ProgressBar.AtualizaStatusProgresso(guidSessao, StatusProgresso, contexto);
                }
                catch (Exception)
                {
                }
            }
        }

        #endregion

        #endregion
    }
}
