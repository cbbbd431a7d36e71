/*
 * Stores the details of one product lot as a flat entity. It holds lot and harvest text, several
 * dates, decimal percentages and weights, integer counts, and plain integer codes for product,
 * sieve, company, packaging, laboratory client and user. No navigation properties are declared, so
 * related rows can be reached only through those code values.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity.Spatial;
    
    public class TAB_ProdutosLotesDetalhes
    {
        /// <summary>
        /// Cod is the only required value; every other member may be null, so readers must handle
        /// missing dates, percentages and codes.
        /// </summary>
        [Key]
        public int Cod { get; set; }
        public Nullable<int> CodProdutos { get; set; }
        public string Lote { get; set; }
        public string Texto { get; set; }
        public Nullable<System.DateTime> Validade { get; set; }
        public Nullable<System.DateTime> Fabricacao { get; set; }
        public string Safra { get; set; }
        public string Certificado { get; set; }
        public Nullable<System.DateTime> DataCertificado { get; set; }
        public string Termo { get; set; }
        public string Amostragem { get; set; }
        public string Renasem { get; set; }
        public Nullable<int> CodProdutosPeneiras { get; set; }
        public Nullable<decimal> PercentualSementesPuras { get; set; }
        public Nullable<decimal> PercentualGerminacao { get; set; }
        public Nullable<decimal> PercentualSementesDuras { get; set; }
        public Nullable<decimal> PesoMilSementes { get; set; }
        public Nullable<decimal> Vigor { get; set; }
        public Nullable<int> OutrasEspeciesCultivadas { get; set; }
        public Nullable<int> SementesSilvestres { get; set; }
        public Nullable<int> OutrasCultivares { get; set; }
        public Nullable<int> SementesNocivasToleradas { get; set; }
        /// <summary>
        /// ValidadeTesteGerminacao is text rather than a DateTime like Validade, so its type gives
        /// no date comparison or format check.
        /// </summary>
        public string ValidadeTesteGerminacao { get; set; }
        public string BoletimAnalise { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public string Atestado { get; set; }
        public string Categoria { get; set; }
        public Nullable<int> CodEmbalagens { get; set; }
        public Nullable<int> CodClientesLaboratorio { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> SementesNocivasProibidas { get; set; }
        public Nullable<int> Aveia { get; set; }
        public Nullable<decimal> PercentualGerminacaoExtra { get; set; }
        /// <summary>
        /// PesoBruto, PesoLiquido and PesoPorEmbalagem are set independently, and the class derives
        /// none of them from the others.
        /// </summary>
        public Nullable<decimal> PesoBruto { get; set; }
        public Nullable<decimal> PesoLiquido { get; set; }
        /// <summary>
        /// DataUltimaAlteracao is a plain property; nothing here updates it when other values
        /// change.
        /// </summary>
        public Nullable<System.DateTime> DataUltimaAlteracao { get; set; }
        public Nullable<System.DateTime> DataAnalise { get; set; }
        public Nullable<decimal> PesoPorEmbalagem { get; set; }
    }
}
