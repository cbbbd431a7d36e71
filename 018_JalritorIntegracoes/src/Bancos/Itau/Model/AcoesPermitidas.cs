/*
 * Two flags sent as acoes_permitidas, and Boleto sets both to true.
 */
namespace Jalritor.Integracoes.Bancos.Itau.Model
{
    class AcoesPermitidas
    {
        public bool emitir_segunda_via { get; set; }
        public bool comandar_instrucao_alterar_dados_cobranca { get; set; }
    }
}
