namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    /// <summary>
    /// Determina os estados do envio e processamente do estoque fisco.
    /// </summary>
    public enum StatusEnvioMapaResumo
    {
        /// <summary>
        /// Obtém todos os status.
        /// </summary>
        Todos = -1,

        /// <summary>
        /// Novo envio esta aguardando ser enviando para o Fisco.
        /// </summary>
        Aguardando = 0,

        /// <summary>
        /// Envio foi efetuado para o Fisco e está aguardando uma resposta.
        /// </summary>
        Enviado = 1,

        /// <summary>
        /// Envio não teve resposta ou estorno em detrimento de problemas inesperados relacionados ao fisco.
        /// </summary>
        Erro = 2,

        /// <summary>
        /// Envio foi validado e autorizado pelo fisco.
        /// </summary>
        Validado = 3,
    }
}
