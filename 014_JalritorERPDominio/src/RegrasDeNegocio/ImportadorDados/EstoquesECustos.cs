/*
 * Imports stock quantities, limits, costs, lots and locations for products from a
 * semicolon-separated file uploaded under a per-user name, reporting progress and per-line errors
 * through a session progress bar. ImportarArquivo first reads the whole file, using the header row
 * to map optional columns to indexes and keeping the other lines for later. Depending on the
 * action, it may then wipe all stock, kardex and lot data and reseed identities. It then posts one
 * stock adjustment per kept line. A value missing from a line falls back to the existing stock
 * entry when updating, or to zero or empty otherwise. Every step shares the context in _db, which
 * is replaced every 500 processed lines and after unexpected errors.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados
{
    using Mensagens = Jalritor.Util.UI.Mensagens;
    /// <summary>
    /// Holds no state besides _db, which ImportarArquivo creates and replaces as it runs.
    /// </summary>
    public class EstoquesECustos
    {
        /// <summary>
        /// Context used for every query and save. CarregarVariaveis replaces it, so the helpers
        /// built on it are created per line rather than once.
        /// </summary>
        DataBaseEntities _db;

        /// <summary>
        /// Builds a fresh context bound to the request, with an audit context on the audit
        /// connection string. Calling it again discards the previous context and everything it
        /// tracks. The import does this to keep the tracker small and to recover after unexpected
        /// errors.
        /// </summary>
        void CarregarVariaveis(HttpContext contexto)
        {
            this._db = new DataBaseEntities(true);
            this._db.Context = contexto;
            this._db.Auditoria = new ContextAuditoria(new Repositorio.Conn(true, true).StrSQLAutitoria);
        }

        /// <summary>
        /// Runs the whole import in one call. guidSessao selects the progress entry the caller
        /// reads, acao chooses skip, update or wipe-and-reload behaviour, and encoding decodes the
        /// file. Errors do not escape; they end up in the status message or the per-line log.
        /// </summary>
        public void ImportarArquivo(String guidSessao, Acao acao, HttpContext contexto, Encoding encoding)
        {
            // Before every update, status is replaced by the stored status read back from the
            // session, so this initial object is never written back.
            Componentes.ProgressBar.StatusProgresso status = new Componentes.ProgressBar.StatusProgresso();

            try
            {
                CarregarVariaveis(contexto);

                // The file name carries the logged-in user's code, so each user has one upload
                // slot. The finally block deletes the file whatever the outcome.
                var arq = "Planilha_EstoquesECustos_" + this._db.SessionUser.Cod + ".csv";
                var path = contexto.Server.MapPath("~/Arquivos/Temp/" + arq);
                StreamReader file = null;

                // Counts processed data lines, for the progress text and for the context reload
                // every 500 lines.
                Int32 linha = 0;
                String linhaAtual = String.Empty;

                try
                {
                    Int32 codProduto;
                    // Data lines are buffered so that all column indexes are known before any line
                    // is processed, and before wipe mode deletes anything.
                    List<String> linhas = new List<string>();
                    // A column index stays null when the header lacks that column, and the value
                    // is then never read from data lines.
                    int? quantidade = null;
                    int? proe_estoMinimo = null;
                    int? proe_estoMaximo = null;
                    int? lote_fabricante = null;
                    int? custo = null;
                    int? custoMedio = null;
                    int? local_estoque = null;
                    int? lote_fabricacao = null;
                    int? lote_validade = null;

                    // Counts every line read, the header and skipped lines included, starting from
                    // -2. It is used only for the progress text and percentage.
                    int totalRegistros = -2;
                    using (file = new StreamReader(path, encoding))
                    {
                        while ((linhaAtual = file.ReadLine()) != null)
                        {
                            totalRegistros++;

                            // The literal text sequences \t and &nbsp inside a cell become spaces.
                            linhaAtual = linhaAtual.Replace("\\t", " ");
                            linhaAtual = linhaAtual.Replace("&nbsp", " ");

                            // A line without separators, such as an empty one, is skipped. Any
                            // other line, header included, needs at least three fields. The checks
                            // below index fields 1 and 2, and a shorter line ends the whole import
                            // through the outer handler.
                            var linha_ = linhaAtual.Split(';');
                            if (linha_.Length < 2) { continue; }

                            //Pula linha que não tem o tipo de estoque e o produto
                            if (String.IsNullOrEmpty(linha_[1]) && String.IsNullOrEmpty(linha_[2])) { continue; }

                            // The header is recognised by its first three cells, lower-cased and
                            // matched by substring. It is not added to the data lines, and any
                            // line before it is still kept as data.
                            if (
                                    linha_[0].ToString().ToLower().Contains("código da empresa") &&
                                    linha_[1].ToString().ToLower().Contains("tipo de estoque") &&
                                    linha_[2].ToString().ToLower().Contains("código do produto")
                                )
                            {
                                // Optional columns are mapped by exact, case-sensitive equality
                                // with each column's enum description. Unmatched cells are
                                // ignored, and a repeated name keeps the later index. For example,
                                // if the fourth cell equals the Custo description, custo becomes
                                // 3.
                                for (int index = 0; index < linha_.Length; index++)
                                {
                                    if (linha_[index].Equals(ColunasEstoqueCustos.QuantidadeEstoque.RetornaDescricaoDoEnumerado(true))) { quantidade = index; }
                                    else if (linha_[index].Equals(ColunasEstoqueCustos.EstoqueMinimo.RetornaDescricaoDoEnumerado(true))) { proe_estoMinimo = index; }
                                    else if (linha_[index].Equals(ColunasEstoqueCustos.EstoqueMaximo.RetornaDescricaoDoEnumerado(true))) { proe_estoMaximo = index; }
                                    else if (linha_[index].Equals(ColunasEstoqueCustos.Lote.RetornaDescricaoDoEnumerado(true))) { lote_fabricante = index; }
                                    else if (linha_[index].Equals(ColunasEstoqueCustos.Custo.RetornaDescricaoDoEnumerado(true))) { custo = index; }
                                    else if (linha_[index].Equals(ColunasEstoqueCustos.CustoMedio.RetornaDescricaoDoEnumerado(true))) { custoMedio = index; }
                                    else if (linha_[index].Equals(ColunasEstoqueCustos.LocalEstoque.RetornaDescricaoDoEnumerado(true))) { local_estoque = index; }
                                    else if (linha_[index].Equals(ColunasEstoqueCustos.DataFabricacao.RetornaDescricaoDoEnumerado(true))) { lote_fabricacao = index; }
                                    else if (linha_[index].Equals(ColunasEstoqueCustos.DataValidade.RetornaDescricaoDoEnumerado(true))) { lote_validade = index; }
                                }

                                // At least one of the seven value columns must be present; the two
                                // date columns alone do not count. The throw reaches the
                                // business-rule handler below, ending the import before any
                                // deletion.
                                if (
                                    (quantidade == null && lote_fabricante == null) &&
                                    (proe_estoMinimo == null && proe_estoMaximo == null && custo == null && custoMedio == null && local_estoque == null)
                                   ) { throw new Mensagens.Exception.RegraDeNegocioException("O arquivo deve conter pelo menos uma das colunas [Quantidade de Estoque, Lote, Custo, Estoque Mínimo, Estoque Máximo, Custo Médio, Local Estoque]"); }

                                continue;
                            }

                            //Adiciona as linhas na lista
                            linhas.Add(linhaAtual);
                        }
                    }

                    // Company codes are loaded once, from the first context, and used to validate
                    // every line.
                    List<Int32> empresas = _db.TAB_Empresas.Select(x => x.Cod).ToList();

                    // Wipe mode removes all kardex history, kardex, stock and lot detail rows in
                    // one SaveChanges before any line is imported. A file whose lines all fail
                    // still leaves these tables empty.
                    if (acao == Acao.ApagarImportar)
                    {
                        // Each status update reads the stored status back from the session first,
                        // so earlier log lines and messages are kept.
                        status = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                        status.StatusAtual = "Excluindo os estoques/custos.";
                        Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, status, contexto);
                        _db.TAB_KardexHistoricosCustos.RemoveRange(_db.TAB_KardexHistoricosCustos.ToList());
                        _db.TAB_Kardex.RemoveRange(_db.TAB_Kardex.ToList());
                        _db.TAB_ProdutosEstoque.RemoveRange(_db.TAB_ProdutosEstoque.ToList());
                        _db.TAB_ProdutosLotesDetalhes.RemoveRange(_db.TAB_ProdutosLotesDetalhes.ToList());
                        _db.SaveChanges();

                        status = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                        status.StatusAtual = "Ajustando as chaves das tabelas que são identidade.";
                        status.Percentual = 0;
                        Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, status, contexto);

                        // Each query resets an identity seed. With an increment of 1, SQL Server
                        // issues 1 as the next key in both branches: reseeding to 0 a table that
                        // has issued values, or to 1 a table that never has.
                        var query = String.Empty;
                        query = "  IF EXISTS (SELECT * FROM sys.identity_columns WHERE object_id = OBJECT_ID('dbo.TAB_KardexHistoricosCustos') AND last_value IS NOT NULL)  ";
                        query += "    DBCC CHECKIDENT ('dbo.TAB_KardexHistoricosCustos', RESEED, 0); ";
                        query += " ELSE  ";
                        query += "    DBCC CHECKIDENT ('dbo.TAB_KardexHistoricosCustos', RESEED, 1); ";
                        _db.Database.ExecuteSqlCommand(query);

                        query = "  IF EXISTS (SELECT * FROM sys.identity_columns WHERE object_id = OBJECT_ID('dbo.TAB_Kardex') AND last_value IS NOT NULL)  ";
                        query += "    DBCC CHECKIDENT ('dbo.TAB_Kardex', RESEED, 0); ";
                        query += " ELSE  ";
                        query += "    DBCC CHECKIDENT ('dbo.TAB_Kardex', RESEED, 1); ";
                        _db.Database.ExecuteSqlCommand(query);

                        query = "  IF EXISTS (SELECT * FROM sys.identity_columns WHERE object_id = OBJECT_ID('dbo.TAB_ProdutosEstoque') AND last_value IS NOT NULL)  ";
                        query += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosEstoque', RESEED, 0); ";
                        query += " ELSE  ";
                        query += "    DBCC CHECKIDENT ('dbo.TAB_ProdutosEstoque', RESEED, 1); ";
                        _db.Database.ExecuteSqlCommand(query);

                        _db.SaveChanges();
                    }

                    // Lines are handled in file order and independently. A failing line is logged
                    // and the loop goes on.
                    foreach (var l in linhas)
                    {
                        // Every buffered line had at least three fields when read, so indexes 0 to
                        // 2 are valid here and in the catch blocks. The optional indexes come from
                        // the header and can exceed a shorter line, which then fails through the
                        // general catch.
                        var l_ = l.Split(';');

                        linha++;

                        status = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                        status.StatusAtual = String.Format("Importando estoque/custo: {0} de {1} ", linha, totalRegistros);
                        status.Percentual = ConversorHelper.Int((ConversorHelper.Decimal(linha) / (decimal)Math.Max(totalRegistros, linha)) * 100);
                        status.Percentual = status.Percentual >= 100 ? 99 : status.Percentual;
                        Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, status, contexto);

                        try
                        {
                            // Automatic change detection stays off while lines are processed, and
                            // the finally block turns it back on.
                            this._db.Configuration.AutoDetectChangesEnabled = false;

                            // Both helpers wrap the current _db, so after a context reload the
                            // next line uses the new context.
                            var estoque = new Estoque(_db);
                            var atualizarPrece = new AtualizaProdutosPreco(this._db);
                            TAB_Produtos produto = null;
                            decimal? nova_quantidade = null;
                            decimal? nova_proe_estoMinimo = null;
                            decimal? nova_proe_estoMaximo = null;
                            var novo_lote_fabricante = String.Empty;
                            DateTime? novo_lote_fabricacao = null;
                            DateTime? novo_lote_validade = null;
                            decimal? novo_custo = null;
                            decimal? novo_custoMedio = null;
                            string novo_local_estoque = null;
                            decimal? atual_quantidade = null;
                            decimal? atual_proe_estoMinimo = null;
                            decimal? atual_proe_estoMaximo = null;
                            decimal? atual_custo = null;
                            decimal? atual_custoMedio = null;
                            var atual_lote_fabricante = String.Empty;
                            DateTime? atual_lote_fabricacao = null;
                            DateTime? atual_lote_validade = null;
                            string atual_local_estoque = null;

                            // Cells 0 to 2 hold the company, stock type and product; the
                            // validation below treats 0 as not informed.
                            var codEmpresa = ConversorHelper.Int(l_[0]);
                            var tipoEstoque = ConversorHelper.Byte(l_[1]);
                            codProduto = ConversorHelper.Int(l_[2]);

                            // A value is read only if its column exists and the cell is not blank.
                            // Dots are stripped before numeric conversion, so "1.250" becomes
                            // "1250". Dates go through DateNull.
                            if (quantidade != null && !String.IsNullOrWhiteSpace(l_[(int)quantidade])) { nova_quantidade = UtilImportador.ConversorHelper.Decimal(l_[(int)quantidade].Replace(".", "")); }
                            if (lote_fabricante != null && !String.IsNullOrWhiteSpace(l_[(int)lote_fabricante])) { novo_lote_fabricante = l_[(int)lote_fabricante]; }
                            if (proe_estoMinimo != null && !String.IsNullOrWhiteSpace(l_[(int)proe_estoMinimo])) { nova_proe_estoMinimo = UtilImportador.ConversorHelper.Decimal(l_[(int)proe_estoMinimo].Replace(".", "")); }
                            if (proe_estoMaximo != null && !String.IsNullOrWhiteSpace(l_[(int)proe_estoMaximo])) { nova_proe_estoMaximo = UtilImportador.ConversorHelper.Decimal(l_[(int)proe_estoMaximo].Replace(".", "")); }
                            if (custo != null && !String.IsNullOrWhiteSpace(l_[(int)custo])) { novo_custo = UtilImportador.ConversorHelper.Decimal(l_[(int)custo].Replace(".", "")); }
                            if (custoMedio != null && !String.IsNullOrWhiteSpace(l_[(int)custoMedio])) { novo_custoMedio = UtilImportador.ConversorHelper.Decimal(l_[(int)custoMedio].Replace(".", "")); }
                            if (local_estoque != null && !String.IsNullOrWhiteSpace(l_[(int)local_estoque])) { novo_local_estoque = l_[(int)local_estoque]; }
                            if (lote_fabricacao != null && !String.IsNullOrWhiteSpace(l_[(int)lote_fabricacao])) { novo_lote_fabricacao = ConversorHelper.DateNull(l_[(int)lote_fabricacao]); }
                            if (lote_validade != null && !String.IsNullOrWhiteSpace(l_[(int)lote_validade])) { novo_lote_validade = ConversorHelper.DateNull(l_[(int)lote_validade]); }

                            //Validação
                            if (codEmpresa == 0) throw new Mensagens.Exception.RegraDeNegocioException("Empresa não informada.");
                            // The company must be among the codes loaded before the loop.
                            if (!empresas.Contains(codEmpresa)) throw new Mensagens.Exception.RegraDeNegocioException("Empresa não encontrada.");
                            if (tipoEstoque == 0) throw new Mensagens.Exception.RegraDeNegocioException("Tipo de estoque não informado.");
                            if (!this._db.ConfGeral.VerificaSeTipoEstoqueExiste(tipoEstoque)) throw new Mensagens.Exception.RegraDeNegocioException("Tipo de estoque não encontrado.");
                            // Stock types that control customers are rejected for every line.
                            if (this._db.ConfGeral.TipoEstoqueControlaCliente(tipoEstoque)) throw new Mensagens.Exception.RegraDeNegocioException("Não foi possível importar, pois o tipo de estoque controla cliente.");
                            if (codProduto == 0) throw new Mensagens.Exception.RegraDeNegocioException("Produto não informado.");
                            produto = this._db.TAB_Produtos.Find(codProduto);
                            if (produto == null) throw new Mensagens.Exception.RegraDeNegocioException("Produto não encontrado.");

                            // Sums the product's current stock across all companies and stock
                            // types. The cast to decimal? makes an empty sum null, which then
                            // becomes 0.
                            decimal estoqueAtual = this._db.VIEW_ProdutosEstoque.Where(est => est.CodProdutos == codProduto).Select(est => est.EstoqueAtual).Cast<decimal?>().Sum() ?? 0;

                            // With stock on hand, the product's lot setting is fixed and the line
                            // must agree with it. With none, the line decides: a lot makes the
                            // product lot-controlled, and no lot clears the flag.
                            if (estoqueAtual > 0)
                            {
                                if (produto.ControlarLote == 1 && String.IsNullOrWhiteSpace(novo_lote_fabricante)) throw new Mensagens.Exception.RegraDeNegocioException("Produto controla lote, porém o lote não foi informado.");
                                if (produto.ControlarLote == 0 && !String.IsNullOrWhiteSpace(novo_lote_fabricante)) throw new Mensagens.Exception.RegraDeNegocioException("Produto não controla lote, porém o lote foi informado.");
                            }
                            else
                            {
                                if (!String.IsNullOrWhiteSpace(novo_lote_fabricante))
                                    produto.ControlarLote = 1;
                                else
                                    produto.ControlarLote = 0;

                                // Flagged explicitly because automatic change detection is off;
                                // otherwise the new value would not be seen as a change.
                                this._db.Entry(produto).Property(x => x.ControlarLote).IsModified = true;
                            }

                            // Only these two actions look up an existing entry for this product,
                            // company, stock type and lot. In wipe mode the tables were just
                            // emptied, so nothing is merged.
                            if (acao == Acao.AtualizarImportar || acao == Acao.Importar)
                            {
                                var estoqueAtual_entidade = estoque.RetornaEstoqueProduto(codProduto, codEmpresa, tipoEstoque, 0, novo_lote_fabricante, false);
                                var loteDetalhes_entidade = estoque.RetornaLotesDetalhes(codProduto, novo_lote_fabricante);

                                if (estoqueAtual_entidade != null)
                                {
                                    // In Importar mode an existing entry skips the line without
                                    // any log entry, and the every-500 reload below is not reached
                                    // for it.
                                    if (acao == Acao.Importar)
                                        continue;

                                    // In AtualizarImportar mode the current values are kept as
                                    // fallbacks for blank cells. The lot dates come from the lot
                                    // detail record, if one exists.
                                    atual_quantidade = estoqueAtual_entidade.EstoqueAtual.GetValueOrDefault();
                                    atual_proe_estoMinimo = estoqueAtual_entidade.EstoqueMinimo;
                                    atual_proe_estoMaximo = estoqueAtual_entidade.EstoqueMaximo;
                                    atual_custo = estoqueAtual_entidade.Custo;
                                    atual_custoMedio = estoqueAtual_entidade.CustoMedio;
                                    atual_lote_fabricante = estoqueAtual_entidade.Lote;
                                    atual_local_estoque = estoqueAtual_entidade.LocalEstoque;
                                    atual_lote_fabricacao = loteDetalhes_entidade?.Fabricacao;
                                    atual_lote_validade = loteDetalhes_entidade?.Validade;
                                }
                            }

                            // Each field takes the file value when present, else the current
                            // value, else the type default. For example, a blank cost with a
                            // current cost of 12.5 gives Custo 12.5 in AtualizarImportar mode, but
                            // 0 in wipe mode. Lote and LocalEstoque fall back the same way, and
                            // the dates stay null if neither source has one.
                            AcertoEstoque acertoEstoque = new AcertoEstoque()
                            {
                                CodEmpresas = codEmpresa,
                                TipoEstoque = tipoEstoque,
                                CodProdutos = codProduto,
                                Quantidade = !nova_quantidade.HasValue ? atual_quantidade.GetValueOrDefault() : nova_quantidade.GetValueOrDefault(),
                                EstoqueMinimo = !nova_proe_estoMinimo.HasValue ? atual_proe_estoMinimo.GetValueOrDefault() : nova_proe_estoMinimo.GetValueOrDefault(),
                                EstoqueMaximo = !nova_proe_estoMaximo.HasValue ? atual_proe_estoMaximo.GetValueOrDefault() : nova_proe_estoMaximo.GetValueOrDefault(),
                                Custo = !novo_custo.HasValue ? atual_custo.GetValueOrDefault() : novo_custo.GetValueOrDefault(),
                                CustoMedio = !novo_custoMedio.HasValue ? atual_custoMedio.GetValueOrDefault() : novo_custoMedio.GetValueOrDefault(),
                                Lote = String.IsNullOrWhiteSpace(novo_lote_fabricante) ? atual_lote_fabricante : novo_lote_fabricante,
                                LocalEstoque = novo_local_estoque == null ? atual_local_estoque : novo_local_estoque,
                                MotivoAcerto = "Estoque Inicial Importado.",
                                DataFabricacao = !novo_lote_fabricacao.HasValue ? atual_lote_fabricacao : novo_lote_fabricacao,
                                DataValidade = !novo_lote_validade.HasValue ? atual_lote_validade : novo_lote_validade
                            };

                            // Posts the merged values as one adjustment through the stock rules.
                            // The price update that follows uses the same product and company.
                            estoque.AcertoEstoque(acertoEstoque, true);

                            //Atualiza o preço de venda do produto se necessário
                            atualizarPrece.AtualizarPrecosAutomaticamente(0, codEmpresa, RegrasDeNegocio.ProdutosPrecos.ConfiguracaoAtualizarPrecosAutomaticamente.SegueConfiguradorGeral, codProduto, null, true, 0);

                            // Every 500th processed line starts a new context, dropping the
                            // entities tracked so far.
                            if (linha % 500 == 0)
                                this.CarregarVariaveis(contexto);
                        }
                        catch (Mensagens.Exception.RegraDeNegocioException exception)
                        {
                            // A business-rule failure is logged with the company, type, product,
                            // the message without HTML tags and the raw line, and the context is
                            // kept.
                            status = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                            status.Log.AppendLine(String.Format("Empresa {0} | Tipo de Estoque {1} | Produto {2} [{3}] - [{4}]",
                                l_[0], l_[1], l_[2], exception.Message.RetirarTagHtml(), l));

                            Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, status, contexto);
                        }
                        catch (Exception exception)
                        {
                            // Any other failure replaces the context before logging, dropping
                            // whatever this line had tracked, so later lines start on a fresh
                            // context.
                            this.CarregarVariaveis(contexto);

                            status = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                            status.Log.AppendLine(String.Format("Empresa {0} | Tipo de Estoque {1} | Produto {2} [{3}] - [{4}]",
                                l_[0], l_[1], l_[2], exception.Message, l));

                            Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, status, contexto);
                        }
                    }

                    // Reported as success once the loop ends, even if some lines were logged as
                    // failed; the log lists those lines.
                    status = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    status.Mensagem = "Estoques/Custos importados com sucesso!";
                    status.Percentual = 100;
                    Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, status, contexto);
                }
                catch (Mensagens.Exception.RegraDeNegocioException exception)
                {
                    // File-level business errors, such as a header without any value column, end
                    // here with the percentage reset and HTML tags removed.
                    status = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    status.Percentual = 0;
                    status.Mensagem = "Erro: " + exception.Message.RetirarTagHtml();
                    status.StatusAtual = "";
                    Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, status, contexto);
                }
                catch (Exception exception)
                {
                    // Other file-level errors end here, such as a line too short for the checks
                    // while reading, or a failure in wipe mode.
                    status = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    status.Percentual = 0;
                    status.Mensagem = "Erro: " + exception.Message;
                    status.StatusAtual = "";
                    Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, status, contexto);
                }
                finally
                {
                    if (file != null)
                    {
                        file.Close();
                        file.Dispose();
                    }

                    // Restores automatic change detection on whichever context is current at the
                    // end.
                    this._db.Configuration.AutoDetectChangesEnabled = true;

                    // The uploaded file is deleted whether the import succeeded or failed.
                    ArquivosHelper.DeletarArquivo("~/Arquivos/Temp/", arq, contexto);
                }
            }
            catch (Exception exception)
            {
                // Last resort for failures outside the inner handlers, such as building the
                // context or mapping the path. Errors while reporting them are swallowed, so
                // nothing reaches the caller.
                try
                {
                    status = Componentes.ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
                    status.Percentual = 0;
                    status.Mensagem = "Erro: " + exception.Message;
                    status.StatusAtual = "";
                    Componentes.ProgressBar.AtualizaStatusProgresso(guidSessao, status, contexto);
                }
                catch (Exception) { }
            }
        }
    }
}
