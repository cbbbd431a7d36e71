/*
 * Inserts or updates a CFOP configuration row from an MV_CFOP. The Edit flag picks between loading
 * the existing row by Cod and starting a new entity. The two descriptive fields are then copied,
 * validation runs for the chosen operation, and the entity is marked modified or added. Saving is
 * optional so a caller sharing the context can commit several changes together.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.ConfiguracoesViews.CFOP.Entidades
{
    public class GravarCFOP
    {
        DataBaseEntities db;

        /// <summary>
        /// Construtor da classe.
        /// </summary>
        /// <param name="db">Contexto de entities.</param>
        public GravarCFOP(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        public ModelERP.TAB_ConfiguracaoIntegracaoCFOPViews Gravar(MV_CFOP cfop, bool persisteEntidade)
        {
            ModelERP.TAB_ConfiguracaoIntegracaoCFOPViews model = new ModelERP.TAB_ConfiguracaoIntegracaoCFOPViews();
            Util.TipoDeValidacao tipoDeValidacao = Util.TipoDeValidacao.Insert;

            try
            {
                // On insert the new entity's Cod is never set from the input; only CFOP and
                // DescricaoOperacao are copied.
                if (cfop.Edit)
                {
                    tipoDeValidacao = Util.TipoDeValidacao.Update;

                    model = db.TAB_ConfiguracaoIntegracaoCFOPViews.Find(cfop.Cod);
                    if (model == null)
                        throw new RegraDeNegocioException("O CFOP não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }

                model.CFOP = cfop.CFOP;
                model.DescricaoOperacao = cfop.DescricaoOperacao;

                model.Validar(tipoDeValidacao, db);

                if (cfop.Edit)
                    db.Entry(model).State = EntityState.Modified;
                else
                    db.TAB_ConfiguracaoIntegracaoCFOPViews.Add(model);

                // With persisteEntidade false the change stays pending on the context and is not
                // yet in the database.
                if (persisteEntidade) db.SaveChanges();

                return model;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule failures are rethrown with the same message and the original as
                // inner exception; other exception types pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
