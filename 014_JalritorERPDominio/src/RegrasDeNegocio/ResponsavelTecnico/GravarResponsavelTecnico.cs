/*
 * Loads or clears the digital certificate on an existing agrotoxico_TAB_ART row found by
 * CodResponsavelTecnico and saves at once. An unknown code throws RegraDeNegocioException before
 * anything changes.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ResponsavelTecnico.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ResponsavelTecnico
{
    public class GravarResponsavelTecnico
    {
        private Repositorio.DataBaseEntities _db;

        public GravarResponsavelTecnico(Repositorio.DataBaseEntities db = null)
        {
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }

        public Repositorio.ModelAgrotoxico.agrotoxico_TAB_ART GravarCertificadoDigital(MV_CertificadoDigital mvCertificadoDigital, bool excluirCertificado)
        {
            try
            {
                var tabResponsavelTecnico = _db.agrotoxico_TAB_ART.Find(mvCertificadoDigital.CodResponsavelTecnico);
                if (tabResponsavelTecnico == null)
                    throw new RegraDeNegocioException("Responsável Técnico não encontrado para carregar o certificado.");

                // When only uploading, the stored password and auto-sign flag are left as they
                // are.
                tabResponsavelTecnico.CertificadoDigital = mvCertificadoDigital.CertificadoDigital;

                // Clearing overrides the bytes just copied, empties the password and turns off
                // automatic signing on issue, so the flag is never left on without a certificate.
                if (excluirCertificado)
                {
                    tabResponsavelTecnico.CertificadoDigital = null;
                    tabResponsavelTecnico.SenhaCertificadoDigital = string.Empty;
                    tabResponsavelTecnico.AssinarDigitalmenteQuandoEmiteReceita = false;
                }

                _db.Entry(tabResponsavelTecnico).State = System.Data.Entity.EntityState.Modified;
                _db.SaveChanges();

                return tabResponsavelTecnico;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
