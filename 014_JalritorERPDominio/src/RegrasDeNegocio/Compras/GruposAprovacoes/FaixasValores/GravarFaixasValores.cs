/*
 * Creates or updates a value range from an MV_FaixasValores model. A positive Cod loads the
 * existing row through PesquisarFaixasValores on the same context and uses edit validation;
 * otherwise a new entity is built. The range is given one owner, an approval group or the session
 * user. Its bounds are then copied and validated, and the entity is marked modified or added.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.GruposAprovacoes.FaixasValores
{
    public class GravarFaixasValores
    {
        private DataBaseEntities _db;
        
        public GravarFaixasValores(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Gravar a classe de persistência do banco de dados
        /// </summary>
        /// <param name="mvFaixasValores">Model a ser gravado</param>
        /// <returns>Retorna a classe do banco de dados</returns>
        public TAB_GruposAprovacoesFaixasValores Gravar(MV_FaixasValores mvFaixasValores, bool persisteEntidade = false)
        {
            try
            {
                TAB_GruposAprovacoesFaixasValores entidade = null;
                var tipoDeValidacao = TipoDeValidacao.Inclusao;

                if (mvFaixasValores.Cod > 0) //Alteração
                {
                    var entidadeRetornada = new PesquisarFaixasValores(_db).Pesquisar(mvFaixasValores.Cod);
                    entidade = entidadeRetornada;
                    tipoDeValidacao = TipoDeValidacao.Alteracao;
                }
                else
                    entidade = new TAB_GruposAprovacoesFaixasValores();

                // Owner rule: a group code above 0 assigns the range to that group and clears the
                // user. For example, CodGruposAprovacoes 0 stores the session user's Cod with a
                // null group, which is what RetornaFaixasValoresPendentesUsuario later finds.
                if(ConversorHelper.Int((decimal)mvFaixasValores.CodGruposAprovacoes) > 0)
                {
                    entidade.CodGruposAprovacoes = mvFaixasValores.CodGruposAprovacoes;
                    entidade.CodUsuarios = null;
                }
                else
                {
                    entidade.CodUsuarios = _db.SessionUser.Cod;
                    entidade.CodGruposAprovacoes = null;
                }

                entidade.ValorInicial = mvFaixasValores.ValorInicial;
                entidade.ValorFinal = mvFaixasValores.ValorFinal;

                entidade.Validar(tipoDeValidacao, _db);

                // Setting the state to Modified flags every column for update; new entities are
                // added only after Validar returns.
                if (tipoDeValidacao == TipoDeValidacao.Alteracao)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.TAB_GruposAprovacoesFaixasValores.Add(entidade);

                if (persisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule exceptions are rewrapped with the same message and the original as
                // the inner exception; other exceptions pass through.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
