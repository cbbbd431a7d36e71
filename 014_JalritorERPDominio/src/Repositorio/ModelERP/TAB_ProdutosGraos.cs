/*
 * Holds one row of grain settings for a product as a plain entity with no logic of its own. It
 * combines a required product code with optional classification codes. It has a block of
 * byte-valued fields and eleven numbered optional discounts, each with a separate text name.
 * Decimal rates for daily technical loss and storage follow, along with virtual references to
 * product, species, culture and currency rows. Any calculation, validation or pairing of these
 * values happens in code that reads the class.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    public class TAB_ProdutosGraos
    {
        /// <summary>
        /// Cod is the primary key through the Key attribute and is 0 in a new instance until a
        /// value is assigned.
        /// </summary>
        [Key]
        public int Cod { get; set; }
        /// <summary>
        /// Unlike the other codes, this is a plain int, so every instance carries a value, which is
        /// 0 when never set.
        /// </summary>
        public int CodProdutos { get; set; }
        public Nullable<int> CodEspeciesSementes { get; set; }
        public Nullable<int> CodCulturas { get; set; }
        /// <summary>
        /// These byte fields hold only whole numbers from 0 to 255, so a value such as 12.5 cannot
        /// be kept here; fractional rates are held in the decimal fields further down.
        /// </summary>
        public Nullable<byte> Umidade { get; set; }
        public Nullable<byte> Impureza { get; set; }
        public Nullable<byte> Danificado { get; set; }
        public Nullable<byte> Quebrado { get; set; }
        public Nullable<byte> Esverdeado { get; set; }
        public Nullable<byte> Ardido { get; set; }
        public Nullable<byte> Descolorido { get; set; }
        public Nullable<byte> Chocho { get; set; }
        public Nullable<byte> Pipoquinha { get; set; }
        public Nullable<byte> Secagem { get; set; }
        public Nullable<byte> Limpeza { get; set; }
        public Nullable<byte> QuebraTecnica { get; set; }
        public Nullable<byte> Frete { get; set; }
        public Nullable<byte> TaxaArmazenagem { get; set; }
        /// <summary>
        /// Nothing in the class links DescontoOpcional1 to NomeDescontoOpcional1; they pair only by
        /// their matching number, so adding a twelfth slot means adding both a value property and a
        /// name property.
        /// </summary>
        public Nullable<byte> DescontoOpcional1 { get; set; }
        public Nullable<byte> DescontoOpcional2 { get; set; }
        public Nullable<byte> DescontoOpcional3 { get; set; }
        public Nullable<byte> DescontoOpcional4 { get; set; }
        public Nullable<byte> DescontoOpcional5 { get; set; }
        public Nullable<byte> DescontoOpcional6 { get; set; }
        public Nullable<byte> DescontoOpcional7 { get; set; }
        public Nullable<byte> DescontoOpcional8 { get; set; }
        public Nullable<byte> DescontoOpcional9 { get; set; }
        public Nullable<byte> DescontoOpcional10 { get; set; }
        public Nullable<byte> DescontoOpcional11 { get; set; }
        public string NomeDescontoOpcional1 { get; set; }
        public string NomeDescontoOpcional2 { get; set; }
        public string NomeDescontoOpcional3 { get; set; }
        public string NomeDescontoOpcional4 { get; set; }
        public string NomeDescontoOpcional5 { get; set; }
        public string NomeDescontoOpcional6 { get; set; }
        public string NomeDescontoOpcional7 { get; set; }
        public string NomeDescontoOpcional8 { get; set; }
        public string NomeDescontoOpcional9 { get; set; }
        public string NomeDescontoOpcional10 { get; set; }
        public string NomeDescontoOpcional11 { get; set; }
        public string Cultivar { get; set; }
        public Nullable<decimal> PercentualTaxaQuebraTecnicaDiariaPeso { get; set; }
        public Nullable<decimal> ValorTaxaArmazenagemDiariaSC { get; set; }
        public Nullable<decimal> TaxaArmazenagemDevolucao { get; set; }
        public Nullable<bool> TaxaArmazenagemDevolucaoVariavel { get; set; }
        public Nullable<decimal> ValorTaxaArmazenagemDevolucaoVariavel { get; set; }
        public Nullable<int> CodMoedas { get; set; }
        /// <summary>
        /// No navigation property below is named for CodCulturasTiposGrao; only the code value is
        /// held.
        /// </summary>
        public Nullable<int> CodCulturasTiposGrao { get; set; }
        /// <summary>
        /// Entity Framework can override virtual navigation properties in proxies that load the
        /// related row on first access when lazy loading is enabled. Otherwise they stay null
        /// unless the query includes them.
        /// </summary>
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_EspeciesSementes TAB_EspeciesSementes { get; set; }
        public virtual TAB_Culturas TAB_Culturas { get; set; }
        public virtual TAB_Moedas TAB_Moedas { get; set; }
    }
}
