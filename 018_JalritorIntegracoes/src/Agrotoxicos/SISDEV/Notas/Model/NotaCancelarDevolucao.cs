namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Notas.Model
{
    /// <summary>
    /// Representa os dados de envio para cancelar uma nota de devolução.
    /// </summary>
    internal class NotaCancelarDevolucao
    {
        /// <summary>
        /// Obtém ou define o código da nota de devolução gerado no sistema da empresa.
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
        /// Obtém ou define o motivo do cancelamento.
        /// </summary>
        public string motivoCancelamento { get; set; }
    }
}
