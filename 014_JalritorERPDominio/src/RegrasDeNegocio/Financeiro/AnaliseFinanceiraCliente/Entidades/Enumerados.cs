using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.AnaliseFinanceiraCliente.Entidades
{
    /// <summary>
    /// Classe para separar os Enumerados utilizados para fins de filtragem e exibição de informações.
    /// </summary>
    public class Enumerados
    {
        public Enumerados()
        {
        }

        /// <summary>
        /// Indica quais são os clientes que serão recuperados dependendo da situação do título (todos ou apenas inadimplentes).
        /// </summary>
        public enum SituacaoCliente
        {
            Inadimplente,
            Todos
        }

        /// <summary>
        /// Indica se os clientes devem ser recuperados com base em um critério de bloqueio/desbloqueio ou se serão utilizados ambos os dados.
        /// </summary>
        public enum Status
        {
            Ambos,
            Bloqueados,
            Desbloqueados
        }

        /// <summary>
        /// Indica o tipo de dia (ou se corridos ou úteis) utilizado para cálculo da tolerância de atraso dos títulos. 
        /// </summary>
        public enum TipoDiasToleranciaAtrasoTitulos
        {
            [Description("Corridos")]
            Corridos,
            [Description("Úteis")]
            Uteis
        }

        /// <summary>
        /// Indica se os clientes devem ser recuperados com base no tipo de pessoa (física ou jurídica) ou se serão utilizados ambos os dados.
        /// </summary>
        public enum TipoPessoa
        {
            Ambos,
            Fisica,
            Juridica
        }
    }
}
