/*
 * Describes one line item of an NF-e/NFC-e: product identity, quantities and prices, followed by
 * flat property groups for ICMS (with ST, FCP, deferral and interstate destination shares), IPI,
 * import tax, PIS, COFINS and ISSQN. Instances live in NFe.ListaItens and serialize as its NFeItem
 * elements. Apart from creating its child lists, the class has no logic, and every amount is
 * stored as assigned rather than computed from rates and bases. Exports, imports, traceability,
 * medicines and fuels are collections, while new-vehicle details are a single object.
 */
using Jalritor.Util;
using System.Xml.Serialization;

namespace Jalritor.NF_e.Entidade {
    public class NFeItem : IEntidade {
        /// <summary>
        /// Backing fields of the three virtual collection properties below. The constructor fills
        /// them through those properties, so overridden setters would run during construction.
        /// </summary>
        private System.Collections.ObjectModel.Collection<NFeRastreabilidade> _rastreabilidade;
        private System.Collections.ObjectModel.Collection<NFeMedicamento> _medicamentos;
        private System.Collections.ObjectModel.Collection<NFeCombustivel> _combustiveis;

        /// <summary>
        /// Starts every list and collection empty, so entries can be added straight away.
        /// DetalhesVeiculosNovos is left null, so readers must check it before use.
        /// </summary>
        public NFeItem() {
            ListaDadosExportacao = new System.Collections.Generic.List<NFeItemExportacao>();
            ListaDadosImportacao = new System.Collections.Generic.List<NFeItemImportacao>();
            Rastreabilidade = new System.Collections.ObjectModel.Collection<NFeRastreabilidade>();
            Medicamentos = new System.Collections.ObjectModel.Collection<NFeMedicamento>();
            Combustiveis = new System.Collections.ObjectModel.Collection<NFeCombustivel>();
        }

        /// <summary>
        /// Id and Id_NFE are ints, while NFe.Id is a string. ChaveAcesso and NumeroSeqNF repeat
        /// note-level data on each item, and this class does not copy them from the parent.
        /// </summary>
        public int Id { get; set; }
        public int Id_NFE { get; set; }
        public int Empresa { get; set; }
        public string ChaveAcesso { get; set; }
        public int NumeroSeqNF { get; set; }
        public int NumeroSequencialItem { get; set; }

