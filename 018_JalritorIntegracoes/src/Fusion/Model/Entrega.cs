/*
 * Describes one order or invoice to deliver. Identifiers and dates are strings, measures are
 * decimals, and the customer and an alternate address are nested objects.
 */
namespace Jalritor.Integracoes.Fusion.Model
{
    class Entrega
    {       
        public string pedido_erp { get; set; }
        public string nf { get; set; }
        public string serie { get; set; }
        public string carga { get; set; }
        /// <summary>
        /// cubagem, valor and peso are the only numeric fields here. As non-nullable decimals they
        /// read 0 when unset, never null.
        /// </summary>
        public decimal cubagem { get; set; }
        public decimal valor { get; set; }
        public decimal peso { get; set; }
        public string codigo_erp_filial_fat { get; set; }
        public string codigo_erp_filial_log { get; set; }
        public string codigo_erp_filial_digit { get; set; }
        public string pedido_orig { get; set; }
        public string pedido_cod_rota_erp { get; set; }
        public string pedido_descricao_rota { get; set; }
        public string vendedor_erp { get; set; }
        public string dt_pedido { get; set; }
        public string ent_ou_serv { get; set; }
        public string obs { get; set; }
        public string dt_list_nf { get; set; }
        public string status { get; set; }

        public Cliente cliente { get; set; }

        /// <summary>
        /// This is separate from the address fields inside cliente. Nothing here sets it, so it
        /// stays null unless assigned.
        /// </summary>
        public EntregaEnd entrega_end_alt { get; set; }

    }
}
