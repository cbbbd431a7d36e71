/*
 * Deletes one occurrence record by key and saves immediately, with no option to defer the commit.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias
{
    public class ExcluirFinanceiroOcorrencias
    {
        private DataBaseEntities db;
        public ExcluirFinanceiroOcorrencias(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
        public void Excluir(int cod)
        {
            Repositorio.ModelERP.TAB_FinanceiroOcorrencias financeiroOcorrencias = db.TAB_FinanceiroOcorrencias.Find(cod);
            if (financeiroOcorrencias == null)
                throw new RegraDeNegocioException("Ocorrência não encontrada.");
            // Validar with Excluir runs before Remove, so a rule failure throws and leaves the
            // record in the database. A missing key fails earlier with its own message.
            financeiroOcorrencias.Validar(TipoDeValidacao.Excluir, db);
            db.TAB_FinanceiroOcorrencias.Remove(financeiroOcorrencias);
            db.SaveChanges();
        }
    }
}
