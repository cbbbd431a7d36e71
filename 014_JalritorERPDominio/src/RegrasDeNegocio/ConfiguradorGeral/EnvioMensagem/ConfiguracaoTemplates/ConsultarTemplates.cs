/*
 * Builds read-only, deferred queries over the message templates. Consultar narrows them by the
 * optional filters, sorts by a named column and projects rows for a listing.
 * ConsultarTemplatesProvedor lists a single provider's usable templates as code and name pairs for
 * a combo. Both start from AsNoTracking on the same context, so nothing runs until the caller
 * enumerates the result.
 */
using System.Collections.Generic;
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates
{
    public class ConsultarTemplates
    {
        /// <summary>
        /// Both queries use this context. Passing one to the constructor lets the caller compose
        /// these queries with its own work on that context; otherwise each instance creates its
        /// own.
        /// </summary>
        private readonly DataBaseEntities _db;

        public ConsultarTemplates(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }
        /// <summary>
        /// Each filter applies only when it holds a value, so zero codes, an empty name and
        /// SomenteAtivos false return every template. The direction is ignored when ordem matches
        /// no column.
        /// </summary>
        public IQueryable<MV_ConsultaTemplate> Consultar(MV_FiltrosConsulta filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
             var consulta = _db.TAB_TemplatesMensagens.AsNoTracking().AsQueryable();

            // SomenteAtivos filters on status, not on the Ativo flag. The active statuses (each quality
            // level), paused and disabled count as active.
            if(filtros.SomenteAtivos)
                consulta = consulta.Where(x => x.Status == StatusTemplate.AtivoQualidadePendente || x.Status == StatusTemplate.Pausado || x.Status == StatusTemplate.Desabilitado || x.Status == StatusTemplate.AtivoAltaQualidade || x.Status == StatusTemplate.AtivoQualidadeMedia || x.Status == StatusTemplate.AtivoQualidadeBaixa);

            // A zero or negative code means no provider filter, and Categoria below follows the
            // same rule.
            if(filtros.CodConfiguradorProvedores > 0)
                consulta = consulta.Where(y => y.CodConfiguradorProvedores == filtros.CodConfiguradorProvedores);

            if(filtros.Categoria > 0)
                consulta = consulta.Where(y => y.Categoria == filtros.Categoria);

            // Name is a substring match, so "pedido" also finds "confirmacao_pedido".
            if(filtros.Nome != string.Empty)
                consulta = consulta.Where(y => y.Nome.Contains(filtros.Nome));

            // ordem is compared case-sensitively against column names. An empty or unknown value
            // falls to the default, which sorts ascending by Cod even when Descending was
            // requested.
            switch (ordem)
            {
                case "Cod":
                    consulta = direcaoOrdem == SortDirection.Ascending
                        ? consulta.OrderBy(x => x.Cod)
                        : consulta.OrderByDescending(x => x.Cod);
                    break;
                case "Ativo":
                    consulta = direcaoOrdem == SortDirection.Ascending
                        ? consulta.OrderBy(x => x.Ativo)
                        : consulta.OrderByDescending(x => x.Ativo);
                    break;
                case "Nome":
                    consulta = direcaoOrdem == SortDirection.Ascending
                        ? consulta.OrderBy(x => x.Nome)
                        : consulta.OrderByDescending(x => x.Nome);
                    break;
                case "Categoria":
                    consulta = direcaoOrdem == SortDirection.Ascending
                        ? consulta.OrderBy(x => x.Categoria)
                        : consulta.OrderByDescending(x => x.Categoria);
                    break;
                // Sorting by provider orders on the related provider's description, not on its
                // code.
                case "Provedor":
                    consulta = direcaoOrdem == SortDirection.Ascending
                        ? consulta.OrderBy(x => x.TAB_ConfiguradorProvedores.Descricao)
                        : consulta.OrderByDescending(x => x.TAB_ConfiguradorProvedores.Descricao);
                    break;
                default:
                    consulta = consulta.OrderBy(x => x.Cod);
                    break;
            }

            // Provedor is read through the provider navigation inside the projection, so the
            // description comes from the same query rather than from a separate lookup per row.
            return consulta
                .Select(x => new MV_ConsultaTemplate
                {
                    Cod = x.Cod,
                    Nome = x.Nome,
                    Descricao = x.Descricao,
                    Ativo = x.Ativo,
                    Status = x.Status,
                    CategoriaEnum = x.Categoria,
                    Provedor = x.TAB_ConfiguradorProvedores.Descricao
                });
        }

        /// <summary>
        /// Combo source for one provider. Unlike Consultar, it also requires the Ativo flag besides
        /// one of the active statuses.
        /// </summary>
        public IQueryable<MV_TemplateCombo> ConsultarTemplatesProvedor(int codConfiguradorProvedores)
        {
            var consulta = _db.TAB_TemplatesMensagens.AsNoTracking().AsQueryable();
            
            // These are the same six statuses that SomenteAtivos accepts in Consultar.
            var statusAtivos = new List<StatusTemplate>();
            statusAtivos.Add(StatusTemplate.AtivoAltaQualidade);
            statusAtivos.Add(StatusTemplate.AtivoQualidadeMedia);
            statusAtivos.Add(StatusTemplate.AtivoQualidadeBaixa);
            statusAtivos.Add(StatusTemplate.Pausado);
            statusAtivos.Add(StatusTemplate.Desabilitado);
            statusAtivos.Add(StatusTemplate.AtivoQualidadePendente);
            
            // Contains on the local list becomes an IN over these statuses in the query.
            consulta = consulta.Where(x => x.CodConfiguradorProvedores == codConfiguradorProvedores && x.Ativo == true && statusAtivos.Contains(x.Status));
                
            // The combo's Descricao carries the template's Nome, not its Descricao column.
            return consulta.Select(x => new MV_TemplateCombo {Cod = x.Cod, Descricao = x.Nome});
        }
    }
}
