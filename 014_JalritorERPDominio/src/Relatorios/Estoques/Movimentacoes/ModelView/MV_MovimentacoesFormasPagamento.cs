/*
 * Holds one payment entry linked to a note through CodNotas, with a date, a value and a numeric
 * Tipo code. Its only logic is DescricaoTipo, which turns Tipo into a display label and adds Banco
 * or DescricaoCodicaoPagamento for some codes.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView
{
    [Serializable]
    public class MV_MovimentacoesFormasPagamento
    {
        /// <summary>
        /// Cache that only the DescricaoTipo getter writes, on every read.
        /// </summary>
        private string descricaoTipo;

        public int Cod { get; set; }
        public int CodNotas { get; set; }
        public byte Tipo { get; set; }
        public string Banco { get; set; }
        public string DescricaoCodicaoPagamento { get; set; }
        public string DescricaoTipo
        {
            get
            {
                // Codes 1 to 8 each set a label. Any other Tipo leaves the field untouched, so the
                // getter returns the last label it computed, or null if none was ever set.
                switch (Tipo)
                {
                    case 1:
                        descricaoTipo = "Dinheiro (" + Banco + ")";
                        break;
                    case 2:
                        descricaoTipo = "Cheque";
                        break;
                    case 3:
                        descricaoTipo = "Cartão";
                        break;
                    case 4:
                        // Tipo 4 with the condition "30 dias" gives "Boleto (30 dias)". A null,
                        // empty or whitespace condition gives plain "Boleto". Case 5 follows the
                        // same rule.
                        descricaoTipo = "Boleto" + (!string.IsNullOrWhiteSpace(DescricaoCodicaoPagamento) ? (" (" + DescricaoCodicaoPagamento + ")") : "");
                        break;
                    case 5:
                        descricaoTipo = "A Prazo" + (!string.IsNullOrWhiteSpace(DescricaoCodicaoPagamento) ? (" (" + DescricaoCodicaoPagamento + ")") : "");
                        break;
                    case 6:
                        descricaoTipo = "Crédito/Adiantamento";
                        break;
                    case 7:
                        descricaoTipo = "Devolução";
                        break;
                    case 8:
                        descricaoTipo = "Vale-presente";
                        break;
                }

                return descricaoTipo;
            }
        }
        public DateTime Data { get; set; }
        public decimal Valor { get; set; }
    }
}
