/*
 * Holds the values of one Brazilian NF-e or NFC-e as flat public properties grouped by tag family:
 * identification, issuer, recipient, pickup and delivery, tax totals, transport, volumes, billing
 * and export. It also holds the child lists of items, installments, payment forms, referenced
 * notes, XML authorisations and trailers. The class has no logic apart from the constructor
 * defaults and the Ide_TipoEmissao getter. Totals such as Icms_ValorNF are stored as assigned and
 * are not derived from ListaItens. The public parameterless constructor and the
 * XmlArray/XmlArrayItem attributes let XmlSerializer write and read the whole object, nested lists
 * included, with status strings and raw XML text in the same instance.
 */
using System;
using Jalritor.Util;
using System.Xml.Serialization;

namespace Jalritor.NF_e.Entidade {
    /// <summary>
    /// The class enforces no fiscal rules: any combination of values, including contradictory ones,
    /// can be assigned and serialized.
    /// </summary>
    public class NFe : IEntidade {
        /// <summary>
        /// Backing store of the virtual ListaItens property. The constructor fills it through the
        /// property setter, so an override of that setter would also run during construction.
        /// </summary>
        private System.Collections.ObjectModel.Collection<NFeItem> _listaItens;

        /// <summary>
        /// Sets every list to an empty instance rather than null, so callers can Add to a fresh
        /// object and serializers can enumerate it. Other strings start null, numbers start at 0,
        /// DateTime fields at DateTime.MinValue and LayoutDanfe/modeloImpressora_NFCE at their
        /// type's default.
        /// </summary>
        public NFe() {
            ListaItens = new System.Collections.ObjectModel.Collection<NFeItem>();
            ListaDuplicatas = new System.Collections.Generic.List<NFeDuplicata>();
            ListaFormasPagamento = new System.Collections.Generic.List<NFeFormaPagamento>();
            ListaReferenciada = new System.Collections.Generic.List<NFeReferenciada>();
            ListaAutorizacaoXML = new System.Collections.Generic.List<NFeAutorizacaoXML>();
            ListaReboques = new System.Collections.Generic.List<NFeReboque>();
            XmlSalvarAquivo = true;
            // cStat and Motivo start as empty strings, while nRec, cMsg, xMsg and MotivoRejeicao
            // stay null. Only these two can be used with string methods on a new instance without
            // a null check.
            cStat = string.Empty;
            Motivo = string.Empty;
            // Besides XmlSalvarAquivo, this is the only bool set to true here; every other bool
            // starts false.
            this.TransmitirNFe4_00 = true;
        }

        /// <summary>
        /// A string here, unlike the int Id on NFeItem; the constructor leaves it null.
        /// </summary>
        public string Id { get; set; }
        public int CodEmpresas { get; set; }
        public string Protocolo { get; set; }
        public string ProtocoloCancelameto { get; set; }
        public string ProtocoloConfRecebto { get; set; }
        /// <summary>
        /// Kept as a string, not a DateTime, so the assigned text is stored and serialized
        /// unchanged, with no parsing or time-zone handling.
        /// </summary>
        public string DataHoraAutorizacao { get; set; }
        public int Situacao { get; set; }
        public int CodSolicitacaoServico { get; set; }
        public bool TransmitirNFe4_00 { get; set; }
        public bool VendaInterestadualRetiradaPresencial { get; set; }
        public bool NaoImprimirDescontosProdutosDanfeNfce { get; set; }
        public int TipoEmissaoContingenciaNFCe { get; set; }

        public string MotivoRejeicao { get; set; }
        public string ErroRetornoPDV { get; set; }
        public string Motivo { get; set; }
        public string cStat { get; set; }
        public string nRec { get; set; }
        public string cMsg { get; set; }
        public string xMsg { get; set; }
        public string nrLote { get; set; }
        public string PDF_CaminhoDanfe { get; set; }
        public string PDF_CaminhoVirtualDanfe { get; set; }
        public string CaminhoLogoEmpresa { get; set; }
        public LayoutDanfe LayoutDanfe { get; set; }
        public string CaminhoLogoJalritor { get; set; }

