/*
 * Creates or updates an approver record from an MV_Aprovadores model. A positive Cod loads the
 * existing row through PesquisarAprovadores on the same context and switches to edit validation;
 * otherwise a new entity is built. The model's fields are copied onto the entity and the entity
 * validates itself. It is then marked modified or added, and SaveChanges runs only when
 * persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Aprovadores.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Aprovadores
{
    public class GravarAprovadores
    {
        private DataBaseEntities _db;
        
        public GravarAprovadores(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Gravar a classe de persistência do banco de dados
        /// </summary>
        /// <param name="mvAprovadores">Model a ser gravado</param>
        /// <returns>Retorna a classe do banco de dados</returns>
        public TAB_GruposAprovacoesFaixasValoresAprovadores Gravar(MV_Aprovadores mvAprovadores, bool persisteEntidade = false)
        {
            try
            {
                TAB_GruposAprovacoesFaixasValoresAprovadores entidade = null;
                var tipoDeValidacao = TipoDeValidacao.Inclusao;

                if (mvAprovadores.Cod > 0) //Alteração
                {
                    // Sharing _db keeps the loaded entity tracked by the context that later saves
                    // it; an unknown Cod throws from Pesquisar before any field is copied.
                    var entidadeRetornada = new PesquisarAprovadores(_db).Pesquisar(mvAprovadores.Cod);
                    entidade = entidadeRetornada;
                    tipoDeValidacao = TipoDeValidacao.Alteracao;
                }
                else
                    entidade = new TAB_GruposAprovacoesFaixasValoresAprovadores();

                entidade.CodGruposAprovacoesFaixasValores = mvAprovadores.CodGruposAprovacoesFaixasValores;
                entidade.CodUsuariosAprovadores = mvAprovadores.CodUsuariosAprovadores;
                entidade.NivelUsuariosAprovadores = mvAprovadores.NivelUsuariosAprovadores;
                entidade.Ativo = mvAprovadores.Ativo;

                entidade.Validar(tipoDeValidacao, _db);

                // The new entity is added only after Validar returns, so a rejected insert leaves
                // nothing pending in the context.
                if (tipoDeValidacao == TipoDeValidacao.Alteracao)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.TAB_GruposAprovacoesFaixasValoresAprovadores.Add(entidade);

                if (persisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business-rule exceptions are rewrapped, keeping the message and the
                // original as the inner exception; other exceptions propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
