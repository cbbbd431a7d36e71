/*
 * Whether an additive term amends the conformity term or the certificate, with display
 * Descriptions.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes
{
    /// <summary>
    /// Tipos de termo aditivo
    /// </summary>
    public enum TipoTermoAditivo
    {
        [Description("Ao Termo de conformidade")]
        AoTermoConformidade = 0,
        [Description("Ao Certificado")]
        AoCertificado = 1
    }

}
