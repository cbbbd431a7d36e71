/*
 * Carries one map-summary rate row between the query and save classes.
 */
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MapaResumo.Aliquotas.Entidades
{
    public class MV_MapaResumoAliquota
    {
        /// <summary>
        /// Editar makes GravarAliquota update the row found by Cod instead of inserting a new one,
        /// and it is left out of JSON.
        /// </summary>
        [JsonIgnore]
        public bool Editar { get; set; }
        public int Cod { get; set; }
        public int CodMapaResumo { get; set; }
        public int PosicaoAliquotaECF { get; set; }
        public decimal? AliquotaPercentual { get; set; }
        public decimal? ValorVendido { get; set; }
        public bool AliquotaICMS { get; set; }
    }
}