        public string CSC_EmpresaContribuinte { get; set; }
        public string CodIdToken { get; set; }
        public string ComprovanteSenhaRetiradaTitulo { get; set; }
        public string ComprovanteSenhaRetiradaValor { get; set; }
        public string NumeroSequenciaEvento { get; set; }
        public string FusoHorario { get; set; }
        /// <summary>
        /// FusoHorario is free text while FusoHorarioHorasVariacao is a whole number of hours, so
        /// an offset with minutes cannot be expressed by the int alone.
        /// </summary>
        public int FusoHorarioHorasVariacao { get; set; }
        public string TipoOperacaoVeiculos { get; set; }
        public ModeloImpressora_NFCE modeloImpressora_NFCE { get; set; }
        public string NomeImpressora { get; set; }
        /// <summary>
        /// Starts at 0; the constructor gives no default number of copies.
        /// </summary>
        public int NumeroViasNFCe { get; set; }
        public string MensagemAdicionalParcelamentos { get; set; }

        #region Tags Cancelamento
        public string XmlCancelamento { get; set; }
        public string XmlRetCancelamento { get; set; }
        #endregion
        #region Tags Identificação
        /// <summary>
        /// The access key is text, so leading zeros survive. The parts it is built from (UF code,
        /// numeric code, check digit) are separate int fields below, and this class does not keep
        /// them in sync with it.
        /// </summary>
        public string Ide_ChaveAcessoNFe { get; set; }
        public int Ide_NumeroSequencial { get; set; }
        public int Ide_CodUFEmitente { get; set; }
        /// <summary>
        /// Held as an int, so zero padding is lost: a numeric code written as 00001234 is stored as
        /// 1234.
        /// </summary>
        public int Ide_CodNumericoChaveAcesso { get; set; }
        public string Ide_NaturezaOperacao { get; set; }
        public int Ide_IndicadorFormaPgto { get; set; }
        public string Ide_ModeloDocumento { get; set; }
        public int Ide_Serie { get; set; }
        /// <summary>
        /// Series is an int in Ide_Serie but a string in Ide_SerieSat.
        /// </summary>
        public string Ide_SerieSat { get; set; }
        public int Ide_NumeroNF { get; set; }
        /// <summary>
        /// Nullable, unlike Ide_NumeroNF, so an absent number can be told apart from 0.
        /// </summary>
        public int? Ide_NumeroCFe { get; set; }
        public string Ide_AssinaturaQRCODE { get; set; }
        /// <summary>
        /// Unset DateTime fields hold DateTime.MinValue, and XmlSerializer still writes that value,
        /// so an unset date is not omitted from the XML.
        /// </summary>
        public DateTime Ide_DataHoraEmissao { get; set; }
        public DateTime Ide_DataHoraSaidaEntrada { get; set; }
        public int Ide_TipoOperacao { get; set; }
        public int Ide_IdentLocalDestino { get; set; }
        public int Ide_CodMunicipioGerador { get; set; }
        /// <summary>
        /// Private, so XmlSerializer skips it; only the public Ide_TipoEmissao below is written and
        /// read. It is a private auto-property, not a field.
        /// </summary>
        private int _ide_TipoEmissao { get; set; }
        /// <summary>
        /// The getter casts the stored value to decimal, passes it through ConversorHelper.Int and
        /// reports 1 when that yields 0; otherwise it returns the stored value itself. A new
        /// instance, or one set to 0, therefore reads 1, while one set to 2 reads 2. Serialization
        /// goes through this getter, so an unset 0 is written as 1 and reading the XML back stores
        /// 1.
        /// </summary>
        public int Ide_TipoEmissao {
            get {
                if (ConversorHelper.Int((decimal)_ide_TipoEmissao) == 0) return 1;
                else return _ide_TipoEmissao;
            }
            // Stores the value unchanged, including 0; the substitution happens only on read.
            set { _ide_TipoEmissao = value; }
        }
        public int Ide_TipoImpressao { get; set; }
        public int Ide_DigitoVerificador { get; set; }
        public int Ide_Ambiente { get; set; }
        public int Ide_FinalidadeNFe { get; set; }
        public int Ide_ProcessoNFe { get; set; }
        public string Ide_VersaoProcesso { get; set; }
        public int Ide_Final { get; set; }
        public int Ide_Presencial { get; set; }
        public DateTime Ide_DataHoraEntradaContig { get; set; }
        public string Ide_JustificativaContig { get; set; }
        /// <summary>
        /// An int flag. The Intermediador_ strings below are independent properties, and nothing
        /// here ties their presence to this value.
        /// </summary>
        public int Ide_IndicadorIntermediador { get; set; }
        #endregion
        #region Tags Intermediador NFe_400
        public string Intermediador_CNPJ { get; set; }
        public string Intermediador_IdentificacaoCadastro { get; set; }
        #endregion
        #region Tags Emitente
        /// <summary>
        /// CNPJ and CPF are both kept; the class does not prevent both being filled or both left
        /// null.
        /// </summary>
        public string Emit_CNPJ { get; set; }
        public string Emit_CPF { get; set; }
        public string Emit_NomeRazaoSocial { get; set; }
        public string Emit_NomeFantasia { get; set; }
        public string Emit_Logradouro { get; set; }
        public string Emit_Numero { get; set; }
        public string Emit_Bairro { get; set; }
        public string Emit_Complemento { get; set; }
        public string Emit_NomeMunicipio { get; set; }
        public int Emit_CodMunicipio { get; set; }
        public string Emit_SiglaUF { get; set; }
        /// <summary>
        /// Postal code, area code and phone are strings, so leading zeros are kept.
        /// </summary>
        public string Emit_CEP { get; set; }
        public int Emit_CodPais { get; set; }
        public string Emit_DDD { get; set; }
        public string Emit_Telefone { get; set; }
        public string Emit_Site { get; set; }
        public string Emit_InscricaoEstadual { get; set; }
        public string Emit_InscricaoEstadualST { get; set; }
        public string Emit_InscricaoMunicipal { get; set; }
        public string Emit_CNAE { get; set; }
        public int Emit_CodigoRegimeTributario { get; set; }
        public bool Emit_UtilizarCSTPISCOFINS99EmissaoNFENFCE { get; set; }
        public bool Emit_OptanteROTST { get; set; }
        #endregion
        #region Tags Destinatario
        /// <summary>
        /// As with the issuer, CNPJ, CPF and foreign id are independent properties, and none is
        /// preferred here.
        /// </summary>
        public string Dest_CNPJ { get; set; }
        public string Dest_CPF { get; set; }
        public string Dest_IdEstrangeiro { get; set; }
        public string Dest_NomeRazaoSocial { get; set; }
        public string Dest_Email { get; set; }
        public string Dest_Logradouro { get; set; }
        public string Dest_Numero { get; set; }
        public string Dest_Complemento { get; set; }
        public string Dest_Bairro { get; set; }
        public int Dest_CodMunicipio { get; set; }
        public string Dest_NomeMunicipio { get; set; }
        public string Dest_SiglaUF { get; set; }
        public string Dest_NomePais { get; set; }
        public string Dest_CEP { get; set; }
        public int Dest_CodPais { get; set; }
        public string Dest_DDD { get; set; }
        public string Dest_Telefone { get; set; }
        /// <summary>
        /// Starts at 0 like every int; 0 is not treated as "unset".
        /// </summary>
        public int Dest_IndicadorIE { get; set; }
        public string Dest_InscricaoEstadual { get; set; }
        public string Dest_InscricaoMunicipal { get; set; }
        public string Dest_Suframa { get; set; }
        #endregion
        #region Tags Retirada / Entrega
        /// <summary>
        /// Ret_ holds the pickup location and Ent_ the delivery location. Both sets always exist,
        /// so an absent location shows only as null strings and a 0 municipality code.
        /// </summary>
        public string Ret_CNPJ { get; set; }
        public string Ret_CPF { get; set; }
        public string Ret_NomeEntregador { get; set; }
        public string Ret_Logradouro { get; set; }
        public string Ret_Bairro { get; set; }
        public string Ret_Numero { get; set; }
        public string Ret_Complemento { get; set; }
        public string Ret_CEP { get; set; }
        public string Ret_NomeMunicipio { get; set; }
        public int Ret_CodMunicipio { get; set; }
        public string Ret_SiglaUF { get; set; }
        public string Ret_Telefone { get; set; }
        public string Ent_CNPJ { get; set; }
        public string Ent_CPF { get; set; }
        public string Ent_NomeRecebedor { get; set; }
        public string Ent_Logradouro { get; set; }
        public string Ent_Numero { get; set; }
        public string Ent_Bairro { get; set; }
        public string Ent_Complemento { get; set; }
        public string Ent_CEP { get; set; }
        public int Ent_CodMunicipio { get; set; }
        public string Ent_NomeMunicipio { get; set; }
        public string Ent_SiglaUF { get; set; }
        public string Ent_Telefone { get; set; }
        #endregion
        #region Tags Maps ICMS
        /// <summary>
        /// The note-level totals are stored values. They are not summed from the Prod_ fields of
        /// ListaItens by this class, so the caller that fills the items must also set these.
        /// </summary>
        public decimal Icms_ValorTotalBaseCalculo { get; set; }
        public decimal Icms_ValorTotal { get; set; }
        public decimal Icms_ValorTotalDesonerado { get; set; }
        public decimal Icms_ValorBCST { get; set; }
        public decimal Icms_ValorTotalST { get; set; }
        public decimal Icms_ValorTotalProdServicos { get; set; }
        public decimal Icms_ValorTotalFrete { get; set; }
        public decimal Icms_ValorTotalSeguro { get; set; }
        public decimal Icms_ValorTotalDesconto { get; set; }
        public decimal Icms_ValorTotalImpostoImportacao { get; set; }
        public decimal Icms_ValorTotalIPI { get; set; }
        public decimal Icms_ValorTotalIPIDevolvido { get; set; }
        public decimal Icms_ValorTotalPIS { get; set; }
        public decimal Icms_ValorTotalCOFINS { get; set; }
        public decimal Icms_ValorTotalOutro { get; set; }
        public decimal Icms_ValorNF { get; set; }
        public decimal Icms_ValorTatalAproxTrib { get; set; }
        public decimal Icms_ValorTotalFCP { get; set; }
        public decimal Icms_ValorTotalFCPST { get; set; }
        public decimal Icms_ValorTotalFCPSTRet { get; set; }

