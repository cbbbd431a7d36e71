/*
 * View model for a requisition product line. It includes product, unit and file name text and a
 * computed full group description.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Produtos.Entidades
{
	public class MV_Produtos
	{

		public int Cod { get; set; }
		public int? CodRequisicoesCompras { get; set; }
		public int? CodUsuarios { get; set; }
		public int CodProdutos { get; set; }
		public int CodProdutosGrupos { get; set; }
		public string Observacao { get; set; }
		public decimal Quantidade { get; set; }
		public string Produto { get; set; }
		public string UnidadeMedida { get; set; }
		public string NomeArquivo { get; set; }
		
		/// <summary>
		/// Each read builds a new Grupo and calls RetornaGruposDescricaoCompleta, so binding this
		/// property in a grid repeats that call for every row and every read.
		/// </summary>
		public string Grupo { get { return new RegrasDeNegocio.Produto.Grupo(null).RetornaGruposDescricaoCompleta(this.CodProdutosGrupos); } private set { } }
		public MV_Produtos() { }
	}
}
