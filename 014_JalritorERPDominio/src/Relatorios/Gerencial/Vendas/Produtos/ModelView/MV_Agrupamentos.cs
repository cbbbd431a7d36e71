namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Produtos.ModelView
{
    /// <summary>
    /// One line of the products panel under a group: a child group (empty Tipo) or a product
    /// ("P"). Nivel is the group's level path, which the sales query matches by prefix.
    /// </summary>
    public class MV_Agrupamentos
    {
        public string Cod { get; set; }
        public string CodPai { get; set; }
        public string CodProdutos { get; set; }
        public string Tipo { get; set; }
        public string Descricao { get; set; }
        public string Nivel { get; set; }
    }
}
