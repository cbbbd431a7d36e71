/*
 * Holds one sale line for the tax rules: company, product, lot, net quantity, unit prices,
 * discounts, surcharge, freight and import values. Totals are not stored but computed from
 * quantity and unit price each time they are read.
 */
using System;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades
{

    public class ItemVenda
    {
        public int CodChave { get; set; }

        public int CodEmpresa { get; set; }

        public int CodProduto { get; set; }

        public bool Servico { get; set; }
    
        public string Lote { get; set; }

        public decimal QuantidadeLiquida { get; set; }

        /// <summary>
        /// Backing field for ValorUnitario, starting at zero. It is written only through the
        /// setter, so every stored value has passed through the rounding call there.
        /// </summary>
        private decimal _ValorUnitario = 0;

        public decimal ValorUnitario
        {
            get { return _ValorUnitario; }
            // Every assignment goes through ConversorHelper.Round(value, 8), so a read can return
            // a value that differs from what was assigned.
            set { _ValorUnitario = ConversorHelper.Round(value, 8); }
        }

        private decimal _ValorUnitarioOriginal = 0;

        public decimal ValorUnitarioOriginal
        {
            get { return _ValorUnitarioOriginal; }
            // Same pattern as ValorUnitario, but with precision 5 passed to ConversorHelper.Round.
            set { _ValorUnitarioOriginal = ConversorHelper.Round(value, 5); }
        }

        public decimal ValorDesconto { get; set; }

        public decimal ValorAcrescimo { get; set; }

        public decimal ValorFrete { get; set; }

        public decimal ValorII { get; set; }

    
        public int CodRegraICMSInformada { get; set;}

        public decimal CustoReposicao { get; set; }


        public decimal ValorTotal
        {
            // Left unrounded: quantity 3 and unit price 1.5 give 4.5, and any precision kept in
            // ValorUnitario carries into the total.
            get { return this.QuantidadeLiquida * this.ValorUnitario; }
        }

        public decimal ValorTotalOriginal
        {
            get
            {
                // Unlike ValorTotal, this product is passed to Round with 2. For example, quantity
                // 3 at 0.33333 gives 0.99999 before rounding.
                return Evvavex.Util.ConversorHelper.Round(this.QuantidadeLiquida * this.ValorUnitarioOriginal, 2);
            }
        }

        public decimal ValorDescontoOriginal { get; set; }

        public decimal ValorDescontoUnitario { get; set; }

        public decimal PercentualDesconto { get; set; }

        /// <summary>
        /// Nullable, unlike ValorDescontoUnitario, so callers must handle the case where no value
        /// was set.
        /// </summary>
        public decimal? ValorAcrescimoUnitario { get; set; } 

        public decimal PercentualDescontoRegraPromocao { get; set; }

        public decimal ValorDescontoUnitarioRegraPromocao { get; set; }


        public int CodVenda { get; set; }

        public Int32? CodUsuarios { get; set; }
        public Int32? CodRegrasPromocoes { get; set; }

    }
}
