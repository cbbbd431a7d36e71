namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NaturezaOperacao.Entidades
{
    public class MV_NaturezasOperacaoRegrasPisCofins
    {
        
        /// <summary>
        /// Código do relacionamento entre as regras e natureza da operação
        /// </summary>
        public int Cod { get; set; }


        /// <summary>
        /// Codigo da regra pis e cofins
        /// </summary>
        public int CodRegrasPisCofins { get; set; }

        /// <summary>
        /// Código da Natureza da operação.
        /// </summary>
        public int CodNaturezaOperacao { get; set; }

        /// <summary>
        /// Descrição do cod e nome da natureza de operação
        /// </summary>
        public string Descricao { get; set; }

        /// <summary>
        /// Internal, so only this assembly can supply it. Gravar prefers it over
        /// CodRegrasPisCofins. The query never fills it.
        /// </summary>
        internal Repositorio.ModelERP.TAB_RegrasPisCofins TAB_RegrasPisCofins { get; set; }
    }
}
