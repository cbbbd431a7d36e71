/*
 * Holds one service invoice as a flat record. It covers issuer (Emi_) and customer (Cli_) data,
 * tax and retention amounts, RPS data, cancellation status and output files, plus two lists: line
 * items and installments (Fatura). The constructor creates both lists so that the Adicionar
 * methods can be used right away. Nothing here calculates or cross-checks the amounts; each value
 * is stored as it is set. During cancellation, NumeroNota, CodEmpresas, NumeroNFSe,
 * CodigoCancelamento and the Emi_ identity fields are read, and Situacao, DataCancelamento and
 * SituacaoInfo are written back. Clone is shallow, so a copy shares both lists and their items
 * with the original.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.NFS_e.Util;

namespace Jalritor.NFS_e.Entidade
{
    public class CAD_NFSe : IEntidade, ICloneable
    {
        /// <summary>
        /// Replacing either list with null through its setter makes AdicionarItemNota or
        /// AdicionarFatura throw.
        /// </summary>
        public CAD_NFSe()
        {
            ItensNota = new List<CAD_NFSeItem>();
            Fatura = new List<CAD_NFSeFatura>();
        }

        public virtual Int32 Id { get; set; }
        public virtual Int32 CodEmpresas { get; set; }
        public virtual int tipopAmbiente { get; set; }
        public virtual bool UtilizaNFSeAmbienteNacional { get; set; }
        public virtual string ChaveAcessoNFSe { get; set; }
        public virtual string CodNumericoChaveAcesso { get; set; }
        /// <summary>
        /// NumeroNota goes into the cancellation file name, while NumeroNFSe below becomes both the
        /// request Id (prefixed with "C") and its Numero.
        /// </summary>
        public virtual string NumeroNota { get; set; }
        public virtual string NumeroNFSe { get; set; }
        public virtual string ProtocoloCancelamento { get; set; }
        public virtual string IncidenciaISSQN { get; set; }
        public virtual int CodCidadeIBGEIncidenciaISSQN { get; set; }
        public virtual string EstadoIncidenciaISSQN { get; set; }
        public virtual int CodPaisIBGEIncidenciaISSQN { get; set; }
        public virtual string NomePaisIncidenciaISSQN { get; set; }
        public virtual string CodigoTOMMunicipioIncidenciaISSQN { get; set; }
        public virtual string CodigoSEDETECMunicipioIncidenciaISSQN { get; set; }
        public virtual string MunicipioIncidenciaISSQN { get; set; }
        public virtual string ResponsavelRetencaoISSQN { get; set; }
        public virtual string UsernameNFSePrefeitura { get; set; }
        public virtual string PasswordNFSePrefeitura { get; set; }
        public virtual string Client_ID_NFSePrefeitura { get; set; }
        public virtual string Client_SECRET_NFSePrefeitura { get; set; }        
        public virtual string TokenNFSeEmpresa { get; set; }
        public virtual string TokenNFSeUsuario { get; set; }
        public virtual string EnderecoObra { get; set; }
        public virtual string CodigoObra { get; set; }
        public virtual string ArtNFSe { get; set; }
        public virtual string CFPSMunicipio { get; set; }
        public virtual string CFPSOutroMunicipio { get; set; }
        public virtual string CFPSOutroEstado { get; set; }
        /// <summary>
        /// The Ret_ amounts are plain stored values and are not derived from the other tax fields
        /// in this class.
        /// </summary>
        public virtual decimal Ret_Aliquota { get; set; }
        public virtual decimal Ret_ValorIss { get; set; }
        public virtual decimal Ret_BaseCalculo { get; set; }
        public virtual decimal Ret_ValorTotalLiquido { get; set; }
        public virtual string NumeroLote { get; set; }
        public virtual DateTime DataEmissao { get; set; }
        public virtual string Emi_CPF_CNPJ { get; set; }
        public virtual string Emi_NumeroCAEPF { get; set; }
        public virtual string Emi_RazaoSocial { get; set; }
        public virtual string Emi_Inscricao_Municipal { get; set; }
        public virtual string Emi_Inscricao_Estadual { get; set; }
        public virtual string Emi_CEP { get; set; }
        public virtual string Emi_email { get; set; }
        public virtual string Emi_Telefone { get; set; }
        public virtual int Emi_Cod_MunicipioIBGE { get; set; }
        public virtual string Emi_CodigoTOM { get; set; }
        public virtual string Emi_CodigoSEDETEC { get; set; }
        public virtual string Emi_Municipio { get; set; }
        public virtual string Emi_Estado { get; set; }
        public virtual int Emi_Cod_EstadoIBGE { get; set; }
        public virtual string Emi_Logradouro { get; set; }
        public virtual string Emi_Numero { get; set; }
        public virtual string Emi_Complemento { get; set; }
        public virtual string Emi_Bairro { get; set; }
        public virtual string Emi_OptanteSimplesNacional { get; set; }
        public virtual int Emi_IncentivoFiscal { get; set; }        
        public virtual string Emi_NaturezaOperacao { get; set; }
        public virtual string Emi_NaturezaOperacaoDescricao { get; set; }
        public virtual string Emi_RegimeEspecialTributacao { get; set; }
        public virtual string Emi_CNAE { get; set; }        
        public virtual string Cli_CPF_CNPJ { get; set; }
        public virtual string Cli_CAEPF { get; set; }
        public virtual string Cli_RazaoSocial { get; set; }
        public virtual string Cli_Inscricao_Municipal { get; set; }
        public virtual string Cli_Inscricao_Estadual { get; set; }
        public virtual string Cli_Logradouro { get; set; }
        public virtual string Cli_Numero { get; set; }
        public virtual string Cli_Complemento { get; set; }
        public virtual string Cli_Bairro { get; set; }
        public virtual string Cli_CEP { get; set; }
        public virtual string Cli_Municipio { get; set; }
        public virtual int Cli_Cod_Municipio { get; set; }
        public virtual string Cli_CodigoTOM { get; set; }
        public virtual string Cli_CodigoSEDETEC { get; set; }
        public virtual string Cli_Estado { get; set; }
        public virtual string Cli_email { get; set; }
        public virtual string Cli_Telefone { get; set; }
        public virtual IList<CAD_NFSeFatura> Fatura { get; set; }

        /// <summary>
        /// Unlike AdicionarItemNota, this sets no back-reference on the added installment and
        /// accepts duplicates.
        /// </summary>
        public virtual void AdicionarFatura(CAD_NFSeFatura itemFatura)
        {
            Fatura.Add(itemFatura);
        }
        /// <summary>
        /// The rates and amounts are independent properties; e.g. setting AliquotaPIS does not
        /// change PIS.
        /// </summary>
        public virtual decimal AliquotaPIS { get; set; }
        public virtual decimal PIS { get; set; }
        public virtual decimal AliquotaINSS { get; set; }
        public virtual decimal INSS { get; set; }
        public virtual decimal AliquotaCofins { get; set; }
        public virtual decimal Cofins { get; set; }
        public virtual Decimal Outras_Deducoes { get; set; }
        public virtual Decimal Outras_Retencoes { get; set; }
        public virtual Decimal Desconto_Incondicional { get; set; }
        public virtual decimal AliquotaIRRF { get;set;}
        public virtual decimal IRRF { get; set; }
        public virtual decimal AliquotaISS { get; set; }
        public virtual decimal CSLL { get; set; }
        public virtual decimal AliquotaCSLL { get; set; }
        public virtual Decimal Valor_Total_Liquido { get; set; }
        public virtual Decimal Valor_Total_Servicos { get; set; }
        public virtual Decimal Valor_Total_Desconto { get; set; }
        public virtual Decimal Base_Calculo { get; set; }
        public virtual Decimal ISSQN { get; set; }
        public virtual Decimal ISSQN_Retido { get; set; }
        public virtual string NumeroRPS { get; set; }
        public virtual string NumeroProtocolo { get; set; }
        public virtual int StatusRPS { get; set; }
        public virtual string SerieRPS { get; set; }
        public virtual int TipoRPS { get; set; }
        public virtual DateTime DataRPS { get; set; }
        public virtual DateTime DataRecebimento { get; set; }
        public virtual string Cod_Servico { get; set; }
        public virtual string Cod_TributacaoMunicipio { get; set; }
        public virtual string Cod_NBS { get; set; }
        public virtual string Cod_TributacaoNacional { get; set; }
        public virtual string MensagemAdicional { get; set; }
        /// <summary>
        /// Cancellation processing sets this from the reply's DataHora or DataHoraCancelamento, or
        /// to the current time when that text cannot be parsed or code E79 arrives without a date.
        /// </summary>
        public virtual DateTime DataCancelamento { get; set; }
        /// <summary>
        /// Cancellation processing sets Cancelado when the reply carries a date or code E79, and
        /// Inconformidade when it lists other error codes.
        /// </summary>
        public virtual TipoSituacaoNFSe Situacao { get; set; }
        /// <summary>
        /// Cancellation errors are appended here one per line and are never cleared by that
        /// processing, so text from earlier calls remains.
        /// </summary>
        public virtual String SituacaoInfo { get; set; }
        public virtual String MotivoCancelamento { get; set; }
        /// <summary>
        /// Sent as SByte in the cancellation request, so only values from -128 to 127 arrive
        /// unchanged.
        /// </summary>
        public virtual int CodigoCancelamento { get; set; }
        /// <summary>
        /// Cancellation processing changes Situacao and not this flag, so the two can disagree.
        /// </summary>
        public virtual bool Cancelada { get; set; }
        public virtual String HistCancelamento{ get; set; }
        public virtual string Codigo_Verificacao { get; set; }
        public virtual string OutrasInformacoes { get; set; }
        public virtual string LinkNfse { get; set; }
        public virtual string CaminhoLogoEmpresa { get; set; }
                public virtual string CaminhoLogoPrefeitura { get; set; }
                /// <summary>
                /// Path_Salvar and XmlSalvarAquivo are the only non-virtual properties of this
                /// class.
                /// </summary>
                public string Path_Salvar { get; set; }
        public bool XmlSalvarAquivo { get; set; }

        public virtual string ArquivoXML { get; set; }
        public virtual string RetornoXML { get; set; }
        
        public virtual string ArquivoPDF { get; set; }

        public virtual IList<CAD_NFSeItem> ItensNota { get; set; }

        /// <summary>
        /// The item's Nota is pointed at this invoice before it is added; adding the same item
        /// twice puts it in the list twice.
        /// </summary>
        public virtual void AdicionarItemNota(CAD_NFSeItem itemNota)
        {
            itemNota.Nota = this;
            ItensNota.Add(itemNota);
        }

        /// <summary>
        /// Matches on the item itself, so it removes the item passed from this invoice's items.
        /// </summary>
        public virtual void RemoverItemNota(CAD_NFSeItem itemNota)
        {
            // Only the first occurrence is removed, nothing happens when the item is absent, and
            // the removed item's Nota still points at this invoice.
            CAD_NFSeItem vItem = this.ItensNota.Where(x => Equals(x, itemNota)).FirstOrDefault();
            if (vItem != null)
                ItensNota.Remove(vItem);
        }

        public virtual Object Clone()
        {
            // MemberwiseClone copies field values, so the clone's ItensNota and Fatura are the
            // same list objects as the original's.
            return base.MemberwiseClone();
        }

    }
}