        /// <summary>
        /// Interstate totals for destination FCP and each state's ICMS share. The per-item
        /// _UFDestino fields on NFeItem are not added up into these here.
        /// </summary>
        public decimal IcmsUFDestino_ValorTotalFCP { get; set; }
        public decimal IcmsUfDestino_ValorTotal_UFDestino { get; set; }
        public decimal IcmsUfDestino_ValorTotal_UFRemetente { get; set; }
        #endregion
        #region Tags ISSQN
        public decimal Issqn_ValorTotalServico { get; set; }
        public decimal Issqn_ValorTotalBaseCalculo { get; set; }
        public decimal Issqn_ValorTotal { get; set; }
        public decimal Issqn_ValorTotalPIS { get; set; }
        public decimal Issqn_ValorTotalCOFINS { get; set; }
        /// <summary>
        /// DateTime.MinValue when unset, like the other dates.
        /// </summary>
        public DateTime Issqn_DataServico { get; set; }
        public decimal Issqn_ValorDeducao { get; set; }
        public decimal Issqn_Outro { get; set; }
        public decimal Issqn_ValorDescIncond { get; set; }
        public decimal Issqn_ValorDescCond { get; set; }
        public decimal Issqn_ValorTotalRetencao { get; set; }

        public int Issqn_CodRegimeEspTrib { get; set; }
        #endregion
        #region Tags Retenções
        public decimal Reten_ValorTotalRetidoPIS { get; set; }
        public decimal Reten_ValorTotalRetidoCONFIS { get; set; }
        public decimal Reten_ValorTotalRetidoCSLL { get; set; }
        public decimal Reten_ValorTotalBaseCalculoIRRF { get; set; }
        public decimal Reten_ValorTotalRetidoIRRF { get; set; }
        public decimal Reten_ValorTotalBCRetencaoPrevidencia { get; set; }
        public decimal Reten_ValorTotalRetencaoPrevidencia { get; set; }
        #endregion
        #region Tags Transportador
        public int Trans_ModoFrete { get; set; }
        public string Trans_CNPJ { get; set; }
        public string Trans_CPF { get; set; }
        public string Trans_NomeRazaoSocial { get; set; }
        public string Trans_InscricaoEstadual { get; set; }
        public string Trans_EnderecoCompleto { get; set; }
        public string Trans_NomeMunicipio { get; set; }
        public string Trans_SiglaUF { get; set; }
        public string Trans_Email { get; set; }
        /// <summary>
        /// RetTrans_CFOP and RetTrans_CodMunicipioGerador are strings here, while NFeItem.Prod_CFOP
        /// and Ide_CodMunicipioGerador are ints.
        /// </summary>
        public decimal RetTrans_ValorServico { get; set; }
        public decimal RetTrans_ValorBCICMS { get; set; }
        public decimal RetTrans_PercICMSRet { get; set; }
        public string RetTrans_CFOP { get; set; }
        public decimal RetTrans_ValorICMS { get; set; }
        public string RetTrans_CodMunicipioGerador { get; set; }
        public string VeiTrans_Placa { get; set; }
        public string VeiTrans_SiglaUF { get; set; }
        public string VeiTrans_RNTC { get; set; }
        /// <summary>
        /// No XmlArray name is given, so the wrapper element takes the property name ListaReboques,
        /// with one NFeReboque element per trailer.
        /// </summary>
        [XmlArrayItem("NFeReboque", typeof(NFeReboque))]
        public System.Collections.Generic.List<NFeReboque> ListaReboques { get; set; }
        #endregion
        #region Tags Volumes
        /// <summary>
        /// Scalars rather than a list, so the note carries a single volume group.
        /// </summary>
        public int Vol_Quantidade { get; set; }
        public string Vol_Especie { get; set; }
        public string Vol_Marca { get; set; }
        public string Vol_Numeracao { get; set; }
        public decimal Vol_PesoLiquido { get; set; }
        public decimal Vol_PesoBruto { get; set; }
        public string Vol_nLacre { get; set; }
        #endregion
        #region Tags Informação Complementares
        public string Info_Fisco { get; set; }
        public string Info_Complementares { get; set; }
        public string Info_EnderecoEntrega { get; set; }
        public string InfoSup_QrCode { get; set; }
        public string urlChave { get; set; }
        #endregion
        #region Tags Livre
        public string Livre_IdentCampo { get; set; }
        public string Livre_Texto { get; set; }
        #endregion
        #region Tags Fatura
        /// <summary>
        /// Each amount is independent. Fat_ValorLiquido is not computed from the other two, so an
        /// original of 100 with a discount of 10 gives a net of 90 only if the caller sets it.
        /// </summary>
        public string Fat_NumeroFatura { get; set; }
        public decimal Fat_ValorOriginal { get; set; }
        public decimal Fat_ValorDesconto { get; set; }
        public decimal Fat_ValorLiquido { get; set; }
        #endregion

