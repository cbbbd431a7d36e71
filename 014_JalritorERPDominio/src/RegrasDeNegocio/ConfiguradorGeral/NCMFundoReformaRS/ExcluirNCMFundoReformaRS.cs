/*
 * Deletes one NCM entry of the Fundo Reforma RS configuration by key, after the entity's delete
 * validation.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.NCMFundoReformaRS
{
    public class ExcluirNCMFundoReformaRS
    {

        private DataBaseEntities db;

        public ExcluirNCMFundoReformaRS(DataBaseEntities db = null)
        {
            if (db != null)
            {
                this.db = db;
            }
            else
            {
                this.db = new DataBaseEntities();
            }
        }

        /// <summary>
        /// codConfiguradorGraosSafrasBloqueio is used as the key of the NCM row; persisteEntidade
        /// defaults to true, so the delete is saved at once unless the caller opts out to batch it.
        /// </summary>
        public void Excluir(int codConfiguradorGraosSafrasBloqueio, bool persisteEntidade = true)
        {
            var TAB_ConfiguradorGeralNCMFundoReformaRS = db.TAB_ConfiguradorGeralNCMFundoReformaRS.Find(codConfiguradorGraosSafrasBloqueio);
            if (TAB_ConfiguradorGeralNCMFundoReformaRS == null)
                throw new RegraDeNegocioException("Registro não encontrado para realizar a exclusão.");

            // Unlike the freight deletion, validation gets no context here; if it throws, nothing
            // is removed.
            TAB_ConfiguradorGeralNCMFundoReformaRS.Validar(TipoDeValidacao.Excluir);

            db.TAB_ConfiguradorGeralNCMFundoReformaRS.Remove(TAB_ConfiguradorGeralNCMFundoReformaRS);
            if (persisteEntidade)
                db.SaveChanges();
        }
    }
}
