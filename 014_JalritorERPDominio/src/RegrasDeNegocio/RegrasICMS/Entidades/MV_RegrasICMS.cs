/*
 * Carries one ICMS rule for the edit screen. It holds scalar tax parameters, display strings kept
 * beside their codes, and child lists for companies, natures of operation, NCM/CEST, fiscal
 * product categories, adjustment codes and clients. Regime and TipoPessoa are read-only labels
 * computed from CodRegime and CodTipoPessoa on each read. The constructor creates five of the six
 * child lists.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal.Entidades;
using System.Collections.Generic;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.CodigoAjusteFiscal.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Entidades
{
    using TipoCalculoDIFAL = Jalritor.ERP.Dominio.Repositorio.ModelERP.TipoCalculoDIFAL;
    public class MV_RegrasICMS
    {
        public bool CalcularFundoReformaRS { get; set; } = false;
        /// <summary>
        /// Backing field for PercentualFundoReformaRS, starting at 0. Setting the percentage does
        /// not change CalcularFundoReformaRS, and setting the flag does not change the percentage.
        /// </summary>
        private decimal _percentualFundoReformaRS = 0;

        /// <summary>
        /// CodigoAjusteFiscalRegrasICMS is the only child list not created here. It stays null
        /// until assigned, so calling Add on it before assigning a list throws
        /// NullReferenceException.
        /// </summary>
        public MV_RegrasICMS()
        {
            EmpresasRegrasICMS = new List<MV_EmpresasRegrasICMS>();
            NaturezasOperacaoRegrasICMS = new List<MV_NaturezasOperacaoRegrasICMS>();
            NCMCESTRegrasICMS = new List<MV_NCMCESTRegrasICMS>();
            ProdutosCategoriasFiscais = new List<MV_ProdutosCategoriaFiscal>();
            ClientesRegrasICMS = new List<MV_ClientesRegrasICMS>();
        }

        public bool Edit { get; set; }

        /// <summary>
        /// Nullable, unlike CodNaturezaOperacao and the other single codes, so null can mean that
        /// no company is set.
        /// </summary>
        public int? CodEmpresas { get; set; }
        public string Empresas { get; set; }

        public int CodNaturezaOperacao { get; set; }
        public string NaturezaOperacao { get; set; }

        public int Cod { get; set; }
        public bool Ativo { get; set; }
        public bool DesconsiderarIcmsDesoneradoTotalNF { get; set; }
        public bool CalcularValorFCPBaseCheia { get; set; }

        /// <summary>
        /// This and several other settings below are byte rather than bool, so they can hold values
        /// other than 0 and 1. No range is checked here.
        /// </summary>
        public byte CodigoMotivoDesoneracaoICMS { get; set; }

        public byte ContribuinteICMS { get; set; }

        public byte IncluirIPIBaseICMS { get; set; }

        public bool NaoIncluirValorFreteBaseICMS { get; set; }

        public bool NaoIncluirValorFreteBaseIPI { get; set; }

        public byte CodInscricaoEstadual { get; set; }

        public string InscricaoEstadual { get; set; }

        public byte NaoCalcularIPI { get; set; }

        public bool NaoCalcularDIFAL { get; set; }

        public byte NaoConsiderarMVaST { get; set; }

        public bool NaoAplicarCalculoSTNormativa39 { get; set; }

        public bool NaoDiminuirICMSProprioCalculoICMSSTBaseDupla { get; set; }

        public byte NaoSubtrairICMSProprioDaST { get; set; }

        public byte SubtrairICMdaSTreduzindoBaseST { get; set; }

        public decimal AliquotaFCPICMS { get; set; }

        public string Clientes { get; set; }

        public int CodClientesAtividadeFiscal { get; set; }

        public string ClientesAtividadeFiscal { get; set; }

        public int CodMensagensDocumentos { get; set; }

        public int CodProdutos { get; set; }

        public string Produto { get; set; }

        public int CodProdutosCategoriaFiscal { get; set; }

        /// <summary>
        /// Has no setter, so the label is computed from CodRegime on every read. For example,
        /// CodRegime 3 gives "Lucro Real", while any value outside 0 to 5, such as 6 or -1, gives
        /// an empty string.
        /// </summary>
        public string Regime
        {
            get
            {
                switch (this.CodRegime)
                {
                    case 0:
                        return "Ambos";
                    case 1:
                        return "Simples Nacional";
                    case 2:
                        return "Lucro Presumido";
                    case 3:
                        return "Lucro Real";
                    case 4:
                        return "MEI";
                    case 5:
                        return "ME";
                    default:
                        return "";
                }
            }
        }

        /// <summary>
        /// Only this code is stored. Regime is the label derived from it.
        /// </summary>
        public int CodRegime { get; set; }

        public int Origem { get; set; }

        public int CodTipoPessoa { get; set; }

        /// <summary>
        /// 0 gives "Física" and 1 gives "Jurídica". Every other value, such as 2 or -1, falls
        /// through to "Ambas". In Regime, by contrast, "Ambos" comes from code 0 and an unknown
        /// code gives an empty string.
        /// </summary>
        public string TipoPessoa
        {
            get
            {
                switch (this.CodTipoPessoa)
                {
                    case 0:
                        return "Física";
                    case 1:
                        return "Jurídica";
                    default:
                        return "Ambas";
                }
            }
        }


        public decimal Aliquota { get; set; }

        public decimal AliquotaICMDiferido { get; set; }

        public decimal AliquotaST { get; set; }

        public decimal AliquotaBeneficioFiscal { get; set; }

        public decimal Base { get; set; }

        public decimal BaseST { get; set; }

        public decimal MVA { get; set; }

        public decimal PercentualCargaTributariaMedia { get; set; }

        public string CFOP { get; set; }

        public string NCMDefinido { get; set; }

        public string CFOPDestino { get; set; }

        public string CodigoBeneficioFiscal { get; set; }

        public string CodigoAjustePRODEPE { get; set; }

        public string CSOSN { get; set; }

        public string CST { get; set; }

        public int? CodigoEnquadramentoIPI { get; set; }

        public string Descricao { get; set; }

        public string Mensagem { get; set; }

        public string NCM { get; set; }

        public string CEST { get; set; }

        public string NomeArquivo { get; set; }

        public string Regiao { get; set; }

        public byte CodigoDestinoOperacao { get; set; }

        public bool PrecoAbaixoPauta { get; set; }

        /// <summary>
        /// The property type is the ModelERP TipoCalculoDIFAL, selected by the using alias at the
        /// top of the namespace.
        /// </summary>
        public TipoCalculoDIFAL TipoCalculoDIFAL { get; set; }

        public FormatoCalculoBaseICMSIPI FormatoCalculoBaseICMSIPI { get; set; }

        /// <summary>
        /// The property named TipoBaseCalculoDIFAL has the enum type BaseCalculoDIFAL. The property
        /// named BaseCalculoDIFAL on the next line is a decimal value, so the names should not be
        /// confused.
        /// </summary>
        public BaseCalculoDIFAL TipoBaseCalculoDIFAL { get; set; }

        public decimal BaseCalculoDIFAL { get; set; }

        public string CSTIPI { get; set; }

        /// <summary>
        /// Plain pass-through to _percentualFundoReformaRS, with no range check and no link to
        /// CalcularFundoReformaRS.
        /// </summary>
        public decimal PercentualFundoReformaRS { get => _percentualFundoReformaRS; set => _percentualFundoReformaRS = value; }

        public bool UtilizarCustoBaseCalculoICMS { get; set; }

        public TipoCustoBaseCalculoICMSIPI TipoCustoBaseCalculoICMS { get; set; }

        public bool UtilizarCustoBaseCalculoIPI { get; set; }

        public TipoCustoBaseCalculoICMSIPI TipoCustoBaseCalculoIPI { get; set; }

        public FormatoCalculoIcmsDesonerado CalculoIcmsDesonerado { get; set; }

        public string CodigoCreditoPresumido { get; set; }

        public decimal PercentualCreditoPresumido { get; set; }

        public string CodigoBeneficioFiscalReducaoBaseCalculo { get; set; }

        public List<MV_EmpresasRegrasICMS> EmpresasRegrasICMS { get; set; }

        public List<MV_NaturezasOperacaoRegrasICMS> NaturezasOperacaoRegrasICMS { get; set; }

        public List<MV_NCMCESTRegrasICMS> NCMCESTRegrasICMS { get; set; }

        public List<MV_ProdutosCategoriaFiscal> ProdutosCategoriasFiscais { get; set; }

        public List<MV_CodigoAjusteFiscalRegrasICMS> CodigoAjusteFiscalRegrasICMS { get; set; }

        public List<MV_ClientesRegrasICMS> ClientesRegrasICMS { get; set; }

        /// <summary>
        /// A nullable bool, so it has three states: true, false, and null when no value is set.
        /// </summary>
        public bool? CalcularProtege { get; set; }

        public bool EnviarGrupoCombustiveisNFe { get; set; }

        public bool BuscaAliquotaInterestadualUF { get; set; }
    }
}
