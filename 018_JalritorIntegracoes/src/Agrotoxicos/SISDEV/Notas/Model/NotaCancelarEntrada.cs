namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Notas.Model
{
    /// <summary>
    /// Representa os dados de envio para cancelar uma nota de entrada.
    /// </summary>
    internal class NotaCancelarEntrada
    {
        /// <summary>
        /// Obtém ou define o código da nota de entrada gerado no sistema da empresa.
        /// </summary>
        public long codLancamentoUsuario { get; set; }

        /// <summary>
        /// Obtém ou define o Cnpj da empresa.
        /// </summary>
        public string cnpjRevenda { get; set; }

        /// <summary>
        /// Obtém ou define o hash da empresa.
        /// </summary>
        public string hashRevenda { get; set; }

        /// <summary>
        /// Obtém ou define um valor indicando se a origem da nota é um armazenador.
        /// </summary>
        public bool origemArmazenador { get; set; }

        /// <summary>
        /// Obtém ou define o motivo do cancelamento.
        /// </summary>
        public string motivoCancelamento { get; set; }
    }
}
