/*
 * Holds one price formation setup: ICMS, PisCofins, commission, administrative expenses and margin
 * as decimals, tied to a price type and, through nullable codes, optionally to a company, product
 * and user.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.FormacaoPreco.Entidades
{
    public class MV_FormacaoPreco
    {
        public bool Editar { get; set; }
        public int Cod { get; set; }
        public int? CodEmpresas { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public int? CodProdutos { get; set; }       
        public int? CodUsuarios { get; set; }
        public decimal ICMS { get; set; }
        public decimal PisCofins { get; set; }
        public decimal Comissao { get; set; }
        public decimal DespesasAdministrativas { get; set; }
        public decimal Margem { get; set; }
        public int OrigemCusto { get; set; }
    }
}
