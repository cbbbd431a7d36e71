/*
 * Reads card configuration data. Pesquisar returns one record by code or raises a business-rule
 * error. RetornaCodAtividadesTiposPai walks the activity type hierarchy upward.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Configuracoes
{
    public class PesquisarConfiguracoes
    {
        DataBaseEntities _db;

        public PesquisarConfiguracoes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

        }

        public crm_TAB_AtividadesCards Pesquisar(int cod)
        {
            // Find checks entities already tracked by the context before querying the database.
            crm_TAB_AtividadesCards model = _db.crm_TAB_AtividadesCards.Find(cod);

            if (model == null)
                throw new RegraDeNegocioException("Configuração não foi encontrada.");

            return model;
        }

        /// <summary>
        /// Returns the given type followed by its ancestors, found by following CodPai recursively;
        /// a missing parent is read as 0 and ends the chain. Example: type 7 with parent 3, where 3
        /// has no parent, yields [7, 3]. A code of 0 or less yields an empty list, and Distinct
        /// drops codes reached more than once.
        /// </summary>
        public List<int> RetornaCodAtividadesTiposPai(int codAtividadesTipos)
        {
            var atividadesTiposPais = new List<int>();
            var listCodAtividadesTipos = new List<int>();
            var listCodPais = new List<int>();

            if (codAtividadesTipos > 0)
            {
                listCodPais = _db.crm_TAB_AtividadesTipos.Where(at => at.cod == codAtividadesTipos).Select(at => at.CodPai ?? 0).ToList();
                atividadesTiposPais.Add(codAtividadesTipos);
                foreach (var codPai in listCodPais)
                {
                    if (codPai > 0)
                    {
                        listCodAtividadesTipos = RetornaCodAtividadesTiposPai(codPai);

                        if (listCodAtividadesTipos.Count > 0)
                        {
                            foreach (var atv in listCodAtividadesTipos)
                                atividadesTiposPais.Add(atv);
                        }
                    }
                }
            }
            return atividadesTiposPais.Distinct().ToList();
        }
    }
}
