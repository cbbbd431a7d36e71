/*
 * One movement line that works out its own commission. The tipoAnalise field picks whether broker
 * or seller settings apply. Entrega, DevolucaoEntrega and ComissaoNatureza decide whether the
 * quantity counts as delivered or returned. GeraValorComissao turns that into a signed amount, so
 * returned movements offset delivered ones when summed.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ContratosComissaoCorretora.ModelView
{
    public class MV_Movimento
    {
        /// <summary>
        /// Must be set before any derived property is read; with any value other than Corretora or
        /// Vendedor, the type and rate are 0 and the commission is 0.
        /// </summary>
        public TipoAnalise tipoAnalise;

        private int pesosaco;

        public int CodEmpresas { get; set; }
        public int CodClientesCorretora { get; set; }
        /// <summary>
        /// Vendedor é cliente com determinado cadastro
        /// </summary>
        public int CodVendedores { get; set; }
        public DateTime? Data { get; set; }
        public int Quantidade { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorICMS { get; set; }

        public int CodContratosGraos { get; set; }
        public int CodContratosGraosCPR { get; set; }
        public string Situacao { get; set; }
        public int Entrega { get; set; }
        public int DevolucaoEntrega { get; set; }
        /// <summary>
        /// Never less than 1, which keeps the per-bag division in GeraValorComissao from dividing
        /// by zero.
        /// </summary>
        public int PesoSaco {
            get
            {
                if (pesosaco.Int() > 0)
                    return pesosaco;
                else
                    return 1;
            }
            set
            {
                pesosaco = value;
            }
        }
        public int TipoComissaoCorretora { get; set; }
        public decimal ComissaoCorretora { get; set; }
        public int TipoComissaoVendedor { get; set; }
        public decimal ComissaoVendedor { get; set; }
        public int ComissaoNatureza { get; set; } //1-REAL/2-DEVOLUÇÃO REAL/3-FUTURO
        public int TipoComissaoContrato
        {
            get
            {
                int tipoComissao = 0;

                if (tipoAnalise == TipoAnalise.Corretora)
                    tipoComissao = TipoComissaoCorretora;
                else if (tipoAnalise == TipoAnalise.Vendedor)
                    tipoComissao = TipoComissaoVendedor;

                return tipoComissao;
            }
        }

        public decimal ComissaoContrato
        {
            get
            {
                decimal comissao = 0;

                if (tipoAnalise == TipoAnalise.Corretora)
                    comissao = ComissaoCorretora;
                else if (tipoAnalise == TipoAnalise.Vendedor)
                    comissao = ComissaoVendedor;

                return comissao;
            }
        }

        /// <summary>
        /// Counts only real deliveries (natureza 1); natureza 3 (future) never counts as delivered
        /// or returned.
        /// </summary>
        public int QuantidadeEntregue
        {
            get
            {
                if (Entrega == 1 && ComissaoNatureza == 1)
                    return Quantidade;

                return 0;
            }
        }

        public int QuantidadeDevolvida
        {
            get
            {
                if (DevolucaoEntrega == 1 && ComissaoNatureza == 2)
                    return Quantidade;

                return 0;
            }
        }

        /// <summary>
        /// Commission by value (type 0) uses the value net of ICMS, and by quantity uses the gross
        /// value; movements with nothing delivered or returned are worth 0.
        /// </summary>
        public decimal ValorContrato
        {
            get
            {
                if (QuantidadeEntregue > 0 || QuantidadeDevolvida > 0)
                {
                    if (TipoComissaoContrato == 0)
                        return Valor - ValorICMS;
                    else
                        return Valor;
                }
                else
                    return 0;
            }
        }

        public decimal ValorComissao
        {
            get
            {
                decimal valor = 0;

                valor = GeraValorComissao();

                return valor;
            }
        }

        private decimal GeraValorComissao()
        {
            decimal valorComissao = 0;

            // Needs a quantity that counts and a positive rate; otherwise the commission stays 0.
            if ((QuantidadeEntregue > 0 || QuantidadeDevolvida > 0) && ComissaoContrato > 0)
            {
                //por Valor
                if (TipoComissaoContrato == 0)
                {
                    // Example: Valor 10000, ICMS 1200, rate 2 gives 8800 × 2 / 100 = 176.
                    valorComissao = (ValorContrato * ComissaoContrato / 100).Round();
                }
                else
                {
                    // Quantity is turned into bags and then multiplied by the rate per bag, for
                    // example 6000 / 60 × 0.5 = 50, then rounded.
                    valorComissao = ((decimal)(QuantidadeEntregue + QuantidadeDevolvida) / PesoSaco * ComissaoContrato).Round();
                }

                // Returns produce a negative commission, for example -50 for the same figures.
                if (QuantidadeDevolvida > 0)
                    valorComissao *= -1;
            }

            return valorComissao;
        }
    }
}
