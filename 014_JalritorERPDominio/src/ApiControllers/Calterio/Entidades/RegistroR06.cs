using Newtonsoft.Json;
using Jalritor.Util;
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record R06 is a document issued by the equipment. Denominacao is derived only from
    /// CodECFTipoDocumento, which itself is not serialized.
    /// </summary>
    public class RegistroR06
    {
        /// <summary>
        /// Número de Fabricação do ECF
        /// </summary>
        public string NumeroFabricacaoECF { get; set; }
        /// <summary>
        /// Flag que Indica se o Registro Diz Respeito a Memória Fiscal
        /// </summary>
        public bool MFAdicional { get; set; }
        /// <summary>
        /// Modelo do ECF
        /// </summary>
        public string ModeloECF { get; set; }
        /// <summary>
        /// Número do Usuário PAF-ECF
        /// Fixo no 1
        /// </summary>
        public int NumeroUsuario { get; set; }
        /// <summary>
        /// Contador Geral de Ordem de Operação Fixo = NULL
        /// </summary>
        public int? ContadorOrdemOperacao { get; set; }
        /// <summary>
        /// Contador Geral de Operação não Fiscal
        /// Fixo = NULL
        /// </summary>
        public int? ContadorGeralOperacaoNaoFiscal { get; set; }
        /// <summary>
        /// Contador Geral de Relatório Gerencial
        /// Fixo = NULL
        /// </summary>
        public int? ContadorGeralRelatorioGerencial { get; set; }
        /// <summary>
        /// Contador de Comprovante de Crédito de Dèbito
        /// Fixo = NULL
        /// </summary>
        public int? ContadorComprovanteCD { get; set; }
        /// <summary>
        /// Denominação do Documento
        /// * CM – Cupom Modelo Antigo
        /// * RV – Recibo de Venda (a emissão de Recibos, no pafecf  é proibida)
        /// * CC – Comprovante de Crédito ou Débito (o emissor do ECF sempre manda como comprovante de credito mesmo se for débito)
        /// * CN – Comprovante Não Fiscal (fixo para Sangria e Suprimento)
        /// * NC – Nota de Crédito
        /// * RG – Relatorio Gerencial (Fixo)
        /// * LX – Leitura X
        /// * RZ – Redução Z
        /// * MF – Memória Fiscal (Fixo)
        /// </summary>
        public string Denominacao { 
            // Changing a case here changes the code sent for every existing type value.
            get {
                // Only the codes 1 to 6 and 9 to 12 are mapped.
                switch (CodECFTipoDocumento)
                {
                    // CF - Cupom Fiscal
                    case 1:
                        return "CM"; 
                    // CCC - Comprovante Crédito ou Comprovante de Débito
                    case 2: 
                        return "RV";
                    // CCDI- Cupom Crédito ou Débito
                    case 3:
                        return "CC";
                    // CNFI - Comprovante Não Fiscal
                    case 4:
                        return "CN";
                    // NCD - Nota de Crédito
                    case 5:
                        return "NC";
                    // NFI - Nota Fiscal
                    case 6: 
                        return "RG";
                    // RGI - Relatório Gerencial
                    case 9:
                        return "RG";
                    // LX1 - Leitura X
                    case 10:
                        return "LX";
                    // RZF - Redução Z
                    case 11:
                        return "RZ";
                    // MFD - Memória Fiscal
                    case 12:
                        return "MF";
                    // Any unmapped code, such as 7 or 17, sends an empty denomination rather than
                    // failing.
                    default:
                        return "";
                }
            } 
        }
        /// <summary>
        /// Data Final da Impressão
        /// </summary>
        public string DataFinalImpressao
        {
            // _DataFinalImpressao is non-nullable, so a missing date sends the formatted minimum
            // value.
            get { return FormatHelper.Data(_DataFinalImpressao); }
        }

        /// <summary>
        /// Data fial da Impressão
        /// </summary>
        [JsonIgnore]
        public DateTime _DataFinalImpressao { get; set; }

        /// <summary>
        /// Hora Final da Impressão 
        /// </summary>
        public string HoraFinalImpressao
        {
            // Formatted with seconds, from a non-nullable TimeSpan.
            get { return FormatHelper.HoraMinutoSegundo(this._HoraFinalImpressao); }
        }
        /// <summary>
        /// Hora Final da Impressão
        /// </summary>
        [JsonIgnore]
        public TimeSpan _HoraFinalImpressao { get; set; }

        /// <summary>
        /// Código do Tipo do Documento Fiscal
        /// Tabela D10_TIP_DOC na API: ECF0 (TB_ECF_TIPO_DOCUMENTO_0001)
        ///   ECF0_CD_TIPO código  wm_ecfModelos.CF_EcfTipoDocumento
        ///   ECF0_BR_SIGLA descrição CCF - Cupom Fiscal, CCC - Comprovante Crédito ou Comprovante de Débito, CCDI- Cupom Crédito ou Débito, 
        ///                            CNFI - Comprovante Não Fiscal, NCD - Nota de Crédito, NFI - Nota Fiscal,LX1 - Leitura X    
        /// 
        /// * 1 – CF - Cupom Fiscal
        /// * 2 – CCC - Comprovante Crédito ou Comprovante de Débito
        /// * 3 – CCDI- Cupom Crédito ou Débito
        /// * 4 – CNFI - Comprovante Não Fiscal
        /// * 5 – NCD - Nota de Crédito
        /// * 6 – NFI - Nota Fiscal
        /// * 9 –  RGI - Relatório Gerencial
        /// * 10 - LX1 - Leitura X 
        /// * 11 - RZF - Redução Z
        /// * 12 - MFD - Memória Fiscal
        /// * 17 - DCE - Documento Cancelado 
        /// 
        /// </summary>
        [JsonIgnore]
        public int CodECFTipoDocumento { get; set; }
    }
}
