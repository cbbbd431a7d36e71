/*
 * Builds a deferred query that lists the integrations belonging to one application type and
 * projects each database row into a TiposAplicacaoIntegracoes view object. Nothing is read until
 * the caller enumerates the result, so the query runs against whatever context this instance holds
 * at that moment.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao
{
    public class ConsultarTiposAplicacaoIntegracoes
    {
        private DataBaseEntities _db;

        /// <summary>
        /// With no context passed, the class creates its own DataBaseEntities; passing one lets
        /// this query share a context with the save and delete classes.
        /// </summary>
        public ConsultarTiposAplicacaoIntegracoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Método que realiza a consulta as integrações de um tipo de aplicação
        /// <para>Retorna um "IQueryable TiposAplicacaoIntegracoes"</para>
        /// </summary>
        /// <param name="codTiposAplicacaoIntegracao">Código do tipo de aplicação</param>
        public IQueryable<TiposAplicacaoIntegracoes> CarregarDados(int codTiposAplicacaoIntegracao)
        {
            // A code with no integrations yields an empty sequence, not an error. When Descricao
            // is null, the integration code stands in as text, so CodigoIntegracao 15 with no
            // description shows as "15".
            var dados = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes
                .Where(integracoes => integracoes.CodTiposAplicacaoAgrotoxicos == codTiposAplicacaoIntegracao)
                .Select(integracoes => new TiposAplicacaoIntegracoes()
                {
                    Cod = integracoes.Cod,
                    CodTiposAplicacaoAgrotoxicos = integracoes.CodTiposAplicacaoAgrotoxicos,
                    TipoIntegracao = integracoes.TipoIntegracao,
                    CodigoIntegracao = integracoes.CodigoIntegracao,
                    Descricao = integracoes.Descricao == null ? integracoes.CodigoIntegracao.ToString() : integracoes.Descricao
                });
            // Rows are sorted by integration type first, then by code within each type.
            dados = dados.OrderBy(x => x.TipoIntegracao).ThenBy(x => x.CodigoIntegracao);

            return dados;
        }
    }
}