        #region Tags Produtos
        public string Prod_Codigo { get; set; }
        /// <summary>
        /// Barcode fields are strings, so leading zeros survive. Prod_ProdutoSemGTIN is a separate
        /// flag and does not clear them.
        /// </summary>
        public string Prod_CodigoEAN { get; set; }
        public string Prod_cBarra { get; set; }
        public string Prod_Descricao { get; set; }
        public bool MostrarItemNegrito { get; set; }
        public string Prod_InfoAdicionais { get; set; }
        public string Prod_InfoAdicionaisDanfe { get; set; }
        public string Prod_NCM { get; set; }
        public string Prod_IndicadorEscala { get; set; }
        public string Prod_CNPJFabricante { get; set; }
        public string Prod_CodigoBeneficioFiscal { get; set; }
        public string Prod_CodigoExTIPI { get; set; }
        public string Prod_CEST { get; set; }
        /// <summary>
        /// An int here, while NFe.RetTrans_CFOP is a string.
        /// </summary>
        public int Prod_CFOP { get; set; }
        public string Prod_UnidadeComercial { get; set; }
        /// <summary>
        /// Commercial and taxable quantities and prices are separate pairs. Prod_ValorTotalProdutos
        /// is stored, not computed: 3 units at 2.50 yield 7.50 only if the caller sets it.
        /// </summary>
        public decimal Prod_QuantidadeComercial { get; set; }
        public decimal Prod_ValorUnitario { get; set; }
        public decimal Prod_ValorTotalProdutos { get; set; }
        public string Prod_CodEANTrib { get; set; }
        public string Prod_cBarraTrib { get; set; }
        public string Prod_UnidadeTributavel { get; set; }
        public decimal Prod_QuantidadeTributavel { get; set; }
        public decimal Prod_ValorUnitarioTrib { get; set; }
        public decimal Prod_ValorTotalFrete { get; set; }
        public decimal Prod_ValorTotalSeguro { get; set; }
        public decimal Prod_ValorTotalDesconto { get; set; }
        public decimal Prod_ValorOutro { get; set; }
        public int Prod_IndicadorTotal { get; set; }
        public string Prod_NumeroPedidoCompra { get; set; }
        public string Prod_ItemPedidoCompra { get; set; }
        public bool Prod_ProdutoSemGTIN { get; set; }
        /// <summary>
        /// Only the item names are set, so the wrappers serialize as ListaDadosExportacao and
        /// ListaDadosImportacao.
        /// </summary>
        [XmlArrayItem("NFeItemExportacao", typeof(NFeItemExportacao))]
        public System.Collections.Generic.List<NFeItemExportacao> ListaDadosExportacao { get; set; }
        [XmlArrayItem("NFeItemImportacao", typeof(NFeItemImportacao))]
        public System.Collections.Generic.List<NFeItemImportacao> ListaDadosImportacao { get; set; }
        public decimal Prod_QuantidadeProdutosEmbalagem { get; set; }
        public string Prod_UnidadeVendaEmbalagem { get; set; }
        /// <summary>
        /// A separate amount from Prod_ValorTotalDesconto; neither is derived from the other.
        /// </summary>
        public decimal Prod_ValorTotalDescontoDANFE { get; set; }
        public decimal Prod_ValorTotalTributos { get; set; }
        #endregion
        #region Tags ICMS
        /// <summary>
        /// Origin and CST are ints, so a code written 00 is held as 0 and 10 as 10; zero padding is
        /// not kept here.
        /// </summary>
        public int Prod_IcmsOrig { get; set; }
        public int Prod_IcmsCst { get; set; }
        public int Prod_IcmsModBaseCalculo { get; set; }
        public int Prod_IcmsMotDes { get; set; }
        public decimal Prod_IcmsValorDes { get; set; }
        public decimal Prod_IcmsPercReducaoBC { get; set; }
        public decimal Prod_IcmsValorBC { get; set; }
        public decimal Prod_IcmsAliquota { get; set; }
        public decimal Prod_IcmsValor { get; set; }

        /// <summary>
        /// The operation value, deferral percentage and deferred amount are stored independently;
        /// the deferred amount is not derived from the other two here.
        /// </summary>
        public decimal Prod_IcmsValorOperacao { get; set; }
        public decimal Prod_IcmsPercDif { get; set; }
        public decimal Prod_IcmsDif { get; set; }

        /// <summary>
        /// Each FCP group (plain, ST and retained ST below) keeps its own percentage, value and
        /// base, and none of them is derived here.
        /// </summary>
        public decimal Prod_IcmsPercentualFCP { get; set; }
        public decimal Prod_IcmsValorFCP { get; set; }
        public decimal Prod_IcmsValorBaseFCP { get; set; }

        public int Prod_IcmsModBCST { get; set; }
        public decimal Prod_IcmsPercMargValAdST { get; set; }
        public decimal Prod_IcmsPercRedBCST { get; set; }
        public decimal Prod_IcmsValorBCST { get; set; }
        public decimal Prod_IcmsPercAliquotaST { get; set; }
        public decimal Prod_IcmsValorST { get; set; }

        public decimal Prod_IcmsPercAliquotaRetST { get; set; }
        public decimal Prod_IcmsValorRet { get; set; }
        public decimal Prod_IcmsValorRetST { get; set; }
        public decimal Prod_IcmsValorBCRetST { get; set; }
        public decimal Prod_IcmsPercReducaoValorBaseEfetivo { get; set; }
        public decimal Prod_IcmsPercAliquotaEfetivo { get; set; }
        public decimal Prod_IcmsValorEfetivo { get; set; }
        public decimal Prod_IcmsValorBaseEfetivo { get; set; }

