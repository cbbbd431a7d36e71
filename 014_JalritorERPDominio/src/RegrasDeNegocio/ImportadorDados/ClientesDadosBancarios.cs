/*
 * Imports customers' bank details from a semicolon-separated CSV temp file into
 * TAB_ClientesDadosBancarios and reports progress through ProgressBar, keyed by guidSessao.
 * ImportarArquivo reads the file twice: first to count lines for the progress total, then to
 * process rows. Each row resolves a customer by code or CPF/CNPJ, then inserts, updates or skips
 * depending on the Acao, and saves at once. Row errors go to the progress log and the loop goes
 * on; other errors set an error message. CarregarVariaveis must run before db is used, and it runs
 * again to replace the context.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados
{
    using System;
    using System.Linq;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.Repositorio.ModelERP;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
    using Evvavex.Util;
    /// <summary>
    /// Holds one EF context per import run; the class is not static, so each instance carries its
    /// own db.
    /// </summary>
    public class ClientesDadosBancarios
    {
        /// <summary>
        /// Replaced by CarregarVariaveis every 500 rows and after unexpected row errors, so code
        /// must not keep references to the old context's tracked entities.
        /// </summary>
        DataBaseEntities db;

        /// <summary>
        /// Builds a fresh context tied to the HTTP context and an audit context from a separate
        /// connection string. Any entities tracked by the previous context are dropped with it.
        /// </summary>
        private void CarregarVariaveis(System.Web.HttpContext contexto)
        {
            db = new DataBaseEntities(true);
            db.Context = contexto;
            db.Auditoria = new ContextAuditoria(new Conn(true, true).StrSQLAutitoria);
        }

        public void ImportarArquivo(string guidSessao, Acao acao, 
            System.Web.HttpContext contexto, System.Text.Encoding encoding)
        {
            // Only an initial value; every later use re-reads the shared status with
            // RetornaStatusProgresso before changing it.
            ProgressBar.StatusProgresso statusProgresso = new ProgressBar.StatusProgresso();

            try
            {
                System.IO.StreamReader srArquivo = null;

                #region Carrega o Arquivo

                CarregarVariaveis(contexto);

                // The file name depends only on the session user's code, so one user has a single
                // upload slot.
                string ArquivoPlanilhaClienteDadosBancarios = "Planilha_ClientesDadosBancarios_" + db.SessionUser.Cod.ToString() + ".csv";
                string NomeArquivoPlanilhaClienteDadosBancarios = contexto.Server.MapPath("~/Arquivos/Temp/" + ArquivoPlanilhaClienteDadosBancarios);

                #endregion

                #region Processa o Arquivo

                try
                {
                    RepositorioEF<TAB_ClientesDadosBancarios> repCliDadosBancarios = new RepositorioEF<TAB_ClientesDadosBancarios>();

                    // Starts at -2, so a 12-line file gives a total of 10. The total is only an
                    // estimate: rows skipped at 103 or 108 are not subtracted, and the count can
                    // be below the processed count.
                    int quantDadosBancariosProcessar = -2;
                    int dadosBancariosProcessado = 0;

                    // First pass only counts lines; the encoding does not affect the count.
                    using (srArquivo = new System.IO.StreamReader(NomeArquivoPlanilhaClienteDadosBancarios, System.Text.Encoding.Default))
                    {
                        while (srArquivo.ReadLine() != null)
                        {
                            quantDadosBancariosProcessar++;
                        }
                    }

                    // Second pass decodes with the caller's encoding. Columns are 0 customer code,
                    // 1 CPF/CNPJ, 2 bank, 3 account, 4 agency, 5 observations, 6 phone.
                    using (srArquivo = new System.IO.StreamReader(NomeArquivoPlanilhaClienteDadosBancarios, encoding))
                    {
                        bool primeiraLinha = false;
                        TAB_ClientesDadosBancarios DadosBancarios = new TAB_ClientesDadosBancarios();
                        int codCliente = 0;
                        TAB_Clientes cliente;
                        TipoDeValidacao tipoValidacao;
                        string nomeClienteFornecedor = string.Empty,
                               banco = string.Empty,
                               agencia = string.Empty,
                               conta = string.Empty,
                               CPFCNPJ = string.Empty;

                        string line = string.Empty;
                        string[] linhaCorrente;

                        while ((line = srArquivo.ReadLine()) != null)
                        {
                            //------------------ Linha por Linha Iniciada ----------------------------
                            db.Configuration.AutoDetectChangesEnabled = false;
                            // The setting above and this assignment are redone on every line
                            // because CarregarVariaveis may have swapped db for a new context
                            // whose change detection is on again and which the repository does not
                            // yet point to.
                            repCliDadosBancarios.Context = db;
                            line = line.Replace("&nbsp", " ");
                            linhaCorrente = line.Split(';');

                            if (linhaCorrente.Count() == 0) { continue; }

                            // Runs once, on the first line read, whether or not it is a header.
                            if (!primeiraLinha)
                            {
                                primeiraLinha = true;

                                if (acao == Acao.ApagarImportar)
                                {
                                    statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                    statusProgresso.StatusAtual = "Excluindo os dados bancários cadastrados.";
                                    ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);

                                    // For ApagarImportar every existing bank record is loaded and
                                    // deleted before any row is processed. This sits outside the
                                    // per-row try, so a failure here ends the whole import through
                                    // the outer catch.
                                    db.TAB_ClientesDadosBancarios.RemoveRange(db.TAB_ClientesDadosBancarios.ToList());
                                    db.SaveChanges();
                                }
                            }

                            try
                            {
                                // A line with fewer than four columns throws here instead; the
                                // general catch logs it and resets the context.
                                if (string.IsNullOrEmpty(linhaCorrente[3].Trim()))//Se estiver sem o conta não tem como salvar
                                {
                                    continue;
                                }

                                // Header detection needs all three labels, compared in lower case,
                                // and "agência" must keep its accent. A header row is skipped
                                // without counting toward progress.
                                if (linhaCorrente[2].ToString().ToLower().Contains("banco") &&
                                    linhaCorrente[4].ToString().ToLower().Contains("agência") &&
                                    linhaCorrente[3].ToString().ToLower().Contains("conta"))
                                {
                                    continue;
                                }

                                // Counted before the customer lookup, so failed and skipped rows
                                // still advance progress and the 500-row reset.
                                dadosBancariosProcessado++;

                                statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                statusProgresso.StatusAtual = string.Format("Importando dados bancários: {0} de {1} ", dadosBancariosProcessado, quantDadosBancariosProcessar);
                                // Decimal division avoids integer truncation: 25 of 200 gives 25 /
                                // 200 * 100 = 12.5 before ConversorHelper.Int converts it.
                                statusProgresso.Percentual = quantDadosBancariosProcessar > 0 ? ConversorHelper.Int(ConversorHelper.Decimal(dadosBancariosProcessado) / quantDadosBancariosProcessar * 100) : 0;
                                // Capped at 99 so that 100 appears only when the loop finishes;
                                // the estimated total can be smaller than the processed count.
                                statusProgresso.Percentual = statusProgresso.Percentual >= 100 ? 99 : statusProgresso.Percentual;

                                ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);

                                // Clears the previous row's values so that the catch blocks never
                                // log a stale customer code or name.
                                DadosBancarios = null;
                                cliente = null;
                                codCliente = 0;
                                nomeClienteFornecedor = string.Empty;
                               banco = string.Empty;
                               agencia = string.Empty;
                               conta = string.Empty;
                               CPFCNPJ = "";
                                

                                codCliente = linhaCorrente[0].Trim().Int();
                                CPFCNPJ = linhaCorrente[1].Trim().SomenteNumeros();
                                // Code 0 means lookup by document. After SomenteNumeros, 11
                                // characters search the CPF column, 14 characters the CNPJ column,
                                // and any other length fails the row.
                                if (codCliente == 0)
                                {
                                    if (CPFCNPJ.Length == 11)
                                    {
                                        cliente = db.TAB_Clientes.Where(cli => cli.CPF.Equals(CPFCNPJ)).FirstOrDefault();
                                    }
                                    else if (CPFCNPJ.Length == 14)
                                    {
                                        cliente = db.TAB_Clientes.Where(cli => cli.CNPJ.Equals(CPFCNPJ)).FirstOrDefault();
                                    }
                                    else
                                    {
                                        throw new RegraDeNegocioException(string.Format("CPF/CNPJ {0} inválido.", linhaCorrente[1].Trim()));
                                    }

                                    if (cliente == null)
                                    {
                                        throw new RegraDeNegocioException(string.Format("Cliente não encontrado para o CPF/CNPJ {0}.", CPFCNPJ));
                                    }
                                }
                                else
                                {
                                    // A nonzero code wins, and column 1 is then ignored.
                                    cliente = db.TAB_Clientes.Where(cli => cli.Cod == codCliente).FirstOrDefault();

                                    if (cliente == null)
                                    {
                                        throw new RegraDeNegocioException(string.Format("Cliente {0} não encontrado.", codCliente));
                                    }
                                }

                                DadosBancarios = new TAB_ClientesDadosBancarios();
                                tipoValidacao = TipoDeValidacao.Gravar;
                                // Account comes from column 3 and agency from column 4, the
                                // reverse of the header's label order.
                                banco = linhaCorrente[2].Trim();
                                agencia = linhaCorrente[4].Trim();
                                conta = linhaCorrente[3].Trim();

                                // Needed on the CPF/CNPJ path, where codCliente was still 0.
                                codCliente = cliente.Cod;
                                nomeClienteFornecedor = cliente.Descricao;

                                // A match needs the same customer, bank, agency and account. For
                                // ApagarImportar there is no lookup, so every row is inserted,
                                // including duplicates within the file.
                                if (acao == Acao.AtualizarImportar || acao == Acao.Importar)
                                {
                                    DadosBancarios = db.TAB_ClientesDadosBancarios.Where(bancos => bancos.CodClientes == codCliente && 
                                                                                                   bancos.Banco.Equals(banco) &&
                                                                                                   bancos.Agencia.Equals(agencia) &&
                                                                                                   bancos.Conta.Equals(conta)).FirstOrDefault();
                                    if (DadosBancarios == null)
                                        DadosBancarios = new TAB_ClientesDadosBancarios();
                                    else
                                    {
                                        // With Importar an existing identical record is skipped
                                        // silently; with AtualizarImportar it is overwritten.
                                        if (acao == Acao.Importar) { continue; }

                                        tipoValidacao = TipoDeValidacao.Atualizar;
                                    }
                                }

                                if (tipoValidacao == TipoDeValidacao.Gravar)
                                {
                                    // Works because each earlier row is saved before the next
                                    // GetNext call.
                                    DadosBancarios.Cod = repCliDadosBancarios.GetNext(c => c.Cod, null, false);
                                }

                                DadosBancarios.CodClientes = codCliente;
                                DadosBancarios.Banco = banco;
                                DadosBancarios.Agencia = agencia;
                                DadosBancarios.Conta = conta;
                                // Columns 5 and 6 are required, so a row with fewer than seven
                                // columns throws here after the customer was found.
                                DadosBancarios.ObservacoesBancarias = linhaCorrente[5].Trim();
                                DadosBancarios.Telefone = linhaCorrente[6].Trim();
                                DadosBancarios.Ativo = true;

                                // If validation throws, nothing is added or marked, so the context
                                // holds nothing pending for that row.
                                DadosBancarios.Validar(tipoValidacao, db);

                                if (tipoValidacao == TipoDeValidacao.Gravar)
                                    db.TAB_ClientesDadosBancarios.Add(DadosBancarios);
                                else
                                    db.Entry(DadosBancarios).State = System.Data.Entity.EntityState.Modified;

                                // Saving per row means a failing row does not undo rows already
                                // saved.
                                db.SaveChanges();

                                // Starts a new context periodically so that tracked entities do
                                // not pile up. Rows skipped at 185 never reach this check.
                                if (dadosBancariosProcessado % 500 == 0)
                                    CarregarVariaveis(contexto);
                            }
                            catch (RegraDeNegocioException rne)
                            {
                                statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                // Business-rule errors are thrown before Add, so the context needs
                                // no reset here.
                                statusProgresso.Log.AppendLine(string.Format("Dados bancários {0} - {1} {2} - [{3}] ", codCliente, nomeClienteFornecedor, rne.Message.RetirarTagHtml(), line));
                                ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);
                            }
                            catch (Exception ex)
                            {
                                // A new context drops any entity left pending by a failed
                                // SaveChanges; otherwise the next row's save would retry it.
                                CarregarVariaveis(contexto);
                                statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                statusProgresso.Log.AppendLine(string.Format("Dados bancários {0} - {1} {2} - [{3}] ", codCliente, nomeClienteFornecedor, ex.Message, line));
                                ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);
                            }
                        }
                    }

                    // Set even when rows failed; failures are only in the log.
                    statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    statusProgresso.Mensagem = "Dados bancários importados com sucesso!";
                    statusProgresso.Percentual = 100;
                    ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);
                }
                catch (RegraDeNegocioException rne)
                {
                    // Reached only by errors outside the per-row try, such as a missing file or a
                    // failed deletion.
                    statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    statusProgresso.Percentual = 0;
                    statusProgresso.Mensagem = "Erro: " + rne.Message.RetirarTagHtml();
                    statusProgresso.StatusAtual = "";
                    ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);
                }
                catch (Exception ex)
                {
                    statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    statusProgresso.Percentual = 0;
                    statusProgresso.Mensagem = "Erro: " + ex.Message;
                    statusProgresso.StatusAtual = "";
                    ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);
                }
                finally
                {
                    if (srArquivo != null)
                    {
                        srArquivo.Close();
                        srArquivo.Dispose();
                    }

                    // The temp file is deleted whether the import succeeded or not, so a retry
                    // needs a new upload.
                    db.Configuration.AutoDetectChangesEnabled = true;
                    ArquivosHelper.DeletarArquivo("~/Arquivos/Temp/", ArquivoPlanilhaClienteDadosBancarios, contexto);
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Catches failures before the inner try, such as context creation or MapPath, and
                // anything thrown in finally. Reporting is wrapped so that a failure while
                // reporting does not escape.
                try
                {
                    statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    statusProgresso.Percentual = 0;
                    statusProgresso.Mensagem = "Erro: " + ex.Message;
                    statusProgresso.StatusAtual = "";
                    ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);
                }
                catch (System.Exception)
                {
                }
            }
        }
    }
}
