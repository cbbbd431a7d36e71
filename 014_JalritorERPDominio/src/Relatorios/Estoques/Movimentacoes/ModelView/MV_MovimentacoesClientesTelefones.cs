/*
 * Pairs a CodClientes key with one Telefone string, with no logic.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    public class MV_MovimentacoesClientesTelefones
    {
        public int CodClientes { get; set; }
        public string Telefone { get; set; }
    }
}
