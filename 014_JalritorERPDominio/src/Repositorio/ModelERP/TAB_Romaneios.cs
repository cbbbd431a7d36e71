/*
 * Holds one load record for a company, product and client: vehicle plates, harvest year, dates,
 * status, and full, empty, gross and net weights. It also keeps moisture and impurity percentages
 * with their weights, freight per tonne, storage-return values and royalty-credit write-off
 * fields. Integer Cod properties point at related records. Virtual properties expose the company,
 * product, client, operation nature, two impurity discount records and a set of images.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_Romaneios
    {
        /// <summary>
        /// Starts TAB_RomaneiosImagens as an empty HashSet so images can be added without a null
        /// check. The public setter can still replace it or set it to null.
        /// </summary>
        public TAB_Romaneios()
        {
            this.TAB_RomaneiosImagens = new HashSet<TAB_RomaneiosImagens>();
        }
    
        public int Cod { get; set; }
        /// <summary>
        /// CodEmpresas, CodProdutos and CodClientes are non-nullable ints, so every record carries
        /// a company, product and client key. The other Cod references are optional.
        /// </summary>
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public int CodClientes { get; set; }
        public Nullable<int> CodClientesInscricoes { get; set; }
        public Nullable<int> CodClientesClassificador { get; set; }
        public Nullable<int> CodClientesContraPartida { get; set; }
        public Nullable<int> CodContratosGraosCPRContraPartida { get; set; }
        public Nullable<int> CodNaturezaOperacao { get; set; }
        public int Numero { get; set; }
        public Nullable<int> CodNotas { get; set; }
        public string Tipo { get; set; }
        public int Safra { get; set; }
        public Nullable<System.DateTime> DataCriacao { get; set; }
        /// <summary>
        /// DataEmissao is required, while the creation date and the closing date and time may be
        /// left empty.
        /// </summary>
        public System.DateTime DataEmissao { get; set; }
        public Nullable<System.DateTime> DataHoraFechamento { get; set; }
        public string Placa { get; set; }
        public string Placa2 { get; set; }
        public string Placa3 { get; set; }
        public string Placa4 { get; set; }
        public string NFP { get; set; }
        /// <summary>
        /// Percentages are decimals while the matching weights are whole ints, and nothing in this
        /// class derives one from the other.
        /// </summary>
        public Nullable<decimal> PercentualUmidade { get; set; }
        public Nullable<int> PesoUmidade { get; set; }
        public Nullable<decimal> PercentualImpureza { get; set; }
        public Nullable<int> PesoImpureza { get; set; }
        public Nullable<int> PesoVazio { get; set; }
        public Nullable<int> PesoCheio { get; set; }
        public Nullable<int> PesoBruto { get; set; }
        public Nullable<int> PesoLiquido { get; set; }
        public Nullable<decimal> Umidade { get; set; }
        public Nullable<byte> Status { get; set; }
        public Nullable<int> CodCulturasTiposUmidade { get; set; }
        public Nullable<int> CodCulturasTiposGrao { get; set; }
        public string RecebimentoExpedicao { get; set; }
        public Nullable<decimal> ValorFreteTonelada { get; set; }
        /// <summary>
        /// Nullable wraps the TipoVeiculo value type, so a load may have no vehicle type.
        /// </summary>
        public Nullable<TipoVeiculo> TipoVeiculo { get; set; }
        public Nullable<bool> RegistrarBaixaCreditosRoyaltiesRalsarex { get; set; }
        public string MensagemBaixaCreditosRoyaltiesRalsarex { get; set; }
        public string IDBaixaCreditosRoyaltiesRalsarex { get; set; }
        public Nullable<int> QuantidadeBaixaCreditosRoyaltiesRalsarex { get; set; }
        public Nullable<byte> StatusBaixaCreditosRoyaltiesRalsarex { get; set; }
        public Nullable<System.DateTime> DataBaixaCreditosRoyaltiesRalsarex { get; set; }
        public Nullable<decimal> PesoImpurezaGramas { get; set; }
        public Nullable<int> CodDescontoImpurezaImpurezas { get; set; }
        public Nullable<decimal> PesoArdidoGramas { get; set; }
        public Nullable<int> CodDescontoImpurezaArdido { get; set; }
        public Nullable<decimal> TaxaArmazenagemDevolucaoVariavel { get; set; }
        public Nullable<int> PesoArmazenagemDevolucaoVariavel { get; set; }
    
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
    
        public virtual TAB_Clientes TAB_Clientes { get; set; }
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
        /// <summary>
        /// Two references share the TAB_DescontosImpurezas type, and the suffix 1 only tells them
        /// apart beside the two discount keys.
        /// </summary>
        public virtual TAB_DescontosImpurezas TAB_DescontosImpurezas { get; set; }
        public virtual TAB_DescontosImpurezas TAB_DescontosImpurezas1 { get; set; }
        public virtual ICollection<TAB_RomaneiosImagens> TAB_RomaneiosImagens { get; set; }
    }
}
