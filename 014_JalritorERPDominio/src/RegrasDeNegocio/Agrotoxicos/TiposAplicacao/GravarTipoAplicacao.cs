/*
 * Inserts or updates an application type from the Entidades.TiposAplicacao view object, with Edit
 * choosing the path. On update it loads the existing row by Cod; on insert it starts a new row.
 * Both paths copy the fields, validate with the matching TipoDeValidacao and register the row with
 * the context. Only on insert are child integrations and equipment created, through their own
 * Gravar routines that share this context and defer saving. A single SaveChanges then writes the
 * parent and all children together.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacaoAgrotoxicosEquipamentos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao
{
    public class GravarTipoAplicacao
    {
        private DataBaseEntities _db;

        public GravarTipoAplicacao(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Método que realiza o cadastro ou alteração de um tipo de aplicação
        /// </summary>
        /// <param name="tiposAplicacoesAgrotoxico">Entidade de tratamento dos dados para a transição</param>        
        public agrotoxico_TAB_TiposAplicacaoAgrotoxicos Gravar(Entidades.TiposAplicacao tiposAplicacoesAgrotoxico)
        {
            try
            {                
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;
                var objAgrotoxicos = new agrotoxico_TAB_TiposAplicacaoAgrotoxicos();
                
                // Verifica se for Edição...
                if (tiposAplicacoesAgrotoxico.Edit)
                {
                    // Seleciona o objeto do banco
                    objAgrotoxicos = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicos.Find(tiposAplicacoesAgrotoxico.Cod);
                    // A null here means the row was removed since the user loaded it, so the edit
                    // stops.
                    if (objAgrotoxicos == null)
                        throw new RegraDeNegocioException("Tipo  de Aplicação Agrotóxico não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    // Altera o tipo de validação
                    tipoDeValidacao = TipoDeValidacao.Editar;
                }


                // Atualiza o objeto selecionado
                objAgrotoxicos.Cod = tiposAplicacoesAgrotoxico.Cod;
                // The caller's Cod is copied on both paths, so an insert adds the row with
                // whatever Cod the view object carries.
                objAgrotoxicos.Descricao = tiposAplicacoesAgrotoxico.Descricao;
                objAgrotoxicos.CodTipoAplicacaoIntegracaoReceituarioPortal = tiposAplicacoesAgrotoxico.CodTipoAplicacaoIntegracaoReceituarioPortal;
                // On edit, the row from Find is already tracked, so the values copied above stay
                // changed in a shared context even if validation throws. On insert, a failure
                // happens before Add, so nothing is registered.
                objAgrotoxicos.Validar(tipoDeValidacao, _db);

                // Se a operação for de Edição
                if (tipoDeValidacao == TipoDeValidacao.Editar)
                    _db.Entry(objAgrotoxicos).State = System.Data.Entity.EntityState.Modified;
                else // Se operação for de cadastro
                    _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicos.Add(objAgrotoxicos);
                
                // Children are handled only on insert; on edit both lists are ignored. The entity
                // constructor initialises TiposAplicacaoIntegracoes, which is why it is not
                // checked for null here, unlike the equipment list.
                if (tipoDeValidacao == TipoDeValidacao.Incluir && tiposAplicacoesAgrotoxico.TiposAplicacaoIntegracoes.Count > 0)
                {
                    foreach (var item in tiposAplicacoesAgrotoxico.TiposAplicacaoIntegracoes)
                    {
                        // The child is linked by object reference, not by a key value, so parent
                        // and child go out in the same save.
                        item.agrotoxico_TAB_TiposAplicacaoAgrotoxicos = objAgrotoxicos;

                        // Passing false keeps the child routine from saving, so nothing is written
                        // before the parent is added.
                        var objIntegracao = new GravarTiposAplicacaoIntegracoes(_db).Gravar(item, false);

                        _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes.Add(objIntegracao);
                    }
                }

                // The equipment list has no initialiser in the entity, so it may be null and needs
                // the extra check.
                if (tipoDeValidacao == TipoDeValidacao.Incluir && tiposAplicacoesAgrotoxico.TiposAplicacaoAgrotoxicosEquipamentos != null && tiposAplicacoesAgrotoxico.TiposAplicacaoAgrotoxicosEquipamentos.Count > 0)
                {
                    foreach (var item in tiposAplicacoesAgrotoxico.TiposAplicacaoAgrotoxicosEquipamentos)
                    {                        
                        item.TAB_TiposAplicacaoAgrotoxicos = objAgrotoxicos;

                        // As with integrations, saving is deferred to the single SaveChanges
                        // below.
                        var objEquipamentos = new GravarTiposAplicacaoAgrotoxicosEquipamentos(_db).Gravar(item, false);

                        _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos.Add(objEquipamentos);
                    }
                }

                // This one call writes the parent together with every child added above.
                _db.SaveChanges();
                return objAgrotoxicos;
            }
            catch (RegraDeNegocioException error)
            {
                // Only business errors are rewrapped, keeping the message and the original as the
                // inner exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(error.Message, error);
            }
        }
    }
}
