using System;
using System.Collections.Generic;

namespace Jalritor.CT_e.Entidade
{
    /// <summary>
    /// The transport document (CT-e, model 57, or CT-e OS, model 67) as the ERP fills it:
    /// identification (Ide_), issuer (Emit_), service taker (Toma_), values (PresServ_), taxes
    /// (Icms_, IcmsCons_, OS_Icms_), complement (Compl_), the OS groups (OS_, ModalRodoviarioOS) and
    /// the CT-e groups (Rem_, Dest_, Carga_, Doc_, Rodo_), the results the services write back. Codes are kept as numbers and are turned into the
    /// layout's enums by their "Item" names.
    /// </summary>
    public class CTe : IEntidade
    {
        /// <summary>Root folder of the saved XML (see Patch_Arquivos); empty uses the web application's folder.</summary>
        public string Path_Salvar { get; set; } = string.Empty;
        public string nRec { get; set; }
        public string NumeroSequenciaEvento { get; set; } = "1";
        /// <summary>Offset written after the date and time, e.g. "-03:00".</summary>
        public string FusoHorario { get; set; } = "-03:00";
        public int FusoHorarioHorasVariacao { get; set; }

        /// <summary>The access key, which the CSRT hash is taken over.</summary>
        public string Id => Ide_ChaveAcessoCTe;

        #region Identificação
        public int Ide_CodUFEmitente { get; set; }
        /// <summary>1 produção, 2 homologação.</summary>
        public int Ide_Ambiente { get; set; }
        /// <summary>"57" CT-e, "67" CT-e OS.</summary>
        public string Ide_ModeloDocumento { get; set; } = "67";
        public int Ide_Serie { get; set; }
        public int Ide_NumeroCTe { get; set; }
        public int Ide_CodNumericoChaveAcesso { get; set; }
        public int Ide_DigitoVerificador { get; set; }
        public string Ide_ChaveAcessoCTe { get; set; }
        public string Ide_CFOP { get; set; }
        public string Ide_NaturezaOperacao { get; set; }
        public DateTime Ide_DataHoraEmissao { get; set; }
        /// <summary>1 retrato, 2 paisagem.</summary>
        public int Ide_TipoImpressao { get; set; } = 1;
        /// <summary>1 normal, 7 SVC-RS, 8 SVC-SP (<see cref="Tipo_Emissao_CTe"/>).</summary>
        public int Ide_TipoEmissao { get; set; } = 1;
        /// <summary>0 normal, 1 complemento de valores, 3 substituto.</summary>
        public int Ide_TipoCTe { get; set; }
        public int Ide_ProcessoCTe { get; set; }
        public string Ide_VersaoProcesso { get; set; }
        public int Ide_CodigoMunicipioEnvio { get; set; }
        public string Ide_NomeMunicipioEnvio { get; set; }
        public string Ide_SiglaUFEnvio { get; set; }
        /// <summary>1 rodoviário, 2 aéreo, 3 aquaviário, 4 ferroviário.</summary>
        public int Ide_Modal { get; set; } = 1;
        /// <summary>CT-e OS: 6 transporte de pessoas, 7 de valores, 8 de excesso de bagagem, 9 GTV.</summary>
        public int Ide_TipoServico { get; set; }
        /// <summary>Indicador da IE do tomador: 1 contribuinte, 2 isento, 9 não contribuinte.</summary>
        public int Ide_TomadorPapel { get; set; }
        /// <summary>CT-e: who takes the service, 0 remetente, 1 expedidor, 2 recebedor, 3 destinatário, 4 outros (the Toma_ party).</summary>
        public int Ide_TipoTomador { get; set; }
        /// <summary>CT-e: whether the recipient picks the cargo up, 0 sim, 1 não.</summary>
        public int Ide_Retira { get; set; } = 1;
        public int Ide_CodigoMunicipioInicio { get; set; }
        public string Ide_NomeMunicipioInicio { get; set; }
        public string Ide_SiglaUFInicio { get; set; }
        public int Ide_CodigoMunicipioFim { get; set; }
        public string Ide_NomeMunicipioFim { get; set; }
        public string Ide_SiglaUFFim { get; set; }
        #endregion

        #region Complemento
        public string Compl_AdicionalTransporte { get; set; }
        public string Compl_AdicionalSerico { get; set; }
        public string Compl_FuncionarioEmissor { get; set; }
        public string Compl_ObservacoesGerais { get; set; }
        public List<CTeObservacao> Compl_Observacao { get; set; } = new List<CTeObservacao>();
        public List<CTeObservacaoFisco> Compl_ObservacaoFisco { get; set; } = new List<CTeObservacaoFisco>();
        #endregion

