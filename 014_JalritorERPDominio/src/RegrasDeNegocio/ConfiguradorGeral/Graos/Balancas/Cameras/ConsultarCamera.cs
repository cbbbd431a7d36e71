/*
 * Builds the camera listing for one grain scale as a deferred query that the caller enumerates.
 * CarregarDados keeps the cameras whose CodGraosBalanca matches and projects them into MV_Camera,
 * turning MomentoCaptura into a readable label. It then adds an optional search filter and hands
 * the query to OrderByQuery for sorting. A non-empty pesquisa goes through
 * ConversorHelper.IsNumeric: when that reports true, the search matches the exact Cod; otherwise
 * it matches a substring of Descricao. The database context comes from the constructor or is
 * created there, so a caller can share one context across several rule classes.
 */
using System;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Balancas.Cameras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq.Expressions;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Web.UI.WebControls;
using LinqKit;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Graos.Balancas.Cameras
{
    public class ConsultarCamera
    {
        readonly DataBaseEntities _db;

        /// <summary>
        /// Passing a context lets this query run against the same DataBaseEntities as other
        /// operations; with null a new context is created and held for the life of this instance.
        /// </summary>
        public ConsultarCamera(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public IQueryable<MV_Camera> CarregarDados(int codGraosBalanca, string pesquisa = "",
            string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            IQueryable<MV_Camera> query = _db.TAB_GraosBalancaCameras
                .Where(cam => cam.CodGraosBalanca == codGraosBalanca)
                .Select(cam => new MV_Camera
                {
                    Cod = cam.Cod,
                    Descricao = cam.Descricao,
                    TipoIntegracaoCamera = cam.TipoIntegracaoCamera,
                    Endereco = cam.Endereco,
                    Usuario = cam.Usuario,
                    Senha = cam.Senha,
                    CodGraosBalanca = cam.CodGraosBalanca,
                    MomentoCaptura = cam.MomentoCaptura,
                    DescricaoMomentoCaptura = cam.MomentoCaptura == MomentoCapturaCameras.Ambos ? "Ambos" : cam.MomentoCaptura == MomentoCapturaCameras.PesagemInicial ? "Pesagem Inicial" : "Pesagem Final",
                })
                .AsNoTracking().AsQueryable();

            if (!string.IsNullOrWhiteSpace(pesquisa))
            {
                // The filter starts from an always-true predicate, so the one condition added
                // below decides what matches.
                Expression<Func<MV_Camera, bool>> filtro = PredicateBuilder.True<MV_Camera>();

                if (ConversorHelper.IsNumeric(pesquisa))
                {
                    // For example, pesquisa "12" keeps only the camera with Cod 12 and never
                    // matches a description that contains "12".
                    int cod = ConversorHelper.Int(pesquisa);
                    filtro = filtro.And(x => x.Cod == cod);
                }
                else
                {
                    filtro = filtro.And(x => x.Descricao.Contains(pesquisa));
                }

                // AsExpandable lets the LinqKit-built predicate be expanded before Entity
                // Framework translates the query to SQL.
                query = query.AsExpandable().Where(filtro);
            }

            return OrderByQuery(query, ordem, direcaoOrdem);
        }

        /// <summary>
        /// The ordem match is exact and case-sensitive. An unknown column, an empty string or a
        /// different casing such as "descricao" falls to the default order.
        /// </summary>
        IQueryable<MV_Camera> OrderByQuery(IQueryable<MV_Camera> query, string ordem, SortDirection direcaoOrdem)
        {
            switch (ordem)
            {
                case "Descricao":
                    return direcaoOrdem == SortDirection.Ascending ?
                        query.OrderBy(x => x.Descricao) : query.OrderByDescending(x => x.Descricao);

                case "MomentoCaptura":
                    return direcaoOrdem == SortDirection.Ascending ?
                        query.OrderBy(x => x.MomentoCaptura) : query.OrderByDescending(x => x.MomentoCaptura);

                case "TipoIntegracaoCamera":
                    return direcaoOrdem == SortDirection.Ascending ?
                        query.OrderBy(x => x.TipoIntegracaoCamera) : query.OrderByDescending(x => x.TipoIntegracaoCamera);

                default:
                    // The default ignores direcaoOrdem and always puts the highest Cod first.
                    return query.OrderByDescending(x => x.Cod);
            }
        }
    }
}
