/*
 * Creates a new link between a PIS/COFINS rule and a natureza de operação from the view model. The
 * link is validated for insertion and then added to the context. Saving is optional, so a caller
 * can add a rule and its links on the same context and commit them together.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NaturezaOperacao
{
    public class GravarRegrasPisCofinsNaturezaOperacao
    {
        private DataBaseEntities _db;


        /// <summary>
        /// A null argument makes this instance create and keep its own context.
        /// </summary>
        public GravarRegrasPisCofinsNaturezaOperacao(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Gravar os dados da relação entre as regras e Natureza operação
        /// </summary>
        /// <param name="mvRegrasPisCofinsNaturezaOperacao"></param>
        /// <param name="persisteEntidade"></param>
        /// <returns></returns>
        public TAB_RegrasPisCofinsNaturezaOperacao Gravar(Entidades.MV_NaturezasOperacaoRegrasPisCofins mvRegrasPisCofinsNaturezaOperacao, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasPisCofinsNaturezaOperacao regrasPisCofinsNaturezaOperacao = new TAB_RegrasPisCofinsNaturezaOperacao();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Inserir;
                
                // When the view model carries the rule entity itself, it is linked through the
                // navigation property, so the link can be made even before the rule has a key.
                // Otherwise the numeric rule key is copied.
                if (mvRegrasPisCofinsNaturezaOperacao.TAB_RegrasPisCofins != null)
                    regrasPisCofinsNaturezaOperacao.TAB_RegrasPisCofins = mvRegrasPisCofinsNaturezaOperacao.TAB_RegrasPisCofins;
                else
                    regrasPisCofinsNaturezaOperacao.CodRegrasPisCofins = mvRegrasPisCofinsNaturezaOperacao.CodRegrasPisCofins;

                regrasPisCofinsNaturezaOperacao.CodNaturezaOperacao = mvRegrasPisCofinsNaturezaOperacao.CodNaturezaOperacao;
                
                // Validation runs before Add, so a link that fails is never added to the context.
                regrasPisCofinsNaturezaOperacao.Validar(tipoDeValidacao, _db);

                _db.TAB_RegrasPisCofinsNaturezaOperacao.Add(regrasPisCofinsNaturezaOperacao);

                // Without saving, the new entity stays pending on _db for a later SaveChanges.
                if (persisteEntidade)
                    _db.SaveChanges();

                return regrasPisCofinsNaturezaOperacao;
            }
            catch (RegraDeNegocioException ex)
            {
                // The business exception is rethrown as a new one with the same message, and the
                // original becomes the inner exception. Other exception types pass through
                // unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        
    }
}
