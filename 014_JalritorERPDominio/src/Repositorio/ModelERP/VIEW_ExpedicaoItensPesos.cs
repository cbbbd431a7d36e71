/*
 * Plain settable record that holds nullable gross and net weights, keyed by CodEmpresas and
 * CodExpedicaoItens, with an optional product code.
 */
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_ExpedicaoItensPesos
    {
        public VIEW_ExpedicaoItensPesos()
        {

        }

        /// <summary>
        /// Because the weights are nullable, a missing weight stays null instead of reading as
        /// zero.
        /// </summary>
        public Nullable<decimal> PesoBruto { get; set; }

        public Nullable<decimal> PesoLiquido { get; set; }

        public int CodEmpresas { get; set; }

        public int CodExpedicaoItens { get; set; }

        public Nullable<int> CodProdutos { get; set; }
    }
}
