namespace Jalritor.SCPC.Entidades
{
    public class DadosConsultaSCPC
    {
        public string CodigoCDL { get; set; }
        public int CodigoAssociado { get; set; }
        public int CodigoFilial { get; set; }
        public string Senha { get; set; }
        public Ocorrencia Ocorrencia { get; set; }
        public string CPFCNPJ { get; set; }
        public TipoAmbiente TipoAmbiente { get; set; }
        public OperacaoManutencao Operacao { get; set; }
        public OcorrenciaManutencao OcorrenciaManutencao { get; set; }

        /// <summary>
        /// Decided by digit count of CPFCNPJ, given as its digits with leading zeros: more than 11
        /// digits gives 2, otherwise 1.
        /// </summary>
        internal int TipoPessoa => CPFCNPJ.Length > 11 ? 2 : 1;
    }

}
