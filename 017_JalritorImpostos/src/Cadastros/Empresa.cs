namespace Jalritor.Impostos.Cadastros
{
    /// <summary>
    /// Issuing company. A sale can hold several, and items pick one by Cod.
    /// </summary>
    public class Empresa
    {
        public int Cod { get; set; }
        public CodigoRegimeTributario CodigoRegimeTributario { get; set; }
        /// <summary>
        /// Any regime other than RegimeNormal counts as Simples, so a new enum value would also
        /// count as Simples.
        /// </summary>
        internal bool OptantePeloSimples { get { return CodigoRegimeTributario != CodigoRegimeTributario.RegimeNormal; } }
        public decimal AliquotaPIS { get; set; }
        public decimal AliquotaPISRetencao { get; set; }
        public decimal AliquotaCofins { get; set; }
        public decimal AliquotaCofinsRetencao { get; set; }
        public bool IncluirFreteBaseCalculoPisCofins { get; set; }
        public bool IncluirIPIBaseCalculoPisCofins { get; set; }
        public bool IncluirDespesasAcessoriasBaseCalculoPISCofins { get; set; }
        /// <summary>
        /// The three ICMS/FCP deduction flags default to false, so the PIS/COFINS base keeps ICMS
        /// unless a flag is switched on.
        /// </summary>
        public bool DiminuirValorICMSBaseCalculoPisCofinsEntrada { get; set; } = false;
        public bool DiminuirValorICMSBaseCalculoPisCofinsSaida { get; set; } = false;
        public bool DiminuirFCPIcmsBaseCalculoPisCofinsSaida { get; set; } = false;
        public decimal AliquotaCSLL { get; set; }
        public decimal AliquotaISSQN { get; set; }
        public decimal AliquotaIRRF { get; set; }
        public decimal AliquotaINSS { get; set; }
        public bool ContribuinteIPI { get; set; }
        public bool OptanteROTST { get; set; }
        /// <summary>
        /// Aliquota de creditamento do ICMS no Simples Nacional. Sem seguir um padrão para as UFs dificulta a inclusão desse imposto no cálculo atual
        /// </summary>
        public decimal AliquotaSimplesNacional { get; set; }
        public bool NaoIncluirValorFreteBaseICMS { get; set; }
        /// <summary>
        /// Taxa UPF dos Estados preenchida em caso de integração com CIAP e informada no registro C197
        /// </summary>
        public decimal TaxaUPF { get; set; }
        public string CNAE { get; set; }
        public string Estado { get; set; }
        public int CodCidadeIBGE { get; set; }
        /// <summary>
        /// Valor no qual será concedida a não retenção de IRRF para NFS-e de serviços
        /// </summary>
        public decimal? ValorIRRFDispensadoRetencao { get; set; }
        /// <summary>
        /// Valor no qual será concedida a não retenção de Pis, Cofins e CSLL para NFS-e de serviços
        /// </summary>
        public decimal? ValorPisCofinsCSLLDispensadoRetencao { get; set; }
    }
}
