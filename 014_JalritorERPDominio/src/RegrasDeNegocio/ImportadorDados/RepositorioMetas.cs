/*
 * Imports goal values for one goal repository from a semicolon-separated CSV already saved under
 * ~/Arquivos/Temp, and reports progress through ProgressBar under the caller's session GUID.
 * ImportarArquivo drives the run: it builds the allowed column titles from the repository's
 * grouping records and validates the header. It then turns each data row into one
 * MV_RepositorioMetasValores per filled grouping column, using the Pegar* helpers to resolve the
 * grouping record, code and description. Each accepted row is written as one set sharing a
 * CodAgrupamentosValores number, or, depending on the Acao, matched against stored sets to update
 * or skip them. The db context and the codAgrupamentoValores counter are instance state that
 * CarregarVariaveis and the sequence query set up first, and changes are saved only when no row
 * was logged as a problem.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Entity;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Text;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados
{
    /// <summary>
    /// Per-import state lives in fields, so the context is recreated by CarregarVariaveis and the
    /// set counter is recomputed at the start of each ImportarArquivo call.
    /// </summary>
    public class RepositorioMetas
    {
        /// <summary>
        /// Context for the whole import. CarregarVariaveis creates it and TabelasEmUso receives it
        /// by ref, and every query, write and the final save go through it.
        /// </summary>
        private DataBaseEntities db;
        private DataBaseEntities db2;

        /// <summary>
        /// Next CodAgrupamentosValores to hand out. Every value row built from one CSV line gets
        /// the same number, and GravaAgrupamentos advances it by one after each line is written.
        /// </summary>
        private int codAgrupamentoValores = 0;

        #region MetasVendasInicio

        /// <summary>
        /// Creates the audited context bound to the current request; this must run before any other
        /// member touches db.
        /// </summary>
        private void CarregarVariaveis(System.Web.HttpContext contexto)
        {
            db = new DataBaseEntities(true);
            db.Context = contexto;
            db.Auditoria = new ContextAuditoria(new Conn(true, true).StrSQLAutitoria);
        }

        /// <summary>
        /// Declared async void with no await inside, so the caller gets no task to wait on. Every
        /// outcome, including errors, is reported only through the progress status stored for
        /// guidSessao. The given encoding is used for both passes over the file.
        /// </summary>
        public async void ImportarArquivo(string guidSessao, Acao acao, System.Web.HttpContext contexto, System.Text.Encoding encoding, int codRepositorioMetas)
        {
            ProgressBar.StatusProgresso statusProgresso = new ProgressBar.StatusProgresso();

            try
            {
                CarregarVariaveis(contexto);

                // Assigned only when the second reader opens. The finally block uses that to
                // decide whether to close it and delete the temporary file.
                StreamReader sr = null;

                string[] vetCabecalho = null;

                string linha = string.Empty;

                // The file name depends only on the logged-in user's code, so each user has a
                // single upload slot; for example, user 15 reads Planilha_RepositorioMetas_15.csv.
                string nomeArquivoTemporario = "Planilha_RepositorioMetas_" + db.SessionUser.Cod + ".csv";

                // With automatic change detection off, Entity Framework does not notice edits to
                // loaded entities on its own, which is why updated rows are flagged Modified
                // explicitly below. The finally block restores the setting.
                db.Configuration.AutoDetectChangesEnabled = false;

                string arquivoTemporario = contexto.Server.MapPath("~/Arquivos/Temp/" + nomeArquivoTemporario);

                try
                {
                    #region PARAMETROS

                    // Reserves the values table before any reads; LiberaTabelas in the finally
                    // block releases it on every path, including failures.
                    ReservaTabelas();

                    // These grouping records define which columns the file may contain, and they
                    // are reused later to map each column to its record.
                    var agrupamentos = db.TAB_IndicadoresNewRepositorioMetasAgrupamentos.Where(x => x.CodIndicadoresNewRepositorioMetas == codRepositorioMetas).ToList();

                    List<string> titulosAgrupamentos = new List<string>();

                    // Each record's TipoAgrupamento is read as a member of the grouping enum for
                    // its data source, and that member's description becomes an accepted column
                    // title. Records with any other data source add no title, so a column for them
                    // is rejected.
                    foreach (TAB_IndicadoresNewRepositorioMetasAgrupamentos agrupamento in agrupamentos)
                    {
                        var fonteDados = agrupamento.FonteDados;

                        switch (fonteDados)
                        {
                            case Indicadores.FonteDados.NotasValor:
                            case Indicadores.FonteDados.NotasQuantidade:
                                titulosAgrupamentos.Add(EnumHelper.RetornaEnum<AgrupamentoIndicadorNotas>(agrupamento.TipoAgrupamento).RetornaDescricaoDoEnumerado(descriptionAttribute: true));
                                break;

                            case Indicadores.FonteDados.PedidosValor:
                            case Indicadores.FonteDados.PedidosQuantidade:
                                titulosAgrupamentos.Add(EnumHelper.RetornaEnum<AgrupamentoIndicadorPedidos>(agrupamento.TipoAgrupamento).RetornaDescricaoDoEnumerado(descriptionAttribute: true));
                                break;

                            case Indicadores.FonteDados.FinanceiroMovimentacaoRegimeCaixa:
                                titulosAgrupamentos.Add(EnumHelper.RetornaEnum<AgrupamentoIndicadorFinanceiro>(agrupamento.TipoAgrupamento).RetornaDescricaoDoEnumerado(descriptionAttribute: true));
                                break;

                            case Indicadores.FonteDados.FinanceiroDRE:
                                titulosAgrupamentos.Add(EnumHelper.RetornaEnum<AgrupamentoIndicadorFinanceiroDre>(agrupamento.TipoAgrupamento).RetornaDescricaoDoEnumerado(descriptionAttribute: true));
                                break;

                            default:
                                break;
                        }
                    }

                    #endregion PARAMETROS

                    AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Importando as metas.");

                    // Reused for every data row: it is cleared at the start of each row, then
                    // filled with one entry per filled grouping column.
                    List<MV_RepositorioMetasValores> agrupamentosMetasValores = new List<MV_RepositorioMetasValores>();

                    var colunasObrigatorias = new string[] { "Data Final", "Data Inicial", "Valor Meta" };

                    // Inicializa com o próximo valor sequencial
                    codAgrupamentoValores = db.TAB_IndicadoresNewRepositorioMetasValores
                        .Where(x => x.CodAgrupamentosValores != null)
                        .Select(x => x.CodAgrupamentosValores.Value)
                        .DefaultIfEmpty(0)
                        .Max() + 1;

                    int totalDeLinhas = 0;

                    int linhaAtual = 0; // Começa do 0 para contar corretamente

                    int percentual = 0;

                    using (var stream = new FileStream(arquivoTemporario, FileMode.Open, FileAccess.Read))
                    {
                        using (var conteudo = new StreamReader(stream, encoding))
                        {
                            string conteudoArquivo = conteudo.ReadToEnd();

                            totalDeLinhas = conteudoArquivo.Count(c => c == '\n');

                            conteudoArquivo = null;
                        }
                    }

                    // The second pass reads line by line. The first line is the header and sets
                    // vetCabecalho; every later line is data.
                    using (sr = new StreamReader(arquivoTemporario, encoding))
                    {
                        int colunaDataInicial = 0;
                        int colunaDataFinal = 0;
                        int colunaValorMeta = 0;

                        while ((linha = sr.ReadLine()) != null)
                        {
                            // Fields are split on ';' with no quote handling, so a value that
                            // contains a semicolon shifts every column after it.
                            string[] vetLinha = linha.Split(';');

                            linhaAtual++;
                            percentual = ((decimal)linhaAtual * 100 / totalDeLinhas).Int();
                            AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Importando as metas.", percentual);

                            if (vetCabecalho == null)
                            {
                                #region BloqueioColunasExistentes

                                // Only the columns before the last three are treated as grouping
                                // columns, here and in the data loop. The file's final three
                                // columns must therefore be Data Inicial, Data Final and Valor
                                // Meta in some order, and anything else placed there is neither
                                // validated nor imported.
                                for (int colCab = 0; colCab < vetLinha.Length - 3; colCab++)
                                {
                                    string campoCabecalho = vetLinha[colCab].Trim().ToUpper();

                                    // Long labels carrying a hint in parentheses are shortened to
                                    // the plain grouping name in the array itself. The stored
                                    // header and the later lookups by the Pegar* helpers therefore
                                    // use the short name, while other labels keep their original
                                    // text.
                                    switch (campoCabecalho)
                                    {
                                        case "EMPRESA (CÓDIGO DA EMPRESA)":
                                            vetLinha[colCab] = "EMPRESA";
                                            break;

                                        case "CLIENTE (CÓDIGO DO CLIENTE)":
                                            vetLinha[colCab] = "CLIENTE";
                                            break;

                                        case "VENDEDOR (CÓDIGO DO VENDEDOR)":
                                            vetLinha[colCab] = "VENDEDOR";
                                            break;

                                        case "GRUPO DE SIMILARIDADE (DESCRIÇÃO DO GRUPO DE SIMILARIDADE)":
                                            vetLinha[colCab] = "GRUPO DE SIMILARIDADE";
                                            break;

                                        case "MARCA DE PRODUTO (CÓDIGO DA MARCA)":
                                            vetLinha[colCab] = "MARCA DE PRODUTO";
                                            break;

                                        case "GRUPO DE PRODUTO (CÓDIGO DO GRUPO DO PRODUTO)":
                                            vetLinha[colCab] = "GRUPO DE PRODUTO";
                                            break;

                                        case "CIDADE (CÓDIGO DA CIDADE)":
                                            vetLinha[colCab] = "CIDADE";
                                            break;

                                        case "ESTADO (SIGLA DO ESTADO)":
                                            vetLinha[colCab] = "ESTADO";
                                            break;

                                        case "VENDEDOR AUXILIAR (CÓDIGO DO VENDEDOR AUXILIAR)":
                                            vetLinha[colCab] = "VENDEDOR AUXILIAR";
                                            break;

                                        case "CATEGORIA (CÓDIGO DA CATEGORIA DO PRODUTO)":
                                            vetLinha[colCab] = "CATEGORIA";
                                            break;

                                        case "STATUS PEDIDO (CÓDIGO DO STATUS DO PEDIDO)":
                                            vetLinha[colCab] = "STATUS PEDIDO";
                                            break;

                                        case "CENTROS DE CUSTO (CÓDIGO DO CENTRO DE CUSTO)":
                                            vetLinha[colCab] = "CENTROS DE CUSTO";
                                            break;

                                        default:
                                            campoCabecalho = vetLinha[colCab].Trim().ToUpper();
                                            break;
                                    }

                                    List<string> agrupamentosList = titulosAgrupamentos;

                                    var colunaEncontrada = new { valorCelula = vetLinha[colCab].Trim() };

                                    // Matching ignores case and surrounding spaces, so "empresa"
                                    // matches a title "Empresa". A single unknown column aborts
                                    // the whole import before any data row is read.
                                    bool presenteNaLista = agrupamentosList.Any(x => string.Equals(x, colunaEncontrada.valorCelula, StringComparison.OrdinalIgnoreCase));

                                    if (!presenteNaLista)
                                    {
                                        throw new RegraDeNegocioException("Colunas do arquivo importado não pertencem ao repositório. " + linha);
                                    }
                                }

                                vetCabecalho = vetLinha;

                                // The header must contain all three fixed columns, each matched by
                                // its exact text ignoring case.
                                if (!colunasObrigatorias.All(campo => vetCabecalho.Any(coluna => string.Equals(coluna, campo, StringComparison.OrdinalIgnoreCase))))
                                {
                                    throw new RegraDeNegocioException("O cabeçalho do arquivo deve conter as colunas: Data Inicial, Data Final e Valor.");
                                }

                                // These indexes are used for every data row. A data row with fewer
                                // fields than these indexes throws, which the general catch
                                // reports and which ends the import.
                                colunaDataInicial = Array.FindIndex(vetCabecalho, coluna => string.Equals(coluna, "Data Inicial", StringComparison.OrdinalIgnoreCase));
                                colunaDataFinal = Array.FindIndex(vetCabecalho, coluna => string.Equals(coluna, "Data Final", StringComparison.OrdinalIgnoreCase));
                                colunaValorMeta = Array.FindIndex(vetCabecalho, coluna => string.Equals(coluna, "Valor Meta", StringComparison.OrdinalIgnoreCase));

                                #endregion BloqueioColunasExistentes
                            }
                            else if (!string.IsNullOrWhiteSpace(vetLinha[colunaValorMeta]) && !string.IsNullOrWhiteSpace(vetLinha[colunaDataInicial]) && !string.IsNullOrWhiteSpace(vetLinha[colunaDataFinal]))
                            {
                                // Rows reach this point only when the value and both dates are
                                // filled; rows missing any of them are logged in the final else
                                // branch.
                                agrupamentosMetasValores.Clear();

                                #region ValorTodosOsAgrupamentos

                                for (int colCab = 0; colCab < vetCabecalho.Length - 3; colCab++)
                                {
                                    // Empty grouping cells are skipped, so a row can set a goal
                                    // for any subset of the grouping columns.
                                    if (!string.IsNullOrWhiteSpace(vetLinha[colCab]))
                                    {
                                        MV_RepositorioMetasValores mv = new MV_RepositorioMetasValores();

                                        mv.CodIndicadoresNewRepositorioMetas = codRepositorioMetas;

                                        // Grouping record id for this column, or 0 when no
                                        // configured record matches.
                                        mv.CodIndicadoresNewRepositorioMetasAgrupamentos = PegarCodIndicadoresNewRepositorioMetasAgrupamentos(vetCabecalho[colCab], agrupamentos);

                                        // ESTADO cells are converted to the enum id; every other
                                        // column keeps the cell text as its code.
                                        mv.CodAgrupamento = PegarCodigoAgrupamento(vetCabecalho[colCab], vetLinha[colCab]);

                                        // The description is looked up from the code just
                                        // computed. An empty result means the code was not found,
                                        // and that cell is then logged instead of imported.
                                        mv.DescricaoAgrupamento = PegarDescricaoAgrupamento(vetCabecalho[colCab], mv.CodAgrupamento);

                                        // Value and dates are parsed with the Decimal and Date
                                        // extensions and repeated on every entry of the row, so
                                        // all entries of one row share the same goal and period.
                                        mv.ValorMeta = vetLinha[colunaValorMeta].Decimal();

                                        mv.DataInicial = vetLinha[colunaDataInicial].Date();
                                        mv.DataFinal = vetLinha[colunaDataFinal].Date();

                                        if (!string.IsNullOrEmpty(mv.DescricaoAgrupamento))
                                        {
                                            agrupamentosMetasValores.Add(mv);
                                        }
                                        else
                                        {
                                            statusProgresso.Log.AppendLine(string.Format("Não foi encontrado a informação {0} da coluna {1} da linha {2}.", vetLinha[colCab], vetCabecalho[colCab], linha));
                                        }
                                    }
                                }

                                // A row whose filled cells all failed lookup is logged and
                                // skipped. Like every log entry, this also stops the final save.
                                if (agrupamentosMetasValores.Count() == 0)
                                {
                                    statusProgresso.Log.AppendLine(string.Format("A linha número {0} - {1} não tem nenhum agrupamento válido.", linhaAtual, linha));
                                    continue;
                                }

                                #endregion ValorTodosOsAgrupamentos

                                // In ApagarImportar every row is written as a new set, because all
                                // stored values of the repository are deleted before saving.
                                if (acao == Acao.ApagarImportar)
                                {
                                    GravaAgrupamentos(agrupamentosMetasValores);
                                }
                                else
                                {
                                    #region ChecarDuplicatas

                                    // Loads every stored value of this repository once per data
                                    // row. In the lambdas below, the parameter named db is a
                                    // stored row, not the context field.
                                    var indicadoresNewRepositorioMetasValores = db.TAB_IndicadoresNewRepositorioMetasValores.Where(x => x.CodIndicadoresNewRepositorioMetas == codRepositorioMetas).ToList();

                                    // Collects the set numbers that share at least one
                                    // description-and-period pair with the incoming row.
                                    var codAgrupamentosValoresParaVerificar = indicadoresNewRepositorioMetasValores
                                        .Where(db => agrupamentosMetasValores.Any(mv => mv.DescricaoAgrupamento == db.DescricaoAgrupamento &&
                                                                                        mv.DataInicial == db.DataInicial &&
                                                                                        mv.DataFinal == db.DataFinal))
                                        .Select(db => db.CodAgrupamentosValores)
                                        .Distinct().ToList();

                                    bool todosCorrespondem = false;

                                    var indicadoresNewRepositorioMetasValoresExistentes = new List<TAB_IndicadoresNewRepositorioMetasValores>();

                                    // A stored set matches only when it has the same number of
                                    // entries and every incoming entry has a stored one with equal
                                    // description and dates. For example, stored set 7 holds
                                    // Empresa A and Vendedor B for January. An incoming January
                                    // row with both cells matches it, while a row with only
                                    // Empresa A does not (1 ≠ 2) and becomes a new set.
                                    foreach (var codAgrupamentosValores in codAgrupamentosValoresParaVerificar)
                                    {
                                        indicadoresNewRepositorioMetasValoresExistentes = indicadoresNewRepositorioMetasValores.Where(x => x.CodAgrupamentosValores == codAgrupamentosValores).ToList();

                                        if (agrupamentosMetasValores.Count == indicadoresNewRepositorioMetasValoresExistentes.Count)
                                        {
                                            todosCorrespondem = agrupamentosMetasValores.All(mv =>
                                                                indicadoresNewRepositorioMetasValoresExistentes.Any(db => db.DescricaoAgrupamento == mv.DescricaoAgrupamento &&
                                                                                                                          db.DataInicial == mv.DataInicial &&
                                                                                                                          db.DataFinal == mv.DataFinal));

                                            if (todosCorrespondem)
                                            {
                                                break;
                                            }
                                        }
                                    }

                                    // When a matching set exists, AtualizarImportar overwrites
                                    // only ValorMeta on its stored rows, and for any other action
                                    // the row is left out with no log entry. When none matches,
                                    // the row is written as a new set.
                                    if (todosCorrespondem)
                                    {
                                        if (acao == Acao.AtualizarImportar)
                                        {
                                            foreach (var existente in indicadoresNewRepositorioMetasValoresExistentes)
                                            {
                                                MV_RepositorioMetasValores mv = agrupamentosMetasValores.First(x => x.DescricaoAgrupamento == existente.DescricaoAgrupamento && x.DataInicial == existente.DataInicial && x.DataFinal == existente.DataFinal);

                                                existente.ValorMeta = mv.ValorMeta;

                                                // Required because automatic change detection is
                                                // off; without it SaveChanges would not write the
                                                // new value.
                                                db.Entry(existente).State = EntityState.Modified;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        GravaAgrupamentos(agrupamentosMetasValores);
                                    }

                                    #endregion ChecarDuplicatas
                                }
                            }
                            else
                            {
                                statusProgresso.Log.AppendLine(string.Format("Coluna de Data Inicial, Data final e Valor devem ser informadas. Linha {0}. ", linha));
                                continue;
                            }
                        }
                    }

                    AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Finalizando importação", 99);

                    // Any log entry from the loop means the import is reported as failed, and
                    // neither the delete nor db.SaveChanges runs.
                    if (statusProgresso.Log.Length == 0)
                    {
                        if (acao == Acao.ApagarImportar)
                        {
                            AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Excluindo os metas cadastradas");

                            // The delete runs in its own transaction and is committed before
                            // db.SaveChanges, so changes pending in the context are written after
                            // the old rows are gone. A failure rolls back the delete and is
                            // rethrown as a business-rule error.
                            using (DbContextTransaction trans = db.Database.BeginTransaction())
                            {
                                try
                                {
                                    // ExecuteSqlCommand sends the {0} placeholder as a SQL
                                    // parameter.
                                    db.Database.ExecuteSqlCommand("DELETE FROM TAB_IndicadoresNewRepositorioMetasValores where CodIndicadoresNewRepositorioMetas = {0}", codRepositorioMetas);

                                    trans.Commit();
                                }
                                catch (Exception ex)
                                {
                                    trans.Rollback();
                                    throw new RegraDeNegocioException("Falha ao apagar registros: " + ex.Message);
                                }
                            }

                            AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, "Ajustando as chaves das tabelas que são identidade");
                        }

                        db.SaveChanges();
                        AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, statusProgresso.StatusAtual, 100, "Metas importadas com sucesso.");
                    }
                    else
                        AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, statusProgresso.StatusAtual, 100, "Erro: Falha na importação das metas.");
                }
                catch (RegraDeNegocioException ex)
                {
                    // Business-rule errors, such as an unknown column, missing fixed columns or a
                    // failed delete, report their message after RetirarTagHtml. Other exceptions
                    // report the raw message, and both set the percentage to 0.
                    AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, string.Empty, 0, "Erro: " + ex.Message.RetirarTagHtml());
                }
                catch (Exception ex)
                {
                    AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, string.Empty, 0, "Erro: " + ex.Message);
                }
                finally
                {
                    // By this point sr has already been disposed by its using block. The check
                    // only tells whether the file was opened for the line-by-line pass, and only
                    // then is the temporary file deleted.
                    if (sr != null)
                    {
                        sr.Close();
                        sr.Dispose();
                        ArquivosHelper.DeletarArquivo("~/Arquivos/Temp/", nomeArquivoTemporario, contexto);
                    }

                    // Runs on every path of the inner try, so the table reservation never outlives
                    // the import.
                    LiberaTabelas();
                    db.Configuration.AutoDetectChangesEnabled = true;
                }
            }
            catch (Exception ex)
            {
                // Last resort for failures outside the inner try, for example in
                // CarregarVariaveis. An error while reporting is swallowed, because an exception
                // escaping an async void method is not returned to the caller.
                try
                {
                    AtualizaStatusProgresso(ref statusProgresso, guidSessao, contexto, string.Empty, 0, "Erro: " + ex.Message);
                }
                catch (Exception)
                {
                }
            }
        }

        #endregion MetasVendasInicio

        #region AtualizaVariaveisRegra

        /// <summary>
        /// Maps a column name to the Cod of the repository's grouping record. For each record, the
        /// name is read as a member of the grouping enum for that record's data source, and its id
        /// is compared with TipoAgrupamento; the first equal record returns its Cod. The method
        /// returns 0 when nothing matches. It also returns 0 as soon as it reaches a record whose
        /// data source has no case here, without checking later records.
        /// </summary>
        private int PegarCodIndicadoresNewRepositorioMetasAgrupamentos(string nomeColuna, List<TAB_IndicadoresNewRepositorioMetasAgrupamentos> agrupamentos)
        {
            int codIndicadoresNewRepositorioMetasAgrupamentos = 0;

            foreach (TAB_IndicadoresNewRepositorioMetasAgrupamentos agrupamento in agrupamentos)
            {
                var fonteDados = agrupamento.FonteDados;

                switch (fonteDados)
                {
                    case Indicadores.FonteDados.NotasValor:
                    case Indicadores.FonteDados.NotasQuantidade:
                        codIndicadoresNewRepositorioMetasAgrupamentos = EnumHelper.RetornaEnum<AgrupamentoIndicadorNotas>(nomeColuna).RetornaIdDoEnumerado();
                        break;

                    case Indicadores.FonteDados.PedidosValor:
                    case Indicadores.FonteDados.PedidosQuantidade:
                        codIndicadoresNewRepositorioMetasAgrupamentos = EnumHelper.RetornaEnum<AgrupamentoIndicadorPedidos>(nomeColuna).RetornaIdDoEnumerado();
                        break;

                    case Indicadores.FonteDados.FinanceiroMovimentacaoRegimeCaixa:
                        codIndicadoresNewRepositorioMetasAgrupamentos = EnumHelper.RetornaEnum<AgrupamentoIndicadorFinanceiro>(nomeColuna).RetornaIdDoEnumerado();
                        break;

                    case Indicadores.FonteDados.FinanceiroDRE:
                        codIndicadoresNewRepositorioMetasAgrupamentos = EnumHelper.RetornaEnum<AgrupamentoIndicadorFinanceiroDre>(nomeColuna).RetornaIdDoEnumerado();
                        break;

                    default:
                        return 0;
                }

                if (codIndicadoresNewRepositorioMetasAgrupamentos == agrupamento.TipoAgrupamento)
                {
                    return agrupamento.Cod;
                }
            }

            return 0;
        }

        /// <summary>
        /// Stamps every entry of one CSV row with the current set number, hands it to
        /// GravarRepositorioMetasValores, then advances the counter, so each row becomes one set.
        /// For example, with the counter at 42, a row with three entries stores three values under
        /// 42 and the next row gets 43.
        /// </summary>
        private void GravaAgrupamentos(List<MV_RepositorioMetasValores> agrupamentosMetasValores)
        {
            foreach (var mv in agrupamentosMetasValores)
            {
                mv.CodAgrupamentosValores = codAgrupamentoValores;
                new GravarRepositorioMetasValores(db).Gravar(mv, false);
            }

            codAgrupamentoValores++;
        }

        /// <summary>
        /// For ESTADO, the cell must be exactly the name of an EstadosBrasileiros member, compared
        /// case-sensitively; it then returns that member's id as text, and otherwise an empty
        /// string. Every other column returns the cell unchanged.
        /// </summary>
        private string PegarCodigoAgrupamento(string tipo, string dado)
        {
            switch (tipo.ToUpper())
            {
                case "ESTADO":
                    List<string> estados = Enum.GetNames(typeof(EstadosBrasileiros)).ToList();

                    if (estados.Contains(dado))
                        return EnumHelper.RetornaEnum<EstadosBrasileiros>(dado).RetornaIdDoEnumerado().ToString();

                    else return string.Empty;

                default:
                    return dado;
            }
        }

        /// <summary>
        /// Resolves a code to a readable description and returns an empty string when nothing is
        /// found, so the caller can log the cell. Most columns parse the code with Int and read
        /// Descricao from the matching table by Cod.
        /// </summary>
        private string PegarDescricaoAgrupamento(string tipo, string dado)
        {
            int codigo = 0;

            switch (tipo.ToUpper())
            {
                case "EMPRESA":
                    codigo = dado.Int();
                    return db.TAB_Empresas.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                case "NATUREZA DE OPERAÇÃO":
                    codigo = dado.Int();
                    return db.TAB_NaturezaOperacao.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                case "CLIENTE":
                    codigo = dado.Int();
                    return db.TAB_Clientes.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                case "CIDADE":
                    codigo = dado.Int();
                    return db.TAB_Cidades.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                // Receives the id produced by PegarCodigoAgrupamento and returns that member's
                // description attribute.
                case "ESTADO":
                    codigo = dado.Int();
                    return EnumHelper.RetornaEnum<EstadosBrasileiros>(codigo).RetornaDescricaoDoEnumerado(descriptionAttribute: true);

                case "VENDEDOR":
                    codigo = dado.Int();
                    return db.TAB_Funcionarios.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                case "PRODUTO":
                    codigo = dado.Int();
                    return db.TAB_Produtos.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                // A code of 0 and any exception while building the full group description both
                // give an empty string, so a bad code is logged rather than aborting the import.
                case "GRUPO DE PRODUTO":
                    codigo = dado.Int();
                    if (codigo == 0)
                    {
                        return string.Empty;
                    }
                    try
                    {
                        return new Grupo(db).RetornaGruposDescricaoCompleta(codigo) ?? string.Empty;
                    }
                    catch (Exception)
                    {
                        return string.Empty;
                    }

                case "CATEGORIA":
                    codigo = dado.Int();
                    return db.TAB_Categorias.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                case "CENTROS DE CUSTO":
                    codigo = dado.Int();
                    return db.TAB_CentrosCusto.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                case "MARCA DE PRODUTO":
                    codigo = dado.Int();
                    return db.TAB_ProdutosMarcas.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                // Taken as given: any non-empty text is accepted and used as the description.
                case "GRUPO DE SIMILARIDADE":
                    return dado;

                case "VENDEDOR AUXILIAR":
                    codigo = dado.Int();
                    return db.TAB_Funcionarios.Where(x => x.Cod == codigo).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                // Compares the stored code as text with the raw cell, without parsing it through
                // Int.
                case "STATUS PEDIDO":
                    return db.TAB_PedidosStatus.Where(x => x.Cod.ToString() == dado).Select(x => x.Descricao).FirstOrDefault()?.ToString() ?? string.Empty;

                // Unknown column types give an empty description, so their cells are always
                // logged.
                default:
                    return string.Empty;
            }
        }

        #endregion AtualizaVariaveisRegra

        #region MetasProgressBar

        /// <summary>
        /// Replaces the caller's variable with the status stored under guidSessao, sets the text,
        /// percentage and message, then stores it back. Omitted arguments reset the percentage to 0
        /// and the message to empty. Log entries that ImportarArquivo appends land on the object
        /// most recently returned here.
        /// </summary>
        private void AtualizaStatusProgresso(ref ProgressBar.StatusProgresso statusProgresso, string guidSessao, System.Web.HttpContext contexto, string status, int percentual = 0, string mensagem = "")
        {
            statusProgresso = ProgressBar.RetornaStatusProgresso(guidSessao, contexto);
            statusProgresso.StatusAtual = status;
            statusProgresso.Percentual = percentual;
            statusProgresso.Mensagem = mensagem;
            ProgressBar.AtualizaStatusProgresso(guidSessao, statusProgresso, contexto);
        }

        #endregion MetasProgressBar

        #region ApagaBloqueioDadosImportados

        /// <summary>
        /// Reserves only the goal-values table through TabelasEmUso. db is passed by ref, so that
        /// call may replace the context instance.
        /// </summary>
        private void ReservaTabelas()
        {
            List<string> tabelasPermitidas = new List<string>()
            {
                "TAB_IndicadoresNewRepositorioMetasValores"
            };

            TabelasEmUso.Reservar(ref db, tabelasPermitidas, 0, 300);
        }

        /// <summary>
        /// Releases the reservation made by ReservaTabelas; ImportarArquivo calls it from its
        /// finally block.
        /// </summary>
        private void LiberaTabelas()
        {
            TabelasEmUso.Liberar(ref db, 0);
        }

        #endregion ApagaBloqueioDadosImportados
    }
}
