/*
 * Looks up a document-sending rule by its key, either as the stored entity or as a view model that
 * also lists its linked companies, operation natures and product groups. Both lookups run against
 * the same context and throw a RegraDeNegocioException with the same message when no rule matches.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Empresas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.ProdutosGrupos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos
{
    public class PesquisarRegrasEnvioDocumentos
    {
        /// <summary>
        /// Shared by both lookups; entities returned by Pesquisar stay attached to this context.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// A caller can pass its own context so the results share its unit of work; when null, a
        /// new context is created here.
        /// </summary>
        public PesquisarRegrasEnvioDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_RegrasEnvioDocumentos Pesquisar(int cod)
        {
            // Find searches by primary key and can return an entity the context has already loaded
            // without querying again.
            var dadosRegraEnvio = _db.TAB_RegrasEnvioDocumentos.Find(cod);
            if (dadosRegraEnvio == null)
                throw new RegraDeNegocioException("Pesquisa de Regra de Envio de Documentos não encontrada, realize a pesquisa novamente.");

            return dadosRegraEnvio;
        }

        public MV_RegrasEnvioDocumentos PesquisarDados(int cod)
        {
            // Projects the rule and its three child lists. A null Ativo or EnviarEmail becomes
            // false, and a null child code becomes 0. Each child list is sorted by its code.
            var dadosRegraEnvio = _db.TAB_RegrasEnvioDocumentos
                .Where(r => r.Cod == cod)
                .Select(r => new MV_RegrasEnvioDocumentos
                {
                    Cod = r.Cod,
                    Ativo = r.Ativo ?? false,
                    EnviarEmail = r.EnviarEmail ?? false,
                    Descricao = r.Descricao,
                    EmpresasRegrasEnvioDocumentos = _db.TAB_RegrasEnvioDocumentosEmpresas.Where(remp => remp.CodRegrasEnvioDocumentos == cod).OrderBy(remp => remp.CodEmpresas).Select(remp => new MV_EmpresasRegrasEnvioDocumentos
                    {
                        CodEmpresas = remp.CodEmpresas ?? 0
                    }).ToList(),
                    NaturezasRegrasEnvioDocumentos = _db.TAB_RegrasEnvioDocumentosNaturezas.Where(rnat => rnat.CodRegrasEnvioDocumentos == cod).OrderBy(rnat => rnat.CodNaturezaOperacao).Select(rnat => new MV_NaturezasOperacaoRegrasEnvioDocumentos
                    {
                        CodNaturezaOperacao = rnat.CodNaturezaOperacao ?? 0
                    }).ToList(),
                    ProdutosGruposRegrasEnvioDocumentos = _db.TAB_RegrasEnvioDocumentosProdutosGrupos.Where(rgrup => rgrup.CodRegrasEnvioDocumentos == cod).OrderBy(rgrup => rgrup.CodProdutosGrupos).Select(rgrup => new MV_ProdutosGruposRegrasEnvioDocumentos
                    {
                        CodProdutosGrupos = rgrup.CodProdutosGrupos ?? 0
                    }).ToList()
                })
                .FirstOrDefault();

            // FirstOrDefault yields null when no rule has this Cod, so an empty result ends in the
            // exception rather than a null return.
            if (dadosRegraEnvio == null)
                throw new RegraDeNegocioException("Pesquisa de Regra de Envio de Documentos não encontrada, realize a pesquisa novamente.");

            return dadosRegraEnvio;
        }
    }
}
