// The repository's shared enumerations, named by the future-delivery report
// (Relatorios/Estoques/CompraVendaEntregaFutura) through `using static ...Enumeradores.Enumeradores`.
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.Enumeradores
{
    public class Enumeradores
    {
        /// <summary>
        /// The kind of a movement of a future-delivery purchase or sale, told by the nature of the
        /// movement's note: a delivery (remessa) of the goods, a delivery returned, or the balance
        /// not yet delivered returned (which lowers the quantity still pending).
        /// </summary>
        public enum TIPOMOVIMENTO
        {
            [Description("Outros")]
            Outros = 0,

            [Description("Devolução de remessa")]
            Entrada = 1,

            [Description("Remessa")]
            Saida = 2,

            [Description("Devolução do saldo pendente")]
            Pendente = 3
        }
    }
}
