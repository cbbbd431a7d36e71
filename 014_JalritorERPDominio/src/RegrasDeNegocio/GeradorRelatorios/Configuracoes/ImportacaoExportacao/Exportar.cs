/*
 * Exports one report-generator version's configuration as a downloadable JSON file.
 * ExportarConfiguracao builds one LINQ query that joins the report header with the requested
 * version and nests the version's files, SQL definitions, custom filter parameters and their
 * items. It takes the first result, serializes it to JSON, encodes it as UTF-8 and passes the
 * bytes to ArquivosHelper.AbreBaixaArquivo. Every query goes through the single context held in
 * the _db field.
 */
using Evvavex.Serialization.Json;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.ImportacaoExportacao.Entidades;
using Jalritor.Util.UI;
using System.Data.Entity;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.ImportacaoExportacao
{
    public class Exportar
    {
        /// <summary>
        /// Holds either the context the caller supplied or one created by the constructor, and
        /// every query in ExportarConfiguracao uses it.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Passing a context lets the export read through the caller's context; null or no argument
        /// makes the instance build its own DataBaseEntities.
        /// </summary>
        public Exportar(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// The argument is the Cod of a row in TAB_GeradorRelatoriosVersoes, not of the report
        /// itself. If no version has that Cod, the method returns without producing a file or
        /// raising an error.
        /// </summary>
        public void ExportarConfiguracao(int codGeradorRelatoriosVersao)
        {

            // The nested subqueries refer to grv.Cod, so each is tied to the version found by the
            // outer join. Nothing runs against the database until FirstOrDefault enumerates the
            // query.
            var queryConfiguracao = from gr in _db.TAB_GeradorRelatorios
                                    join grv in _db.TAB_GeradorRelatoriosVersoes on gr.Cod equals grv.CodGeradorRelatorios
                                    where grv.Cod == codGeradorRelatoriosVersao
                                    select new MV_Configuracoes()
                                    {
                                        // A fixed 2 is written into every export rather than read
                                        // from the database, so the file carries its format number
                                        // with it.
                                        VersaoExportacao = 2,
                                        Titulo = gr.Titulo,
                                        Descricao = gr.Descricao,
                                        Finalidade = gr.Finalidade,
                                        TelaMenu = gr.TelaMenu,
                                        RelatorioPadrao = gr.RelatorioPadrao,
                                        CodMenuTipos = gr.CodMenuTipos,
                                        CodMenuSubTipos = gr.CodMenuSubTipos,
                                        ImprimirFiltrosRelatorio = gr.ImprimirFiltrosRelatorio,
                                        PaginasPorFolha = gr.PaginasPorFolha,
                                        TextoVersao = grv.Texto,
                                        FormatoPadrao = gr.FormatoPadrao,
                                        Arquivos = (from arq in _db.TAB_GeradorRelatoriosArquivos
                                                    where arq.CodGeradorRelatoriosVersoes == grv.Cod
                                                    select new MV_Arquivos()
                                                    {
                                                        // The stored file content goes out as the raw byte
                                                        // array together with its description, and only
                                                        // files attached to this version are included.
                                                        ArquivoBytes = arq.ArquivoBytes,
                                                        Descricao = arq.Descricao
                                                    }).ToList(),
                                        DefinicoesSQLs = (from grsql in _db.TAB_GeradorRelatoriosSQLs
                                                          where grsql.CodGeradorRelatoriosVersoes == grv.Cod
                                                          select new MV_DefinicoesSQLs()
                                                          {
                                                              // The model field SQLConsultas receives the table's
                                                              // SQLConsulta column, and only this version's SQL
                                                              // definitions are included.
                                                              Nome = grsql.Nome,
                                                              SQLConsultas = grsql.SQLConsulta
                                                          }).ToList(),
                                        FiltrosParametros = (from fip in _db.TAB_FiltrosParametrosPersonalizados
                                                             where fip.CodGeradorRelatoriosVersoes == grv.Cod
                                                             select new MV_FiltrosParametros()
                                                             {
                                                                 // The parameter's own Cod is exported so that the
                                                                 // items below, which carry
                                                                 // CodFiltrosParametrosPersonalizados, can be matched
                                                                 // back to their parameter in the file.
                                                                 Cod = fip.Cod,
                                                                 Descricao = fip.Descricao,
                                                                 ConsultaSQLComponentePersonalizado = fip.ConsultaSQLComponentePersonalizado,
                                                                 Nome = fip.Nome,
                                                                 Opcional = fip.Opcional,
                                                                 Ordem = fip.Ordem,
                                                                 PermiteMultiplaSelecaoItens = fip.PermiteMultiplaSelecaoItens,
                                                                 Operacao = fip.Operacao,
                                                                 Origem = fip.Origem,
                                                                 TipoCampo = fip.TipoCampo,
                                                                 TipoComponente = fip.TipoComponente,
                                                                 TipoParametro = fip.TipoParametro,
                                                                 TipoRegistro = fip.TipoRegistro,
                                                                 Componente = fip.Componente,
                                                                 SolicitarParametroEmTela = fip.SolicitarParametroEmTela,
                                                                 ConsultaSQLParametro = fip.ConsultaSQLParametro,
                                                                 CarregarInscricoesCliente = fip.CarregarInscricoesCliente,
                                                                 CarregarGrupoEconomicoCliente = fip.CarregarGrupoEconomicoCliente
                                                             }).ToList(),
                                        FiltrosParametrosItens = (from fpi in _db.TAB_FiltrosParametrosPersonalizadosItens
                                                                  join fip in _db.TAB_FiltrosParametrosPersonalizados on fpi.CodFiltrosParametrosPersonalizados equals fip.Cod
                                                                  select new
                                                                  {
                                                                      // Items have no version column of their own, so they
                                                                      // are joined to their parameter and filtered on the
                                                                      // parameter's CodGeradorRelatoriosVersoes. Items
                                                                      // that belong to another version's parameters are
                                                                      // excluded.
                                                                      fpi,
                                                                      fip
                                                                  }).Where(h => h.fpi.CodFiltrosParametrosPersonalizados == h.fip.Cod && h.fip.CodGeradorRelatoriosVersoes == grv.Cod).Select(h => new MV_FiltrosParametrosItens()
                                                                  {
                                                                      CodFiltrosParametrosPersonalizados = h.fpi.CodFiltrosParametrosPersonalizados,
                                                                      Valor = h.fpi.Valor,
                                                                      Descricao = h.fpi.Descricao
                                                                  }).ToList()
                                    };
            // Runs the query. If several rows match, only the first is taken. If none match, the
            // result is null.
            var configuracao = queryConfiguracao.FirstOrDefault();
            if (configuracao != null)
            {
                // The whole object graph, including all four nested lists, becomes a single JSON
                // string.
                string versaoSerializada = JsonHelper.SerializeObject(configuracao);

                // UTF-8 encoding keeps accented text in titles, descriptions and SQL readable in
                // the saved file.
                byte[] bytes = Encoding.UTF8.GetBytes(versaoSerializada);

                // Every export uses the same file name, "Configuração.json", whatever the report's
                // title or version.
                ArquivosHelper.AbreBaixaArquivo(bytes, "Configuração.json", true);
            }
        }
    }
}