        #region Emitente
        public string Emit_CNPJ { get; set; } = string.Empty;
        public string Emit_CPF { get; set; } = string.Empty;
        public string Emit_InscricaoEstadual { get; set; }
        public string Emit_InscricaoEstadualST { get; set; }
        public string Emit_NomeRazaoSocial { get; set; }
        public string Emit_NomeFantasia { get; set; }
        /// <summary>CRT: 1 Simples Nacional, 2 excesso de sublimite, 3 regime normal, 4 MEI.</summary>
        public string Emit_CodigoRegimeTributario { get; set; }
        public string Emit_Logradouro { get; set; }
        public string Emit_Numero { get; set; }
        public string Emit_Complemento { get; set; }
        public string Emit_Bairro { get; set; }
        private int? _emitCodUF;
        /// <summary>State of the issuer's address (chooses the QR code page); the issuing state unless set.</summary>
        public int Emit_CodUF { get { return _emitCodUF ?? Ide_CodUFEmitente; } set { _emitCodUF = value; } }
        public int Emit_CodMunicipio { get; set; }
        public string Emit_NomeMunicipio { get; set; }
        public string Emit_CEP { get; set; }
        public string Emit_SiglaUF { get; set; }
        public string Emit_Telefone { get; set; }
        #endregion

        #region Tomador, remetente e destinatário
        public string Toma_CNPJ { get; set; }
        public string Toma_CPF { get; set; }
        public string Toma_InscricaoEstadual { get; set; }
        public string Toma_NomeRazaoSocial { get; set; }
        public string Toma_NomeFantasia { get; set; }
        public string Toma_Telefone { get; set; }
        public string Toma_Email { get; set; }
        public string Toma_Logradouro { get; set; }
        public string Toma_Numero { get; set; }
        public string Toma_Complemento { get; set; }
        public string Toma_Bairro { get; set; }
        public int Toma_CodMunicipio { get; set; }
        public string Toma_NomeMunicipio { get; set; }
        public string Toma_CEP { get; set; }
        public string Toma_SiglaUF { get; set; }
        public int Toma_CodPais { get; set; }
        public string Toma_NomePais { get; set; }

        public string Rem_CNPJ { get; set; }
        public string Rem_CPF { get; set; }
        public string Rem_InscricaoEstadual { get; set; }
        public string Rem_NomeRazaoSocial { get; set; }
        public string Rem_NomeFantasia { get; set; }
        public string Rem_Telefone { get; set; }
        public string Rem_Email { get; set; }
        public string Rem_Logradouro { get; set; }
        public string Rem_Numero { get; set; }
        public string Rem_Complemento { get; set; }
        public string Rem_Bairro { get; set; }
        public int Rem_CodMunicipio { get; set; }
        public string Rem_NomeMunicipio { get; set; }
        public string Rem_CEP { get; set; }
        public string Rem_SiglaUF { get; set; }

        public string Dest_CNPJ { get; set; }
        public string Dest_CPF { get; set; }
        public string Dest_InscricaoEstadual { get; set; }
        public string Dest_NomeRazaoSocial { get; set; }
        public string Dest_Telefone { get; set; }
        public string Dest_Email { get; set; }
        public string Dest_Logradouro { get; set; }
        public string Dest_Numero { get; set; }
        public string Dest_Complemento { get; set; }
        public string Dest_Bairro { get; set; }
        public int Dest_CodMunicipio { get; set; }
        public string Dest_NomeMunicipio { get; set; }
        public string Dest_CEP { get; set; }
        public bool Dest_ConsumidorFinal { get; set; }
        public string Dest_SiglaUF { get; set; }
        #endregion

        #region Valores e impostos
        public decimal PresServ_ValorTotal { get; set; }
        public decimal PresServ_ValorAReceber { get; set; }
        public List<CTeValorPrestacao> PresServ_ValorPrestacao { get; set; } = new List<CTeValorPrestacao>();

        public decimal Imp_ValorTotalTributos { get; set; }
        public string Imp_InformacoesAdicionaisFisco { get; set; }

        public bool Icms_OptanteSimplesNacional { get; set; }
        public string Icms_CST { get; set; }
        public decimal Icms_PercRedBC { get; set; }
        public decimal Icms_ValorBaseCalculo { get; set; }
        public decimal Icms_Aliquota { get; set; }
        public decimal Icms_Valor { get; set; }
        public decimal Icms_ValorCredOutorgado { get; set; }
        public decimal Icms_Desonerado { get; set; }
        public string Icms_CodigoBeneficiario { get; set; }

        public decimal IcmsCons_ValorBaseCalculo_UFTermino { get; set; }
        public decimal IcmsCons_PercentualFCP_UFTermino { get; set; }
        public decimal IcmsCons_AliquotaInterna_UFTermino { get; set; }
        public decimal IcmsCons_AliquotaInterestadual { get; set; }
        public decimal IcmsCons_ValorFCP_UFTermino { get; set; }
        public decimal IcmsCons_Valor_UFTermino { get; set; }
        public decimal IcmsCons_Valor_UFInicio { get; set; }

        public decimal OS_Icms_ValorPis { get; set; }
        public decimal OS_Icms_ValorCofins { get; set; }
        public decimal OS_Icms_ValorIR { get; set; }
        public decimal OS_Icms_ValorINSS { get; set; }
        public decimal OS_Icms_ValorCSLL { get; set; }
        #endregion

