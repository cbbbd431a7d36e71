using Jalritor.NF_e;

namespace Jalritor.NF_e.Entidade
{
    /// <summary>
    /// Classe com a descrição das informações de veículos novos entregues através do Documento Fiscal Eletrônico.
    /// </summary>
    public class NFeDetalhamentoVeiculosNovos
    {
        /// <summary>
        /// (tag: chassi -> string(17)
        /// </summary>
        public string Chassi { get; set; }
        
        /// <summary>
        /// (tag: CodigoCor -> int
        /// </summary>
        public int? CodigoCor { get; set; }
        
        /// <summary>
        /// (tag: DescricaoCor -> string(40))
        /// </summary>
        public string DescricaoCor { get; set; }
        
        /// <summary>
        /// (tag: potencia -> string(4))
        /// </summary>
        public string Potencia { get; set; }
        
        /// <summary>
        /// (tag: cilindradas -> int)
        /// </summary>
        public int Cilindradas { get; set; }
        
        /// <summary>
        /// (tag: NumeroSerie -> string(9))
        /// </summary>
        public string NumeroSerie { get; set; }
        
        /// <summary>
        /// (tag: TipoCombustivel -> int(4))
        /// </summary>
        public int TipoCombustivel { get; set; }
        
        /// <summary>
        /// (tag: NumeroMotor -> string(21))
        /// </summary>
        public string NumeroMotor { get; set; }
        
        /// <summary>
        /// (tag: CapacidadeMaximaTracao -> decimal(4,4))
        /// </summary>
        public decimal CapacidadeMaximaTracao { get; set; }
        
        /// <summary>
        /// (tag: DistanciaEntreEixos -> int(4))
        /// </summary>
        public int DistanciaEntreEixos { get; set; }
        
        /// <summary>
        /// (tag: AnoModelo -> int(4))
        /// </summary>
        public int AnoModelo { get; set; }
        
        /// <summary>
        /// (tag: AnoFabricacao -> int(4))
        /// </summary>
        public int AnoFabricacao { get; set; }
        
        /// <summary>
        /// (tag: TipoPintura -> string(30))
        /// </summary>
        public string TipoPintura { get; set; }
        
        /// <summary>
        /// (tag: TipoVeiculo -> int(2))
        /// </summary>
        public int TipoVeiculo { get; set; }
        
        /// <summary>
        /// (tag: EspecieVeiculo -> int(2))
        /// </summary>
        public int EspecieVeiculo { get; set; }
        
        /// <summary>
        /// (tag: CondicaoVIN -> string(1))
        /// </summary>
        public string CondicaoVIN { get; set; }
        
        /// <summary>
        /// (tag: CondicaoVeiculo -> int(1))
        /// </summary>
        public int CondicaoVeiculo { get; set; }
        
        /// <summary>
        /// (tag: CodigoMarcaModelo -> string(6))
        /// </summary>
        public string CodigoMarcaModelo { get; set; }
        
        /// <summary>
        /// (tag: CodigoCorDenatran -> int(2))
        /// </summary>
        public int CodigoCorDenatran { get; set; }
        
        /// <summary>
        /// (tag: CapacidadeMaximaLotacao -> int(3))
        /// </summary>
        public int CapacidadeMaximaLotacao { get; set; }
        
        /// <summary>
        /// (tag: Restricao -> int(1))
        /// </summary>
        public int Restricao { get; set; }
        
        /// <summary>
        /// (tag: PesoBruto -> decimal(7,7))
        /// </summary>
        public decimal PesoBruto { get; set; }
        
        /// <summary>
        /// (tag: PesoLiquido -> decimal(7,7))
        /// </summary>
        public decimal PesoLiquido { get; set; }
    }
}
