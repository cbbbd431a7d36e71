/*
 * Deletes a currency by code. A missing row raises a business-rule error, then the entity's delete
 * validation runs, and only after it passes is the row removed and saved immediately.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Moedas
{
    public class ExcluirMoeda
    {
        private DataBaseEntities db;

        public ExcluirMoeda(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Excluir(int Cod)
        {
            var moeda = db.TAB_Moedas.Find(Cod);

            if (moeda == null)
                throw new RegraDeNegocioException("Moeda não encontrada.");

            moeda.Validar(Util.TipoDeValidacao.Excluir, db);

            db.TAB_Moedas.Remove(moeda);
            db.SaveChanges();
        }
    }
}
