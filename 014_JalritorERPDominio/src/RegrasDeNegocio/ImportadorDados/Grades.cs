/*
 * Imports a semicolon-separated grade spreadsheet that was uploaded for the session user, and
 * reports its progress and errors through the session's progress bar. The file is read twice: once
 * to count lines for the percentage, and once to import. Each data row resolves a product, finds
 * or creates a grade and a line/column variant, and posts a stock adjustment whose lot is the
 * variant's code. When the action is ApagarImportar, the first line read also wipes all existing
 * grades, variants and lot-based stock and kardex rows before any row is imported. Row errors are
 * logged and skipped, and the file is deleted at the end.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados
{
    public class Grades
    {
        /// <summary>
        /// Shared context for the whole import; CarregarVariaveis replaces it, so any entity
        /// tracked by the old instance is dropped along with its unsaved changes.
        /// </summary>
        DataBaseEntities db;

        /// <summary>
        /// Builds a fresh context bound to the HTTP context and an audit context; called once at
        /// start, after every failed row, and periodically during the loop.
        /// </summary>
        private void CarregarVariaveis(HttpContext contexto)
        {
            db = new DataBaseEntities(true);

            db.Context = contexto;
            db.Auditoria = new ContextAuditoria(new Conn(true, true).StrSQLAutitoria);
        }

        /// <summary>
        /// Runs the import end to end: resolves the temp file path, counts its lines, imports row
        /// by row inside per-row try/catch blocks, then sets the final message and always deletes
        /// the file.
        /// </summary>
        public void ImportarArquivo(String guidSessao, RegrasDeNegocio.ImportadorDados.Entidades.Acao acao, HttpContext contexto, System.Text.Encoding encoding)
        {
            Componentes.ProgressBar.StatusProgresso progresso = new Componentes.ProgressBar.StatusProgresso();

            try
            {
                StreamReader arquivo = null;

                CarregarVariaveis(contexto);

                String nomeArquivoOrigem = "Planilha_Grades_";
                // The upload is expected under a name keyed to the session user's code, e.g. user
                // 7 gives Planilha_Grades_7.csv in ~/Arquivos/Temp.
                String NomeArquivo = nomeArquivoOrigem + db.SessionUser.Cod + ".csv";
                String EnderecoCompletoArquivo = contexto.Server.MapPath("~/Arquivos/Temp/" + NomeArquivo);

                try
                {
                    var repositorio = new RepositorioEF<ModelERP.TAB_ProdutosGrade>();
                    var repositorioGradeTipo = new RepositorioEF<ModelERP.TAB_ProdutosGradeTipo>();
                    RegrasDeNegocio.Produto.Estoque.Entidades.AcertoEstoque acertoEstoque;

                    String linha;
                    List<String> listLinhas = new List<String>();
                    bool bCabecalho = false;
                    // Starts at -2 so the total shown is the line count minus two, e.g. a file of
                    // 102 lines reports 100 rows to import.
                    int QtdeLinhasimportar = -2;
                    int QtdeLinhasImportadas = 0;

                    // First pass only counts lines and reads with the system default encoding; the
                    // lines collected in listLinhas are not used for the import.
                    using (arquivo = new StreamReader(EnderecoCompletoArquivo, System.Text.Encoding.Default))
                    {
                        while ((linha = arquivo.ReadLine()) != null)
                        {
                            QtdeLinhasimportar++;
                            listLinhas.Add(linha);
                        }
                    }

                    // Second pass does the import with the caller's encoding.
                    using (arquivo = new StreamReader(EnderecoCompletoArquivo, encoding))
                    {
                        ModelERP.TAB_Produtos produto;
                        repositorio.Context = db;
                        repositorioGradeTipo.Context = db;

                        String[] valores;

                        // Next free codes are fetched once and then incremented locally for each
                        // new grade or variant, so new rows get consecutive codes, e.g. 10, 11,
                        // 12.
                        int codGrade = repositorio.GetNext(x => x.Cod);
                        int codGradeTamanho = repositorioGradeTipo.GetNext(x => x.Cod);

                        int codProdutos = 0;
                        int codEmpresas = 0;
                        String descricaoGrade = "";
                        String descricaoProduto = "";
                        String linhaArquivo = "";
                        String colunaArquivo = "";
                        Decimal estoqueImportado = 0;
                        String TextoInformações = "";

                        ModelERP.TAB_ProdutosGrade grade = new ModelERP.TAB_ProdutosGrade();
                        ModelERP.TAB_ProdutosGradeTipo gradeTipo = new ModelERP.TAB_ProdutosGradeTipo();

                        while ((linha = arquivo.ReadLine()) != null)
                        {
                            // Set on every row because the context may have been replaced by
                            // CarregarVariaveis, and the new instance starts with change detection
                            // on.
                            db.Configuration.AutoDetectChangesEnabled = false;
                            Produto.Estoque.Estoque estoque = new Produto.Estoque.Estoque(db);
                            Produto.Preco preco = new Produto.Preco(db);
                            // The literal text "&nbsp" (without semicolon) is turned into a space
                            // before splitting, so it cannot end up inside a column value.
                            linha = linha.Replace("&nbsp", " ");
                            // Columns used: 0 product code, 1 product description, 2 company, 3
                            // grade description, 4 line, 5 column, 6 stock quantity.
                            valores = linha.Split(';');
                            if (valores.Count() == 0) continue;

                            // Runs once, on the first line read, whether that line is a header or
                            // data; the deletion therefore happens before any row is processed.
                            if (!bCabecalho)
                            {
                                bCabecalho = true;
                                if (acao == Entidades.Acao.ApagarImportar)
                                {
                                    progresso = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                    progresso.StatusAtual = "Excluindo as grades existentes.";
                                    Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, progresso, contexto);

                                    // Rows with a non-empty lot are the grade stock, since every
                                    // adjustment posted below uses the variant code as its lot;
                                    // they are loaded before the deletes so the list is taken
                                    // while the grades still exist.
                                    var estoques = db.TAB_ProdutosEstoque.Where(est => !est.Lote.Equals(string.Empty)).ToList();
                                    var kardex = db.TAB_Kardex.Where(kar => !kar.Lote.Equals(string.Empty)).ToList();

                                    // Products are unlinked from grades first. This SQL runs
                                    // directly and does not go through the context.
                                    db.Database.ExecuteSqlCommand("Update dbo.TAB_Produtos set CodProdutosGrade = null, ControlarGrade = 0;");

                                    // Barcodes are unlinked from variants before the variants are
                                    // removed, and variants, which point to their grade, go before
                                    // the grades; each step is saved on its own.
                                    db.Database.ExecuteSqlCommand("UPDATE dbo.TAB_ProdutosCodigoBarra SET CodProdutosGradeTipo = null");
                                    db.TAB_ProdutosGradeTipo.RemoveRange(db.TAB_ProdutosGradeTipo.ToList());
                                    db.SaveChanges();

                                    db.TAB_ProdutosGrade.RemoveRange(db.TAB_ProdutosGrade.ToList());
                                    db.SaveChanges();

                                    db.TAB_ProdutosEstoque.RemoveRange(estoques);
                                    db.SaveChanges();

                                    // All cost history rows are removed, not only lot-based ones,
                                    // before the lot-based kardex rows.
                                    db.TAB_KardexHistoricosCustos.RemoveRange(db.TAB_KardexHistoricosCustos.ToList());
                                    db.SaveChanges();

                                    db.TAB_Kardex.RemoveRange(kardex);
                                    db.SaveChanges();
                                }
                            }

                            try
                            {
                                // Rows with empty columns 4 and 5 are skipped and are not counted as
                                // imported. A row with fewer than 7 columns throws an index
                                // exception, which the generic catch below logs.
                                if (string.IsNullOrEmpty(valores[4].Trim()) && string.IsNullOrEmpty(valores[5].Trim())) continue;
                                // A header row is recognised by keywords in columns 0 and 3 to 6
                                // and is skipped without being counted.
                                if (valores[0].ToString().ToLower().Contains("produto") && valores[3].ToString().ToLower().Contains("grade") && valores[4].ToString().ToLower().Contains("linha") && valores[5].ToString().ToLower().Contains("coluna") && valores[6].ToString().ToLower().Contains("estoque")) continue;

                                QtdeLinhasImportadas++;
                                progresso = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                progresso.StatusAtual = string.Format("Importando grades: {0} de {1} ", QtdeLinhasImportadas, QtdeLinhasimportar);
                                // Percentage of rows counted so far against the total from the
                                // first pass, e.g. 50 of 200 gives 25; Math.Max keeps the divisor
                                // at least 1 for very short files.
                                progresso.Percentual = (decimal)(((Evvavex.Util.ConversorHelper.Decimal(QtdeLinhasImportadas) / (decimal)Math.Max(QtdeLinhasimportar, 1)) * 100).Int());
                                // Capped at 99 while rows are still being processed; only the
                                // final status after the loop sets 100.
                                progresso.Percentual = progresso.Percentual >= 100 ? 99 : progresso.Percentual;
                                Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, progresso, contexto);

                                // Per-row values are cleared so a row that fails early does not
                                // carry data from the previous row.
                                codProdutos = 0;
                                codEmpresas = 0;
                                descricaoGrade = "";
                                descricaoProduto = "";
                                linhaArquivo = "";
                                colunaArquivo = "";
                                estoqueImportado = 0;
                                produto = null;
                                grade = null;
                                gradeTipo = null;

                                codProdutos = valores[0].Trim().Int();
                                codEmpresas = valores[2].Trim().Int();
                                descricaoGrade = valores[3].Trim();
                                descricaoProduto = valores[1].Trim();
                                estoqueImportado = UtilImportador.ConversorHelper.Decimal(valores[6].Trim());
                                linhaArquivo = valores[4].Trim();
                                colunaArquivo = valores[5].Trim();

                                // A code of 0 means the product is looked up by exact description
                                // instead; no match or more than one match is a business error for
                                // this row.
                                if (codProdutos == 0)
                                {
                                    if(descricaoProduto == "") throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Não foi informado Código nem Descrição Produto para grade {0}.", descricaoGrade));

                                    var produtos = db.TAB_Produtos.Where(prod => prod.Descricao.Equals(descricaoProduto)).ToList();
                                    
                                    if(produtos.Count() > 1) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Mais de um produto encontrado para a descrição {0}.", descricaoProduto));

                                    produto = produtos.FirstOrDefault();

                                    if(produto == null) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Produto não encontrado {0}.", descricaoProduto));

                                }
                                else
                                {
                                    produto = db.TAB_Produtos.Where(prod => prod.Cod == codProdutos).FirstOrDefault();
                                    if (produto == null) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Produto {0} não encontrado.", codProdutos));
                                }

                                // Description and code are taken from the database record so
                                // messages and later queries use stored values, whichever column
                                // was used to find it.
                                descricaoProduto = produto.Descricao;
                                codProdutos = produto.Cod;

                                if(string.IsNullOrEmpty(descricaoGrade)) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Descrição da Grade não informada. Produto: {0}", descricaoProduto));

                                TextoInformações = string.Format("Produto {0}, Grade {1} - {2} | {3}", descricaoProduto, descricaoGrade, linhaArquivo, colunaArquivo);
                                
                                if (string.IsNullOrEmpty(linhaArquivo) && string.IsNullOrEmpty(colunaArquivo)) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("Não há Linha nem Coluna não informada para {0}.", TextoInformações));

                                // Grades are matched by exact description; an unknown description
                                // creates a grade that is saved together with the rest of the row.
                                grade = db.TAB_ProdutosGrade.Where(grd => grd.Descricao.Equals(descricaoGrade)).FirstOrDefault();

                                if (grade == null)
                                {
                                    grade = new ModelERP.TAB_ProdutosGrade();

                                    grade.Cod = codGrade++;
                                    grade.Descricao = descricaoGrade;
                                    grade.DataUltimaAlteracao = DateTime.Now;
                                    grade.Ativo = true;

                                    grade.Validar();

                                    db.TAB_ProdutosGrade.Add(grade);
                                }

                                // A product already linked to a grade may only receive variants of
                                // that same grade; a different description rejects the row.
                                if (produto.CodProdutosGrade != null && produto.CodProdutosGrade > 0)
                                {
                                    String descricaoGrdAtual = db.TAB_ProdutosGrade.Where(grd => grd.Cod == produto.CodProdutosGrade).Select(grd => grd.Descricao).FirstOrDefault();

                                    if(descricaoGrdAtual != descricaoGrade) throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format("O tipo de grade é diferente do informado no produto {0}.", TextoInformações));

                                }


                                // Only the non-empty dimensions filter the search, e.g. line "P"
                                // with an empty column matches the first variant of the grade
                                // whose line is "P", whatever its column.
                                var queryGradeTipo = db.TAB_ProdutosGradeTipo.Where(grd => grd.CodProdutosGrade == grade.Cod);

                                if (!string.IsNullOrEmpty(linhaArquivo)) queryGradeTipo = queryGradeTipo.Where(x => x.Linha == linhaArquivo);
                                if (!string.IsNullOrEmpty(colunaArquivo)) queryGradeTipo = queryGradeTipo.Where(x => x.Coluna == colunaArquivo);

                                gradeTipo = queryGradeTipo.FirstOrDefault();

                                if (gradeTipo == null)
                                {
                                    gradeTipo = new ModelERP.TAB_ProdutosGradeTipo();
                                    gradeTipo.Cod = codGradeTamanho++;
                                    gradeTipo.Linha = linhaArquivo;
                                    gradeTipo.Coluna = colunaArquivo;
                                    gradeTipo.OrdemLinha = 0;
                                    gradeTipo.OrdemColuna = 0;
                                    gradeTipo.AtivoLinha = true;
                                    gradeTipo.AtivoColuna = true;
                                    // Linked through the navigation property, so the variant is
                                    // saved with the grade even when the grade was created in this
                                    // same row.
                                    gradeTipo.TAB_ProdutosGrade = grade;
                                    gradeTipo.DataUltimaAlteracao = DateTime.Now;

                                    gradeTipo.Validar();

                                    db.TAB_ProdutosGradeTipo.Add(gradeTipo);
                                }
                                else
                                {
                                    // When reimporting, an existing variant means an earlier row
                                    // already posted stock for it; that product/company kardex
                                    // entry for the lot is removed before the new adjustment.
                                    if (acao == Entidades.Acao.ApagarImportar)
                                    {
                                        var kardexGrade = db.TAB_Kardex.Where(kar => kar.Lote.Equals(gradeTipo.Cod.ToString()) && kar.CodProdutos == codProdutos && kar.TipoEstoque == (byte) Produto.Estoque.Entidades.TipoEstoque.Estoque && kar.CodEmpresas == codEmpresas).FirstOrDefault();
                                        if (kardexGrade != null)
                                        {
                                            db.TAB_Kardex.Remove(kardexGrade);
                                        }
                                    }
                                }

                                // Supplies the current cost and average cost for the adjustment;
                                // when the product has no stock view row, an empty instance is
                                // used and its default cost values are passed on.
                                var prodEstoque = db.VIEW_ProdutosEstoque.Where(est => est.CodProdutos == codProdutos && est.CodEmpresas == codEmpresas && est.TipoEstoque == (int)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque).FirstOrDefault();

                                if (prodEstoque == null) prodEstoque = new ModelERP.VIEW_ProdutosEstoque();

                                var estoqueAtual = db.TAB_ProdutosEstoque.Where(est => est.CodProdutos == codProdutos && est.CodEmpresas == codEmpresas && est.TipoEstoque == (int)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque && est.Lote.Equals(gradeTipo.Cod.ToString())).OrderByDescending(x => x.Cod).FirstOrDefault();

                                acertoEstoque = new RegrasDeNegocio.Produto.Estoque.Entidades.AcertoEstoque();

                                acertoEstoque.CodEmpresas = codEmpresas.Int();
                                // Company code 0 falls back to company 1, e.g. a row whose company
                                // column parses to 0.
                                if (acertoEstoque.CodEmpresas == 0) acertoEstoque.CodEmpresas = 1;

                                acertoEstoque.TipoEstoque = RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque.Byte();
                                if (acertoEstoque.TipoEstoque == 0) acertoEstoque.TipoEstoque = (byte)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque;

                                // The lot is the variant code as text, which ties stock and kardex
                                // rows to the variant and lets the reimport queries find them by
                                // Lote.
                                acertoEstoque.Lote = gradeTipo.Cod.ToString();
                                acertoEstoque.CodProdutos = produto.Cod;

                                // The spreadsheet quantity is passed as the quantity to adjust to,
                                // with a fixed reason marking it as the imported initial stock.
                                acertoEstoque.Quantidade = estoqueImportado;
                                acertoEstoque.Custo = prodEstoque.Custo;
                                acertoEstoque.CustoMedio = prodEstoque.CustoMedio;

                                acertoEstoque.MotivoAcerto = "Estoque Inicial Importado.";

                                estoque.AcertoEstoque(acertoEstoque, false);

                                // The product is reloaded by key and explicitly marked Modified
                                // because change detection is off, so its new grade link and grade
                                // control flag are written by this SaveChanges.
                                produto = db.TAB_Produtos.Find(codProdutos);
                                produto.CodProdutosGrade = grade.Cod;
                                produto.ControlarGrade = 1;

                                db.Entry(produto).State = System.Data.Entity.EntityState.Modified;

                                // Saves each row separately, so a failure in a later row does not
                                // undo rows already imported.
                                db.SaveChanges();

                                if((QtdeLinhasimportar % 500) == 0) CarregarVariaveis(contexto);

                            }
                            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ernd)
                            {
                                // Business-rule errors are logged with the row's context and the
                                // raw line, and the loop carries on with the next line. The
                                // context is recreated first, so a grade or variant the failed row
                                // added is not saved with the next row.
                                CarregarVariaveis(contexto);

                                // The log line holds the row description, the message without HTML
                                // tags and the raw line, so the user can find the failing row in
                                // the file.
                                progresso = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                progresso.Log.AppendLine(string.Format("{0} - [{1}] [{2}] ", TextoInformações, ernd.Message.RetirarTagHtml(), linha));
                                Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, progresso, contexto);
                            }
                            catch (Exception ex)
                            {
                                // Any other error, including a row with fewer than 7 columns or an
                                // unparseable value, is handled like a business error: new
                                // context, log entry, next row.
                                CarregarVariaveis(contexto);

                                progresso = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                                progresso.Log.AppendLine(string.Format("{0} - [{1}] [{2}] ", TextoInformações, ex.Message, linha));
                                Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, progresso, contexto);
                            }
                        }
                    }

                    // The success message is set once the loop ends, even if some rows failed;
                    // those failures are only visible in the log.
                    progresso = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    progresso.Mensagem = "Grades importadas com sucesso!";

                    progresso.Percentual = 100;
                    Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, progresso, contexto);
                }
                catch (Util.UI.Mensagens.Exception.RegraDeNegocioException exnd)
                {
                    // Errors outside the row loop, such as a missing upload file, end the import
                    // with percentage 0 and the message shown as the error.
                    progresso = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    progresso.Percentual = 0;
                    progresso.Mensagem = "Erro: " + exnd.Message.RetirarTagHtml();
                    progresso.StatusAtual = "";
                    Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, progresso, contexto);
                }
                catch (Exception ex)
                {
                    progresso = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    progresso.Percentual = 0;
                    progresso.Mensagem = "Erro: " + ex.Message;
                    progresso.StatusAtual = "";
                    Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, progresso, contexto);
                }
                finally
                {
                    // Runs whatever the outcome: restores change detection on the current context
                    // and deletes the uploaded file, so a failed import needs a new upload.
                    if (arquivo != null)
                    {
                        arquivo.Close();
                        arquivo.Dispose();
                    }

                    db.Configuration.AutoDetectChangesEnabled = true;
                    Util.UI.ArquivosHelper.DeletarArquivo("~/Arquivos/Temp/", NomeArquivo, contexto);
                }
            }
            catch (Exception ex)
            {
                // Catches failures that occur before or outside the inner handlers, such as
                // creating the context or resolving the path; an error while reporting is
                // swallowed so the call itself does not throw.
                try
                {
                    progresso = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    progresso.Percentual = 0;
                    progresso.Mensagem = "Erro: " + ex.Message;
                    progresso.StatusAtual = "";
                    Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, progresso, contexto);
                }
                catch (Exception) { }
            }

        }
    }
}
