/*
 * Body for the cancellation POST: the client number and the fixed modalidade 1.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    class DadosBoletoCancelamento
    {
        public int numeroCliente { get; set; }
        public int codigoModalidade { get; set; }
    }
}
