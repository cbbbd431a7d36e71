/*
 * Holds one set of grain-module settings. Most of them are nullable on/off options, some stored as
 * byte and some as bool. It also carries a default price table code, default nature codes for
 * receiving and shipping, and the strings needed to authenticate against and call an external
 * royalties credit service. No constructor is defined and no defaults are set, so every nullable
 * property starts as null until it is loaded or assigned.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_ConfiguradorGraos
    {
        public int Cod { get; set; }
        public Nullable<int> CodTabelaPrecoDeposito { get; set; }
        /// <summary>
        /// These byte-typed options sit beside bool ones, and this class does not define which byte
        /// values they accept beyond null.
        /// </summary>
        public Nullable<byte> SolicitarClientesTalhoes { get; set; }
        public Nullable<byte> ValidarDescontoLancamentoRomaneio { get; set; }
        public Nullable<byte> UtilizaControleEtapasProducoesSementes { get; set; }
        public Nullable<byte> UtilizarControleArmazemGeral { get; set; }
        public Nullable<bool> UtilizarControleQuebraTecnica { get; set; }
        public Nullable<bool> UtilizarControleTipoVeiculoRomaneio { get; set; }
        /// <summary>
        /// These strings are the user, client credentials, grant type, audience, token and the two
        /// URLs for that service. The class only stores them and applies no validation or masking.
        /// </summary>
        public string UsuarioBaixaCreditosRoyaltiesRalsarex { get; set; }
        public string ClientIDBaixarCreditosRoyaltiesRalsarex { get; set; }
        public string ClientSecretBaixarCreditosRoyaltiesRalsarex { get; set; }
        public string GrantTypeBaixarCreditosRoyaltiesRalsarex { get; set; }
        public string AudienceBaixarCreditosRoyaltiesRalsarex { get; set; }
        public string AccessTokenBaixaCreditosRoyaltiesRalsarex { get; set; }
        public string URLAutenticacaoBaixaCreditosRoyaltiesRalsarex { get; set; }
        public string URLConsumoBaixaCreditosRoyaltiesRalsarex { get; set; }
        public Nullable<int> CodNaturezaPadraoRecebimentoRomaneio { get; set; }
        public Nullable<int> CodNaturezaPadraoExpedicaoRomaneio { get; set; }
        public Nullable<bool> PermiteAlterarQuantidadeTotalGraoProducao { get; set; }
        public Nullable<byte> ControlarEstoquesEmTerceirosInventario { get; set; }
    
        public CustoMedioEmTerceiros CustoMedioEmTerceiros { get; set; }
        public Nullable<bool> HabilitaControleMoedasCotacao { get; set; }
        public Nullable<bool> AssinarDigitalmenteLaudosVistoria { get; set; }
        public Nullable<bool> SomarDescontoSecagemEstoqueProprio { get; set; }
        public Nullable<bool> ControlarEstoquesDeTerceirosInventario { get; set; }
        public Nullable<bool> ImprimirOutrasCultivaresCulturaSoja { get; set; }
        public string ObservacoesTermoConformidadeSementes { get; set; }
        public Nullable<byte> ImprimirSementesDuras { get; set; }
        /// <summary>
        /// This is a plain bool, not nullable, so it is false rather than null when never set.
        /// </summary>
        public bool NaoImprimirDescontarQuebraTecnica { get; set; }
    }
}