        #region CT-e OS
        public List<CTeOSPercurso> OS_Percurso { get; set; } = new List<CTeOSPercurso>();
        public string OS_InfNorm_DescricaoServico { get; set; }
        public decimal OS_InfNorm_Quantidade { get; set; }
        public List<CTeOSDocumentosReferenciados> OS_InfNorm_DocRef { get; set; } = new List<CTeOSDocumentosReferenciados>();
        public List<CTeOSSeguroCarga> OS_InfNorm_SeguroCarga { get; set; } = new List<CTeOSSeguroCarga>();
        /// <summary>Null leaves infModal out.</summary>
        public CTeOSRodo ModalRodoviarioOS { get; set; }
        #endregion

        #region CT-e
        public decimal Carga_ValorTotal { get; set; }
        public string Carga_ProdutoPredominante { get; set; }
        public string Carga_OutrasCaracteristicas { get; set; }
        public List<CTeCargaQuantidade> Carga_Quantidades { get; set; } = new List<CTeCargaQuantidade>();
        /// <summary>The NF-e the cargo travels with (infDoc/infNFe).</summary>
        public List<CTeDocumentoNFe> Doc_NFe { get; set; } = new List<CTeDocumentoNFe>();
        /// <summary>The carrier's RNTRC registration (road modal).</summary>
        public string Rodo_RNTRC { get; set; }
        #endregion

        public List<CTeAutorizadosDownload> Down_Autorizados { get; set; } = new List<CTeAutorizadosDownload>();

        #region Retorno
        /// <summary>1 processed but not authorised, 2 authorised, 3 rejected (<see cref="SituacaoCTe"/>).</summary>
        public int Situacao { get; set; }
        public string cStat { get; set; }
        public string Motivo { get; set; }
        public string Protocolo { get; set; }
        public string ProtocoloCancelameto { get; set; }
        public string DataHoraAutorizacao { get; set; }
        public string XmlEnvio { get; set; }
        public string XmlRetConsulta { get; set; }
        public string XmlCancelamento { get; set; }
        public string XmlRetCancelamento { get; set; }
        public string XmlDistribuicao { get; set; }
        /// <summary>Saves the distribution files on disk instead of only keeping them in XmlDistribuicao.</summary>
        public bool XmlSalvarAquivo { get; set; }
        #endregion
    }

    public class CTeObservacao : IEntidade
    {
        public string Campo { get; set; }
        public string Texto { get; set; }
    }

    public class CTeObservacaoFisco : IEntidade
    {
        public string Campo { get; set; }
        public string Texto { get; set; }
    }

    public class CTeValorPrestacao : IEntidade
    {
        public string Nome { get; set; }
        public decimal Valor { get; set; }
    }

    /// <summary>A quantity of the cargo: unit code (00 M3, 01 KG, 02 TON, 03 unidade, 04 litros, 05 MMBTU), kind of measure and amount.</summary>
    public class CTeCargaQuantidade : IEntidade
    {
        public string CodigoUnidade { get; set; }
        public string TipoMedida { get; set; }
        public decimal Quantidade { get; set; }
    }

    public class CTeDocumentoNFe : IEntidade
    {
        public string Chave { get; set; }
        public string PIN { get; set; }
    }

    public class CTeOSPercurso : IEntidade
    {
        public string SiglaUF { get; set; }
    }

    public class CTeOSDocumentosReferenciados : IEntidade
    {
        public string Numero { get; set; }
        public string Serie { get; set; }
        public string SubSerie { get; set; }
        public DateTime DataEmissao { get; set; }
        public decimal ValorTransportado { get; set; }
    }

    public class CTeOSSeguroCarga : IEntidade
    {
        public CTeOS_Responsavel_Seguro ResponsavelSeguro { get; set; }
        public string NomeSeguradora { get; set; }
        public string NumeroApolice { get; set; }
    }

    public class CTeAutorizadosDownload : IEntidade
    {
        public string CNPJ { get; set; }
        public string CPF { get; set; }
    }

    /// <summary>Road modal of the CT-e OS (rodoOS): the operator's TAF or state registration, the vehicle and the charter.</summary>
    public class CTeOSRodo : IEntidade
    {
        public string TAF { get; set; }
        public string NumeroRegistroEstadual { get; set; }

        public string Veic_placa { get; set; }
        public string Veic_Renavam { get; set; }
        public string Veic_SiglaUFLicenciamento { get; set; }

        public string VeicProp_CNPJ { get; set; }
        public string VeicProp_CPF { get; set; }
        public string VeicProp_TAF { get; set; }
        public string VeicProp_NumeroRegistroEstadual { get; set; }
        public string VeicProp_RazaoSocial { get; set; }
        public string VeicProp_InscricaoEstadual { get; set; }
        public string VeicProp_SiglaUF { get; set; }
        public CTeOS_TipoProprietario_Veiculo VeicProp_TipoProprietario { get; set; }

        /// <summary>0 leaves infFretamento out; 1 eventual (with dhViagem), 2 contínuo.</summary>
        public int Fret_TipoFretamento { get; set; }
        public DateTime Fret_DataHoraViagem { get; set; }
    }
}
