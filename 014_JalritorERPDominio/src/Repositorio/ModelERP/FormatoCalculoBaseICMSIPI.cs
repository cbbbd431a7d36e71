using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador do formato de cálculo das bases de cálculo do ICMS e do IPI.
    /// </summary>
    public enum FormatoCalculoBaseICMSIPI
    {

        /// <summary>
        /// Padrão de cálculo feito pelo sistema.
        /// </summary>
        [Description("Padrão")]
        Padrao = 1,

        /// <summary>
        /// Cálculo conforme IN n° 97/2021 da SEFAZ-RS:
        ///     "A base de cálculo do IPI integra a base de cálculo do ICMS; e a base de cálculo do ICMS, ao seu turno, integra a base de cálculo do IPI.".
        /// </summary>
        [Description("Instrução Normativa n° 97/2021 - RS")]
        InstrucaoNormativa97_2021_RS = 2
    }
}