        /// <summary>
        /// Stored alongside Prod_IcmsCst; both can hold values at once.
        /// </summary>
        public int Prod_IcmsCodSitOpeSN { get; set; }
        public decimal Prod_IcmsPercentualFCPST { get; set; }
        public decimal Prod_IcmsValorFCPST { get; set; }
        public decimal Prod_IcmsValorBaseFCPST { get; set; }
        public decimal Prod_IcmsPercentualFCPRetST { get; set; }
        public decimal Prod_IcmsValorFCPRetST { get; set; }
        public decimal Prod_IcmsValorBaseFCPRetST { get; set; }
        public bool Prod_RepasseIcmsST { get; set; }
        public decimal Prod_IcmsAliqCredSN { get; set; }
        public decimal Prod_IcmsValorCredSN { get; set; }
        /// <summary>
        /// The presumed-credit percentage and value are independent, so changing one leaves the
        /// other as it was.
        /// </summary>
        public decimal Prod_PercentualCreditoPresumido { get; set; }
        public decimal Prod_ValorCreditoPresumido { get; set; }
        public string Prod_CodigoCreditoPresumido { get; set; }
        public string Prod_CodigoBeneficioFiscalReducaoBaseCalculo { get; set; }

        //ICMS Interestadual
        public decimal Prod_IcmsValorBC_UFDestino { get; set; }
        /// <summary>
        /// Per-item interstate amounts matching the IcmsUFDestino_/IcmsUfDestino_ totals on NFe;
        /// neither class sums them into those totals.
        /// </summary>
        public decimal Prod_IcmsValorBCFCP_UFDestino { get; set; }
        public decimal Prod_IcmsPercFCP_UFDestino { get; set; }
        public decimal Prod_IcmsAliquotaInterna_UFDestino { get; set; }
        public decimal Prod_IcmsAliquotaInterestadual_UFDestino { get; set; }
        public decimal Prod_IcmsPercProvisorio_UFDestino { get; set; }
        public decimal Prod_IcmsValorFCP_UFDestino { get; set; }
        public decimal Prod_IcmsValor_UFDestino { get; set; }
        public decimal Prod_IcmsValor_UFRementete { get; set; }
        #endregion
        #region Tags IPI
        /// <summary>
        /// IPI classification and seal codes are strings, while Prod_IpiCST is an int and loses any
        /// leading zero.
        /// </summary>
        public string Prod_IpiClasseEnquad { get; set; }
        public string Prod_IpiCNPJProdutor { get; set; }
        public string Prod_IpiCodSelo { get; set; }
        public string Prod_IpiQuatSelo { get; set; }
        public string Prod_IpiCodEnquadra { get; set; }
        public int Prod_IpiCST { get; set; }
        public decimal Prod_IpiValorBC { get; set; }
        public decimal Prod_IpiQuantUnid { get; set; }
        public decimal Prod_IpiValorUnid { get; set; }
        public decimal Prod_IpiAliquota { get; set; }
        public decimal Prod_IpiValor { get; set; }
        public decimal Prod_IpiValorDevolucao { get; set; }
        public decimal Prod_PercentualDevolucao { get; set; }
        #endregion
        #region Tags II
        /// <summary>
        /// The import-tax amounts are plain values with no link to ListaDadosImportacao.
        /// </summary>
        public decimal Prod_IiValorBC { get; set; }
        public decimal Prod_IiValorDespAdu { get; set; }
        public decimal Prod_IiValor { get; set; }
        public decimal Prod_IiValorOperFinanc { get; set; }
        #endregion
        #region Tags PIS
        /// <summary>
        /// Each PIS variant (Aliq, Q, Out, ST) has its own base and rate fields. All of them exist
        /// on every item, so unused ones stay 0, and nothing here ties them to the CST.
        /// </summary>
        public int Prod_PisCst { get; set; }
        /// <summary>
        /// One value field shared by the Aliq, Q and Out groups; only the ST group has its own.
        /// </summary>
        public decimal Prod_Pis_Valor { get; set; }

        public decimal Prod_PisAliq_ValorBC { get; set; } //Valor Base
        public decimal Prod_PisAliq_PercAliquota { get; set; } //Percentual Aliquota

        /// <summary>
        /// Quantity-based pair. The tax would be quantity times amount per unit (10 units at 0.05
        /// give 0.50), but Prod_Pis_Valor is not computed from it here.
        /// </summary>
        public decimal Prod_PisQ_QuantBCProd { get; set; } //Quantidade Vendida
        public decimal Prod_PisQ_ValorAliquota { get; set; } //Valor Por Aliquota

        public decimal Prod_PisOut_PercAliquota { get; set; } //Percentual Aliquota
        public decimal Prod_PisOut_ValorBC { get; set; } //Valor Base

