/*
 * Deletes one card configuration by code. It looks the record up and fails with a business-rule
 * message when the record is absent. It then runs the record's delete validation against the same
 * context, and only after that removes and saves it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Cards.Configuracoes
{
    public class ExcluirConfiguracoes
    {
        DataBaseEntities _db;

        public ExcluirConfiguracoes(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new Repositorio.DataBaseEntities();
        }

        public void Excluir(int cod)
        {

            crm_TAB_AtividadesCards model = _db.crm_TAB_AtividadesCards.Find(cod);

            if (model == null)
                throw new RegraDeNegocioException("Configuração não foi encontrada para realizar a exclusão.");

            TipoDeValidacao tipodeValidacao = TipoDeValidacao.Excluir;
            // Validation runs before Remove, so if it throws, nothing is staged or saved.
            model.Validar(tipodeValidacao, _db);

            _db.crm_TAB_AtividadesCards.Remove(model);
            _db.SaveChanges();

        }
    }
}
