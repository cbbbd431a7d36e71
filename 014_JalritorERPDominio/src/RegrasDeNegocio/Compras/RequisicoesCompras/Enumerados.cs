/*
 * Holds the date-field choice for requisition filters. Description attributes carry the display
 * labels, and the explicit values fix the numbers 1 and 2.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras
{
    public class Enumerados
    {
        public enum TipoData
        {
            [Description("Data Requisição")]
            DataRequisicao = 1,
            [Description("Data Desejada")]
            DataDesejada = 2
        }
    }
}
