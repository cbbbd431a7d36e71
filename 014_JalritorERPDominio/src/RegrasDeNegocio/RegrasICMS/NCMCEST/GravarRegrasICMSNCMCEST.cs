/*
 * Adds one NCM/CEST link to an ICMS rule from an MV_NCMCESTRegrasICMS, validating it before it
 * enters the context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST
{
    public class GravarRegrasICMSNCMCEST
    {
        private DataBaseEntities _db;

        public GravarRegrasICMSNCMCEST(DataBaseEntities db = null)
        {
            _db = db == null ? new DataBaseEntities() : db;
        }

        /// <summary>
        /// persisteEntidade has no default, so every caller chooses whether this call saves.
        /// </summary>
        public TAB_RegrasICMSNCM Gravar(MV_NCMCESTRegrasICMS mvRegrasICMSNCM, bool persisteEntidade)
        {
            try
            {
                var registro = new TAB_RegrasICMSNCM();

                var tipoDeValidacao = TipoDeValidacao.INCLUIR;

                // The rule entity takes precedence over the code when set, so a link can be
                // attached to a rule object rather than only its key.
                if (mvRegrasICMSNCM.TAB_RegrasICMS != null)
                    registro.TAB_RegrasICMS = mvRegrasICMSNCM.TAB_RegrasICMS;
                else
                    registro.CodRegrasICMS = mvRegrasICMSNCM.CodRegrasICMS;
                registro.NCM = mvRegrasICMSNCM.NCM;
                // CEST is copied as the model holds it; HTML substitution happens only if the
                // model came from MapearMV.
                registro.CEST = mvRegrasICMSNCM.CEST;


                registro.Validar(tipoDeValidacao, _db);

                _db.TAB_RegrasICMSNCM.Add(registro);
                if (persisteEntidade)
                    _db.SaveChanges();

                return registro;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business errors are rethrown with the same message and the original as inner
                // exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
