/*
 * Builds the listing query for activity card configurations, newest code first. The database
 * context is either passed in, so it can be shared with other operations, or created here.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Configuracoes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Tags.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Configuracoes
{
    public class ConsultarConfiguracoes
    {
        DataBaseEntities _db;

        public ConsultarConfiguracoes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public IQueryable<MV_Cards> CarregarDados()
        {
            // Only Cod and Descricao are projected, so the other MV_Cards properties keep their
            // defaults. The query is returned unexecuted, so callers can filter or page it before
            // it runs.
            var dados = from cards in _db.crm_TAB_AtividadesCards
                        orderby cards.Cod descending
                        select new MV_Cards
                        {
                            Cod = cards.Cod,
                            Descricao = cards.Descricao
                        };

            return dados;
        }
    }
}
