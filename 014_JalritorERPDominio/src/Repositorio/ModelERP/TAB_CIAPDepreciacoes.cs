/*
 * Data class for a CIAP row keyed by an AnoMes string and an optional company, holding a credit
 * code and a nullable ValorParcela.
 */
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_CIAPDepreciacoes
    {
        public TAB_CIAPDepreciacoes()
        {
        }

        /// <summary>
        /// The database generates Cod as an identity value on insert.
        /// </summary>
        [DatabaseGeneratedAttribute(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public string AnoMes { get; set; }
        public int? CodEmpresas { get; set; }
        public string CodigoCreditoApuracao { get; set; }
        public decimal? ValorParcela { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }
    }
}
