/*
 * Holds the financial origin codes as a nested enum with fixed integer values, from 0 to 3.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro
{
    public class Enumerados
    {
        public enum Origem : int
        {
            AdiantamentosEmprestimos = 0
            , Pedidos = 1
            , PreVendas = 2
            , Outros = 3
        }
    }
}
