/*
 * Carries a digital certificate's bytes and the record they belong to.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ResponsavelTecnico.Entidades
{
    public class MV_CertificadoDigital
    {
        public int CodResponsavelTecnico { get; set; }
        public byte[] CertificadoDigital { get; set; }
    }
}
