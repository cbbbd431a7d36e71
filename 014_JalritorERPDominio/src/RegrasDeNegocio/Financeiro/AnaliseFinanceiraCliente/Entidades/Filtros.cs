using System.Collections.Generic;
using System.Runtime.Remoting;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.AnaliseFinanceiraCliente.Entidades
{
    /// <summary>
    /// Classe de filtros para a busca de análises financeiras do cliente.
    /// </summary>
    public class Filtros
    {
        /// <summary>
        /// Códigos das empresas que serão utilizados para busca da análise.
        /// </summary>
        public List<int> CodEmpresas { get; set; }
        /// <summary>
        /// Situação do cliente.
        /// </summary>
        public Enumerados.SituacaoCliente SituacaoCliente { get; set; }
        /// <summary>
        /// Número de dias para verificar clientes inadimplentes.
        /// </summary>
        public int DiasInadimplencia { get; set; }
        /// <summary>
        /// Tipo de dia (corridos ou úteis) para cálculo da tolerância de atraso dos títulos.
        /// </summary>
        public Enumerados.TipoDiasToleranciaAtrasoTitulos TipoDiasToleranciaAtrasoTitulos { get; set; }
        /// <summary>
        /// Status dos títulos a serem utilizados para filtragem.
        /// </summary>
        public Enumerados.Status Status { get; set; }
        /// <summary>
        /// Data Inicial para filtragem
        /// </summary>
        public string DataInicial { get; set; }
        /// <summary>
        /// Data Final a serem utilizados para filtragem.
        /// </summary>
        public string DataFinal { get; set; }
        /// <summary>
        /// Código de funcionário vendedor.
        /// </summary>
        public int CodFuncionario { get; set; }
        /// <summary>
        /// Tipo de pessoa (Física ou Jurídica).
        /// </summary>
        public Enumerados.TipoPessoa TipoPessoa { get; set; }
        /// <summary>
        /// Códigos dos clientes para a busca de informações financeiras.
        /// </summary>
        public List<int> CodClientes { get; set; }
    }
}
