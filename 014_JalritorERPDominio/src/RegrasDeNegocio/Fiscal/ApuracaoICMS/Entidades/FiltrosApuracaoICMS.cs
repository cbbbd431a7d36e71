namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades
{
    /// <summary>
    /// Search filter keyed on one company and one year-month period.
    /// </summary>
    public class FiltrosApuracaoICMS
    {
        /// <summary>
        /// Empresas --> CIM
        /// </summary>
        public int CodEmpresas { get; set; }

        /// <summary>
        /// Ano e mês  --> 201712 (dezembro de 2017 por exemplo)
        /// </summary>
        public int AnoMes { get; set; }

    }
}
