/*
 * Describes a seed lot for traceability: weight, lab results such as germination, vigor, purity,
 * thousand-seed weight and sieve, and quantity type. ListaCampos lists the production fields the
 * lot came from, and each field in turn lists its images.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    internal class RastreabilidadeLoteSemente 
    {
        public string Lote { get; set; }

        public decimal PesoLiquido { get; set; }

        public string LaboratorioAnalise { get; set; }

        /// <summary>
        /// Nullable, unlike the other values of this class.
        /// </summary>
        public System.DateTime? ValidadeGerminacao { get; set; }

        public decimal Germinacao { get; set; }

        public decimal GerminacaoExtra { get; set; }

        public decimal Vigor { get; set; }

        public decimal Pureza { get; set; }

        public decimal PesoMilSementes { get; set; }

        public string Peneira { get; set; }

        public int CodProducoesSementesItens { get; set; }

        public List<RastreabilidadeCamposProducao> ListaCampos { get; set; }

        public ERP.Dominio.RegrasDeNegocio.Sementes.ProducoesSementes.TipoQuantidadeSementes Tipo { get; set; }
    }
}