        public decimal Prod_PisST_ValorBC { get; set; }
        public decimal Prod_PisST_PercAliquota { get; set; }
        public decimal Prod_PisST_QtdBCProd { get; set; }
        public decimal Prod_PisST_ValorAliquota { get; set; }
        public decimal Prod_PisST_Valor { get; set; }
        #endregion
        #region Tags COFINS
        /// <summary>
        /// COFINS mirrors PIS, but some names differ: Prod_CofinsQ_ValorAliProd against
        /// Prod_PisQ_ValorAliquota, and Prod_CofinsOut_PercAliq against Prod_PisOut_PercAliquota.
        /// </summary>
        public int Prod_CofinsCst { get; set; }
        public decimal Prod_Cofins_Valor { get; set; }

        public decimal Prod_CofinsAliq_ValorBC { get; set; } //Valor Base
        public decimal Prod_CofinsAliq_PercAliquota { get; set; } //Percentual Aliquota

        public decimal Prod_CofinsQ_ValorAliProd { get; set; } //Valor Por Aliquota
        public decimal Prod_CofinsQ_QuantBCProd { get; set; } //Quantidade Vendida

        public decimal Prod_CofinsOut_ValorBC { get; set; } //Valor Base
        public decimal Prod_CofinsOut_PercAliq { get; set; } //Percentual Aliquota

        public decimal Prod_CofinsST_ValorBC { get; set; } //Valor Base
        public decimal Prod_CofinsST_PercAliquota { get; set; } //Percentual Aliquota
        public decimal Prod_CofinsST_ValorAliquota { get; set; }
        public decimal Prod_CofinsST_Valor { get; set; }
        public decimal Prod_CofinsST_QtdBCProd { get; set; }
        #endregion
        #region Tags ISSQN
        /// <summary>
        /// The ISSQN amounts are independent of the ICMS fields. Prod_Servico is a bool, while the
        /// two indicator fields are strings.
        /// </summary>
        public decimal Prod_Issqn_ValorAliquota { get; set; }
        public decimal Prod_Issqn_ValorBC { get; set; }
        public decimal Prod_Issqn_Valor { get; set; }
        public decimal Prod_Issqn_ValorRetencao { get; set; }
        public int Prod_Issqn_CodMunGerador { get; set; }
        public string Prod_Issqn_CodListServ { get; set; }
        public bool Prod_Servico { get; set; }
        public string Prod_Issqn_IndISS { get; set; }
        public string Prod_Issqn_IndIncentivo { get; set; }
        #endregion

        public string Prod_NumeroFCI { get; set; }

        /// <summary>
        /// Serialized as a Rastreabilidade element wrapping NFeRastreabilidade elements; the setter
        /// accepts null and then replaces the empty collection.
        /// </summary>
        [XmlArray("Rastreabilidade")]
        [XmlArrayItem("NFeRastreabilidade", typeof(NFeRastreabilidade))]
        public virtual System.Collections.ObjectModel.Collection<NFeRastreabilidade> Rastreabilidade {
            get { return _rastreabilidade; }
            set { _rastreabilidade = value; }
        }

        /// <summary>
        /// Serialized as a Medicamentos element wrapping NFeMedicamento elements; same setter
        /// behaviour as Rastreabilidade.
        /// </summary>
        [XmlArray("Medicamentos")]
        [XmlArrayItem("NFeMedicamento", typeof(NFeMedicamento))]
        public virtual System.Collections.ObjectModel.Collection<NFeMedicamento> Medicamentos {
            get { return _medicamentos; }
            set { _medicamentos = value; }
        }

        /// <summary>
        /// Serialized as a Combustiveis element wrapping NFeCombustivel elements; same setter
        /// behaviour as above.
        /// </summary>
        [XmlArray("Combustiveis")]
        [XmlArrayItem("NFeCombustivel", typeof(NFeCombustivel))]
        public virtual System.Collections.ObjectModel.Collection<NFeCombustivel> Combustiveis {
            get { return _combustiveis; }
            set { _combustiveis = value; }
        }

        /// <summary>
        /// A single object, not a list, and null unless assigned.
        /// </summary>
        public NFeDetalhamentoVeiculosNovos DetalhesVeiculosNovos { get; set; }
    }
}
