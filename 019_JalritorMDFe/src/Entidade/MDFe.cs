/*
 * Plain data holder with no logic of its own. The caller fills the manifest fields and the lists,
 * and the return fields hold the status, protocols and XML texts written back. Fields keep the
 * layout's codes as int or string, and a code maps to an enum member by name: Ide_Ambiente 2
 * becomes TAmb.Item2 and goes out as "2". The defaults set here matter. The model is "58", the
 * offset is "-03:00" and the trip start is the 1900 sentinel. The issuer's CNPJ and CPF are empty
 * strings, and every list starts empty, so none is null unless a caller sets it so.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.MDF_e.Entidade
{
    /// <summary>
    /// The manifest (MDF-e 3.00) as the ERP fills it: identification (Ide_), issuer (Emit_), road modal
    /// (Rodo_, VeiTra_), the lists of the layout groups, and the results the services write back.
    /// Codes are kept as numbers and are turned into the layout's enums by their "Item" names.
    /// </summary>
    public class MDFe
    {
        /// <summary>
        /// Both are kept as strings, so any leading zeros survive.
        /// </summary>
        public string nrLote { get; set; }
        public string nRec { get; set; }

        #region Identificação
        /// <summary>
        /// IBGE state code as a number, e.g. 35. It maps by name to a member such as
        /// TCodUfIBGE_EX.Item35, because casting the int would land on the wrong member.
        /// </summary>
        public int Ide_CodUFEmitente { get; set; }
        /// <summary>1 produção, 2 homologação.</summary>
        public int Ide_Ambiente { get; set; }
        /// <summary>1 prestador de serviço de transporte, 2 transportador de carga própria, 3 CT-e globalizado.</summary>
        public int Ide_TipoEmitente { get; set; }
        /// <summary>0 leaves tpTransp out; 1 ETC, 2 TAC, 3 CTC.</summary>
        public int Ide_TipoTranportador { get; set; }
        /// <summary>
        /// Defaults to "58", so callers that leave it alone always get that model.
        /// </summary>
        public string Ide_ModeloManifesto { get; set; } = "58";
        public int Ide_Serie { get; set; }
        public int Ide_NumeroMDFe { get; set; }
        /// <summary>
        /// Parts of the access key, kept beside Ide_ChaveAcessoMDFe, which Id returns. Nothing in
        /// this class keeps them in step with the key.
        /// </summary>
        public int Ide_CodNumericoChaveAcesso { get; set; }
        public int Ide_DigitoVerificador { get; set; }
        public string Ide_ChaveAcessoMDFe { get; set; }
        /// <summary>1 rodoviário, 2 aéreo, 3 aquaviário, 4 ferroviário.</summary>
        public int Ide_ModalidadeTransporte { get; set; }
        /// <summary>
        /// Unset, this is DateTime.MinValue, not the 1900 sentinel used for the trip start, so only
        /// the start date has a "not filled" value.
        /// </summary>
        public DateTime Ide_DataHoraEmissao { get; set; }
        /// <summary>1 normal, 2 contingência (<see cref="TipoEmissao"/>).</summary>
        public int Ide_TipoEmissao { get; set; }
        /// <summary>0 aplicativo do contribuinte, 3 aplicativo do fisco.</summary>
        public int Ide_ProcessoMDFe { get; set; }
        public string Ide_VersaoProcesso { get; set; }
        /// <summary>
        /// State abbreviations as text, e.g. "SP".
        /// </summary>
        public string Ide_UFCarregamento { get; set; }
        public string Ide_UFDescarregamento { get; set; }
        /// <summary>01/01/1900 means not filled, and dhIniViagem is left out.</summary>
        public DateTime Ide_DataHoraInicioViagem { get; set; } = new DateTime(1900, 1, 1);
        public string Ide_TipoCarga { get; set; }
        public string Ide_DescricaoProdutoPredominante { get; set; }
        public string Ide_CodigoBarraProdutoPredominante { get; set; }
        public string Ide_NCMProdutoPredominante { get; set; }
        public string Ide_CEPCidadeCarregamento { get; set; }
        public string Ide_LatitudeCidadeCarregamento { get; set; }
        public string Ide_LongitudeCidadeCarregamento { get; set; }
        public string Ide_CEPCidadeDescarregamento { get; set; }
        public string Ide_LatitudeCidadeDescarregamento { get; set; }
        public string Ide_LongitudeCidadeDescarregamento { get; set; }
        /// <summary>Offset written after the date and time, e.g. "-03:00".</summary>
        public string FusoHorario { get; set; } = "-03:00";
        public int FusoHorarioHorasVariacao { get; set; }
        #endregion

        #region Emitente
        /// <summary>
        /// Empty rather than null by default, so a test of which of CNPJ or CPF is filled can check
        /// for empty text without a null guard.
        /// </summary>
        public string Emit_CNPJ { get; set; } = string.Empty;
        public string Emit_CPF { get; set; } = string.Empty;
        public string Emit_InscricaoEstadual { get; set; }
        public string Emit_NomeRazaoSocial { get; set; }
        public string Emit_NomeFantasia { get; set; }
        public string Emit_Logradouro { get; set; }
        public string Emit_Numero { get; set; }
        public string Emit_Complemento { get; set; }
        public string Emit_Bairro { get; set; }
        /// <summary>
        /// City code kept as an int, while the closing event's cMun is a string, so it has to be
        /// turned into text there.
        /// </summary>
        public int Emit_CodMunicipio { get; set; }
        public string Emit_NomeMunicipio { get; set; }
        public string Emit_CEP { get; set; }
        public string Emit_SiglaUF { get; set; }
        public string Emit_DDD { get; set; }
        public string Emit_Telefone { get; set; }
        public string Emit_Email { get; set; }
        #endregion

        #region Modal rodoviário
        public string Rodo_RNTRC { get; set; }
        public string Rodo_CIOT { get; set; }
        public string Rodo_ResponsavelCIOT_CNPJ { get; set; }
        public string Rodo_ResponsavelCIOT_CPF { get; set; }
        public string Rodo_Contratante_CNPJ { get; set; }
        public string Rodo_Contratante_CPF { get; set; }

        public string VeiTra_PlacaVeiculo { get; set; }
        public string VeiTra_Renavam { get; set; }
        /// <summary>
        /// Decimals default to 0 when the vehicle data is not filled.
        /// </summary>
        public decimal VeiTra_Tara { get; set; }
        public decimal VeiTra_CapacidadeKG { get; set; }
        public decimal VeiTra_CapacidadeM3 { get; set; }
        /// <summary>
        /// Road-type and body-type codes as numbers; both are 0 when unset.
        /// </summary>
        public int VeiTra_TipoRodado { get; set; }
        public int VeiTra_TipoCarroceria { get; set; }
        public string VeiTra_UFVeiculoLicenciamento { get; set; }
        public string VeiTra_NomeProprietario { get; set; }
        public string VeiTra_CNPJProprietario { get; set; }
        public string VeiTra_CPFProprietario { get; set; }
        public string VeiTra_RNTRCProprietario { get; set; }
        public string VeiTra_InscricaoEstadualProprietario { get; set; }
        public string VeiTra_UFProprietario { get; set; }
        /// <summary>
        /// Owner type code; 0 when unset.
        /// </summary>
        public int VeiTra_TipoProprietario { get; set; }
        #endregion

        /// <summary>
        /// Lists start empty, so a caller can Add without creating them. Each unloading entry also
        /// carries its own CT-e and NF-e lists.
        /// </summary>
        public List<MDFeMunicipiosCarregamento> ListaMunicipiosCarregamento { get; set; } = new List<MDFeMunicipiosCarregamento>();
        public List<MDFePercurso> ListaPercurso { get; set; } = new List<MDFePercurso>();
        public List<MDFeMunicipiosDescarregamento> ListaMunicipiosDescarregamento { get; set; } = new List<MDFeMunicipiosDescarregamento>();
        public List<MDFeSeguroCarga> ListaSeguroCarga { get; set; } = new List<MDFeSeguroCarga>();
        public List<MDFeCondutor> ListaCondutor { get; set; } = new List<MDFeCondutor>();
        public List<MDFeVeiculoReboque> ListaVeiculoReboque { get; set; } = new List<MDFeVeiculoReboque>();

        public string Info_Fisco { get; set; }
        public string Info_Complementares { get; set; }
        public string InfoSup_QrCode { get; set; }

        /// <summary>The access key, which the CSRT hash is taken over.</summary>
        public string Id => Ide_ChaveAcessoMDFe;

        #region Retorno
        /// <summary>1 processed but not authorised, 2 authorised (<see cref="Tipo_Situacao_MDFe"/>), 3 rejected.</summary>
        public int Situacao { get; set; }
        /// <summary>
        /// Status code and reason as text, null until a result is written.
        /// </summary>
        public string cStat { get; set; }
        public string Motivo { get; set; }
        public string Protocolo { get; set; }
        /// <summary>
        /// Protocols of the cancel and close events, kept apart from the authorisation protocol.
        /// </summary>
        public string ProtocoloCancelameto { get; set; }
        public string ProtocoloEncerramento { get; set; }
        public string DataHoraAutorizacao { get; set; }
        public string DataEncerramento { get; set; }
        /// <summary>
        /// Full XML texts of what was sent and returned, one property per step.
        /// </summary>
        public string XmlEnvio { get; set; }
        public string XmlRetConsulta { get; set; }
        public string XmlCancelamento { get; set; }
        public string XmlRetCancelamento { get; set; }
        public string XmlDistribuicao { get; set; }
        /// <summary>Saves the distribution files on disk instead of only keeping them in XmlDistribuicao.</summary>
        public bool XmlSalvarAquivo { get; set; }
        #endregion
    }

    public class MDFeMunicipiosCarregamento
    {
        /// <summary>
        /// City code as an int, as for the issuer's city.
        /// </summary>
        public int CodMunicipio { get; set; }
        public string NomeMunicipio { get; set; }
    }

    public class MDFePercurso
    {
        public string UFPercurso { get; set; }
    }

    public class MDFeMunicipiosDescarregamento
    {
        public int CodMunicipio { get; set; }
        public string NomeMunicipio { get; set; }
        /// <summary>
        /// Documents unloaded in this city; both lists start empty.
        /// </summary>
        public List<MDFeCTe> MDFeCTe { get; set; } = new List<MDFeCTe>();
        public List<MDFeNFe> MDFeNFe { get; set; } = new List<MDFeNFe>();
    }

    /// <summary>A CT-e carried, with the value and gross weight that go into the totals.</summary>
    public class MDFeCTe
    {
        public string ChaveAcesso { get; set; }
        public string SegudnoCodigoBarra { get; set; }
        /// <summary>
        /// Both decimals default to 0, so a document with them unset adds nothing to the totals.
        /// </summary>
        public decimal ValorTotalCarga { get; set; }
        public decimal PesoBrutoCarga { get; set; }
    }

    /// <summary>An NF-e carried, with the value and gross weight that go into the totals.</summary>
    public class MDFeNFe
    {
        public string ChaveAcesso { get; set; }
        public string SegudnoCodigoBarra { get; set; }
        public decimal ValorTotalCarga { get; set; }
        public decimal PesoBrutoCarga { get; set; }
    }

    public class MDFeSeguroCarga
    {
        /// <summary>1 emitente, 2 contratante.</summary>
        public int ResponsavelSeguro { get; set; }
        public string ResponsavelSeguro_CNPJ { get; set; }
        public string ResponsavelSeguro_CPF { get; set; }
        public string NomeSeguradora { get; set; }
        public string Seguradora_CNPJ { get; set; }
        public string NumeroApolice { get; set; }
        /// <summary>
        /// A policy can have several endorsement numbers; the list starts empty.
        /// </summary>
        public List<string> NumeroAverbacao { get; set; } = new List<string>();
    }

    public class MDFeCondutor
    {
        public string Nome { get; set; }
        /// <summary>
        /// CPF as text, so any leading zeros are kept.
        /// </summary>
        public string CPF { get; set; }
    }

    public class MDFeVeiculoReboque
    {
        public string PlacaVeiculo { get; set; }
        public string Renavam { get; set; }
        /// <summary>
        /// Trailer values follow the main vehicle's fields, but a trailer has no road type of its
        /// own.
        /// </summary>
        public decimal Tara { get; set; }
        public decimal CapacidadeKG { get; set; }
        public decimal CapacidadeM3 { get; set; }
        public int TipoCarroceria { get; set; }
        public string UFVeiculoLicenciamento { get; set; }
        public string NomeProprietario { get; set; }
        public string CNPJProprietario { get; set; }
        public string CPFProprietario { get; set; }
        public string RNTRCProprietario { get; set; }
        public string InscricaoEstadualProprietario { get; set; }
        public string UFProprietario { get; set; }
        public int TipoProprietario { get; set; }
    }
}
