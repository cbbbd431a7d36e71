/*
 * Creates a link between an ICMS rule and a nature of operation from a view model. Inclusion
 * validation runs before the new row is added to the context, and the row is saved only when
 * persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao
{
    public class GravarRegrasICMSNaturezaOperacao
    {
        DataBaseEntities _db;

        public GravarRegrasICMSNaturezaOperacao(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_RegrasICMSNaturezaOperacao Gravar(MV_NaturezasOperacaoRegrasICMS mvRegrasICMSNaturezaOperacao, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasICMSNaturezaOperacao regraICMSNaturezaOperacao = new TAB_RegrasICMSNaturezaOperacao();

                TipoDeValidacao validacao = TipoDeValidacao.INCLUIR;
                    
                // The rule object takes precedence over CodRegrasICMS. A parent rule added to the
                // same context but not yet saved can therefore be linked, and both are inserted
                // together.
                if (mvRegrasICMSNaturezaOperacao.TAB_RegrasICMS != null)
                    regraICMSNaturezaOperacao.TAB_RegrasICMS = mvRegrasICMSNaturezaOperacao.TAB_RegrasICMS;
                else
                    regraICMSNaturezaOperacao.CodRegrasICMS = mvRegrasICMSNaturezaOperacao.CodRegrasICMS;

                regraICMSNaturezaOperacao.CodNaturezaOperacao = mvRegrasICMSNaturezaOperacao.CodNaturezaOperacao;

                // Validation runs before Add, so a rejected link never reaches the context and
                // cannot be saved by a later SaveChanges.
                regraICMSNaturezaOperacao.Validar(validacao, _db);

                _db.TAB_RegrasICMSNaturezaOperacao.Add(regraICMSNaturezaOperacao);

                if (persisteEntidade)
                    _db.SaveChanges();

                return regraICMSNaturezaOperacao;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
