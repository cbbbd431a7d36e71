/*
 * Creates or updates a component process row from an MV_ProcessosComponentes model. Gravar either
 * starts a new entity or loads the existing one by Cod, copies the model's fields onto it, and
 * links it to a component code or else to a formulation component entity passed in. It then
 * validates the entity against the shared context and marks it added or modified. Saving is
 * optional, so a caller can queue this row with other changes on the same context and commit them
 * once.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Processos.Componentes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Processos.Componentes
{
    public class GravarProcessosComponentes
    {
        /// <summary>
        /// The context used by every call; when a caller passes one in, the changes queued here and
        /// the caller's own are committed together.
        /// </summary>
        private Repositorio.DataBaseEntities _db;

        public GravarProcessosComponentes(Repositorio.DataBaseEntities db = null)
        {
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }

        public TAB_ProcessosComponentes Gravar(MV_ProcessosComponentes mvProcessosComponentes, bool persisteEntidade, TAB_ProdutosFormulacoesComponentes tabProdutosFormulacoesComponentes = null)
        {
            try
            {
                var tabProcessosComponentes = new Repositorio.ModelERP.TAB_ProcessosComponentes();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Incluir;
                if (mvProcessosComponentes.Editar)
                {
                    tabProcessosComponentes = _db.TAB_ProcessosComponentes.Find(mvProcessosComponentes.Cod);
                    if (tabProcessosComponentes == null)
                        throw new RegraDeNegocioException("Processo do Componente não encontrado para ser editado.");

                    tipoValidacao = TipoDeValidacao.Alterar;
                }

                tabProcessosComponentes.CodMaquinas = mvProcessosComponentes.CodMaquinas;
                tabProcessosComponentes.CodProcessos = mvProcessosComponentes.CodProcessos;
                tabProcessosComponentes.Ferramenta = mvProcessosComponentes.Ferramenta;
                tabProcessosComponentes.Observacoes = mvProcessosComponentes.Observacoes;
                tabProcessosComponentes.Seq = mvProcessosComponentes.Seq;
                tabProcessosComponentes.TempoOperacao = mvProcessosComponentes.TempoOperacao;
                tabProcessosComponentes.TempoPreparo = mvProcessosComponentes.TempoPreparo;
                tabProcessosComponentes.TempoSetup = mvProcessosComponentes.TempoSetup;

                // A null or non-positive CodProdutosComponentes (for example 0) sends the row to
                // the formulation entity instead; if that argument is also null, the navigation is
                // set to null.
                if ((mvProcessosComponentes.CodProdutosComponentes ?? 0) > 0)
                {
                    tabProcessosComponentes.CodProdutosComponentes = mvProcessosComponentes.CodProdutosComponentes;
                }
                else
                {
                    tabProcessosComponentes.TAB_ProdutosFormulacoesComponentes = tabProdutosFormulacoesComponentes;
                }

                // For a new row, validation runs before Add, so a failing rule throws with nothing
                // queued on the context.
                tabProcessosComponentes.Validar(tipoValidacao, _db);

                if (mvProcessosComponentes.Editar)
                    _db.Entry(tabProcessosComponentes).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ProcessosComponentes.Add(tabProcessosComponentes);

                // With persisteEntidade false the change stays pending on _db until some later
                // SaveChanges on it.
                if(persisteEntidade)
                    _db.SaveChanges();

                return tabProcessosComponentes;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