        /// <summary>
        /// Change amount for the whole note, kept outside ListaFormasPagamento.
        /// </summary>
        public decimal Pag_ValorTroco { get; set; }

        #region Tags Exportação
        public string Exp_UFSaidaPais { get; set; }
        public string Exp_LocalExporta { get; set; }
        public string Exp_LocalDespacho { get; set; }
        #endregion

        #region Listas / DataSets
        /// <summary>
        /// Serialized as a Produtos element wrapping one NFeItem element per item. Renaming either
        /// attribute changes the XML shape, and files written with the old names would no longer
        /// deserialize into this list.
        /// </summary>
        [XmlArray("Produtos")]
        [XmlArrayItem("NFeItem", typeof(NFeItem))]
        public virtual System.Collections.ObjectModel.Collection<NFeItem> ListaItens {
            // The setter accepts any collection, including null, and replaces the one created by
            // the constructor.
            get { return _listaItens; }
            set { _listaItens = value; }
        }
        /// <summary>
        /// These lists set only the item name, so each wrapper element keeps the property name,
        /// such as ListaDuplicatas.
        /// </summary>
        [XmlArrayItem("NFeDuplicata", typeof(NFeDuplicata))]
        public System.Collections.Generic.List<NFeDuplicata> ListaDuplicatas { get; set; }
        [XmlArrayItem("NFeFormaPagamento", typeof(NFeFormaPagamento))]
        public System.Collections.Generic.List<NFeFormaPagamento> ListaFormasPagamento { get; set; }
        [XmlArrayItem("NFeReferenciada", typeof(NFeReferenciada))]
        public System.Collections.Generic.List<NFeReferenciada> ListaReferenciada { get; set; }
        [XmlArrayItem("NFeAutorizacaoXML", typeof(NFeAutorizacaoXML))]
        public System.Collections.Generic.List<NFeAutorizacaoXML> ListaAutorizacaoXML { get; set; }
        #endregion

        public string Path_Salvar { get; set; }
        public bool XmlSalvarAquivo { get; set; }

        /// <summary>
        /// Raw XML is held as plain strings. XmlSerializer writes them as escaped text content, not
        /// as nested elements.
        /// </summary>
        public string XmlEnvio { get; set; }
        public string XmlRetEnvio { get; set; }
        public string XmlRetConsulta { get; set; }
        public string XmlDistribuicao { get; set; }
    }
}
