/*
 * Creates a new report generator version by copying the generator's production version: its text,
 * its filters with their items, its SQL queries, its files and the links between SQL queries and
 * files. PesquisarVersao and ExcluirVersao are built on the same context, so all of these changes
 * share one unit of work. SQL queries and files are saved one at a time so that each copy's new
 * key can be recorded. Those recorded keys are then used to rebuild the links for the copy.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using LinqKit;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes
{
    public class CopiarVersao
    {
        private readonly DataBaseEntities _db;
        /// <summary>
        /// When no context is given, a new one is created. Callers pass their own so that the copy
        /// joins their context and its pending changes.
        /// </summary>
        public CopiarVersao(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_GeradorRelatoriosVersoes CopiarVersaoProducao(MV_Versoes mvVersoes, bool gravarPendenteUsuario)
        {
            // Throws a business-rule error tied to the versions grid when the generator has no
            // version in production status. A null generator code is looked up as 0.
            var versaoProducao = new PesquisarVersao(_db).PesquisaVersaoProducao(mvVersoes.CodGeradorRelatorios.GetValueOrDefault());
            if (versaoProducao == null)
                throw new RegraDeNegocioException("Não foi possível localizar a versão de produção do gerador de relatórios.",
                    new AttributeValidation("gridVersoes", null, 0));

            // Before the copy starts, removes the session user's versions that have no generator
            // code, along with their filters, SQL queries and files, and saves.
            new ExcluirVersao(_db).ExcluirVersoesPendentesUsuario(true);

            // With gravarPendenteUsuario, the copy gets generator code 0, so RetornaProximaVersao
            // numbers it among the user's own versions instead of the generator's.
            var codGeradorRelatorios = gravarPendenteUsuario ? 0 : mvVersoes.CodGeradorRelatorios.GetValueOrDefault();
            // Blank or whitespace input text falls back to the production text, and to an empty
            // string when that text is null.
            var texto = string.IsNullOrWhiteSpace(mvVersoes.Texto) ? versaoProducao.Texto ?? string.Empty : mvVersoes.Texto;

            var tabGeradorRelatoriosVersao = new TAB_GeradorRelatoriosVersoes
            {
                CodGeradorRelatorios = codGeradorRelatorios,
                Texto = texto,
                Versao = new PesquisarVersao(_db).RetornaProximaVersao(codGeradorRelatorios),
                CodUsuariosCriacao = _db.SessionUser.Cod,
                DataCriacao = DateTime.Now
            };

            #region Filtros

            // Filters and their items are rebuilt as new objects so that the copy owns its rows.
            // Only field values are copied, never keys.
            versaoProducao.TAB_FiltrosParametrosPersonalizados.ForEach(x =>
            {
                tabGeradorRelatoriosVersao.TAB_FiltrosParametrosPersonalizados.Add(new TAB_FiltrosParametrosPersonalizados
                {
                    CarregarGrupoEconomicoCliente = x.CarregarGrupoEconomicoCliente,
                    CarregarInscricoesCliente = x.CarregarInscricoesCliente,
                    CodUsuarios = x.CodUsuarios,
                    Componente = x.Componente,
                    ConsultaSQLComponentePersonalizado = x.ConsultaSQLComponentePersonalizado,
                    ConsultaSQLParametro = x.ConsultaSQLParametro,
                    Descricao = x.Descricao,
                    Nome = x.Nome,
                    Obrigatorio = x.Obrigatorio,
                    Opcional = x.Opcional,
                    Operacao = x.Operacao,
                    Ordem = x.Ordem,
                    Origem = x.Origem,
                    PermiteMultiplaSelecaoItens = x.PermiteMultiplaSelecaoItens,
                    SolicitarParametroEmTela = x.SolicitarParametroEmTela,
                    TipoCampo = x.TipoCampo,
                    TipoComponente = x.TipoComponente,
                    TipoParametro = x.TipoParametro,
                    TipoRegistro = x.TipoRegistro,
                    TAB_FiltrosParametrosPersonalizadosItens = x.TAB_FiltrosParametrosPersonalizadosItens
                        .Select(y => new TAB_FiltrosParametrosPersonalizadosItens { Descricao = y.Descricao, Valor = y.Valor })
                        .ToArray()
                });
            });

            #endregion

            // Validation runs before Add. SaveChanges then stores the version and its filters
            // before any SQL query or file is attached.
            tabGeradorRelatoriosVersao.Validar(TipoDeValidacao.Inclusao, _db);
            _db.TAB_GeradorRelatoriosVersoes.Add(tabGeradorRelatoriosVersao);
            _db.SaveChanges();

            #region SQLs

            // Maps each production SQL key to the key of its copy. Saving inside the loop is what
            // fills novoSql.Cod before it is recorded.
            var idsSqls = new Dictionary<int, int>();
            versaoProducao.TAB_GeradorRelatoriosSQLs.ForEach(x =>
            {
                var novoSql = new TAB_GeradorRelatoriosSQLs { Nome = x.Nome, SQLConsulta = x.SQLConsulta };
                tabGeradorRelatoriosVersao.TAB_GeradorRelatoriosSQLs.Add(novoSql);
                _db.SaveChanges();
                idsSqls.Add(x.Cod, novoSql.Cod);
            });

            #endregion

            #region Arquivos

            var idsArquivos = new Dictionary<int, int>();
            versaoProducao.TAB_GeradorRelatoriosArquivos.ForEach(x =>
            {
                var novoArquivo = new TAB_GeradorRelatoriosArquivos { ArquivoBytes = x.ArquivoBytes, Descricao = x.Descricao };
                tabGeradorRelatoriosVersao.TAB_GeradorRelatoriosArquivos.Add(novoArquivo);
                _db.SaveChanges();
                idsArquivos.Add(x.Cod, novoArquivo.Cod);
            });

            // Rebuilds the production SQL–file links against the new keys. For example, a link
            // between SQL 10 and file 3 becomes a link between their copies, say 57 and 21. A link
            // whose SQL or file is missing from either map is skipped.
            versaoProducao.TAB_GeradorRelatoriosSQLs.ForEach(x =>
            {
                x.TAB_GeradorRelatoriosArquivosSQLs.ForEach(y =>
                {
                    if (idsSqls.TryGetValue(y.CodGeradorRelatoriosSQLs, out var codSql) &&
                        idsArquivos.TryGetValue(y.CodGeradorRelatoriosArquivos, out var codArquivo))
                    {
                        _db.TAB_GeradorRelatoriosArquivosSQLs.Add(new TAB_GeradorRelatoriosArquivosSQLs
                        {
                            CodGeradorRelatoriosSQLs = codSql,
                            CodGeradorRelatoriosArquivos = codArquivo
                        });
                    }
                });
            });

            #endregion

            // Marks the version as modified and saves, which also writes the link rows added
            // above.
            _db.Entry(tabGeradorRelatoriosVersao).State = EntityState.Modified;
            _db.SaveChanges();

            return tabGeradorRelatoriosVersao;
        }
    }
}
