/*
 * Inserts or updates a grain moisture meter from its view model. The view model's Edit flag
 * chooses the mode and the validation type. Saving can be deferred to the caller.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.MedidorUmidade
{
    public class GravarGraosMedidorUmidade
    {
        DataBaseEntities _db;

        /// <summary>
        /// Verifica se foi informado um banco de dados, caso seja informado ele é utilizado, caso atrário ele instancia um novo objeto.
        /// </summary>
        /// <param name="db"></param>
        public GravarGraosMedidorUmidade(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Responsavel por gravar MedidorUmidade.
        /// </summary>
        /// <param name="graosMedidorUmidade">View model</param>
        /// <returns></returns>
        public TAB_GraosMedidorUmidade Gravar(MV_GraosMedidorUmidade graosMedidorUmidade, bool persisteEntidade)
        {
            // A fresh entity serves inserts. For edits it is replaced by the loaded record.
            TAB_GraosMedidorUmidade _graosMedidorUmidade = new TAB_GraosMedidorUmidade();
            
            TipoDeValidacao _tipoDeValidacao = Jalritor.Util.TipoDeValidacao.Inserir;
            
            try
            {
                #region Editando
                if (graosMedidorUmidade.Edit)
                {
                    _tipoDeValidacao = Jalritor.Util.TipoDeValidacao.Atualizar;

                    // Edits require an existing record with the view model's Cod, or a business
                    // exception is thrown.
                    _graosMedidorUmidade = _db.TAB_GraosMedidorUmidade.Find(graosMedidorUmidade.Cod);

                    if (_graosMedidorUmidade == null)
                        throw new RegraDeNegocioException("Medidor de umidade de grãos não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }
                #endregion
                
                // Descricao is the only field copied from the view model.
                _graosMedidorUmidade.Descricao = graosMedidorUmidade.Descricao;

                _graosMedidorUmidade.Validar(_tipoDeValidacao, _db);

                if (graosMedidorUmidade.Edit)
                    _db.Entry(_graosMedidorUmidade).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_GraosMedidorUmidade.Add(_graosMedidorUmidade);

                // With persisteEntidade false the change stays pending in the context, for a
                // caller sharing it to save later.
                if(persisteEntidade)
                    _db.SaveChanges();

                return _graosMedidorUmidade;
            }
            catch (RegraDeNegocioException exception)
            {
                // Only business exceptions are rewrapped, keeping the original as inner exception;
                // other exceptions pass through unchanged.
                throw new RegraDeNegocioException(exception.Message, exception);
            }
        }
    }
}
