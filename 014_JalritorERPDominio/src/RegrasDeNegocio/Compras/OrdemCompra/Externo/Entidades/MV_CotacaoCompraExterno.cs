/*
 * Groups the header data a supplier sees on an external quotation: the requesting company, the
 * supplier, the buyer and observations.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Externo.Entidades
{
    public class MV_CotacaoCompraExterno
    {
        public MV_CotacaoCompraExterno()
        {
            // Both parties start as empty objects, so callers can set their fields without null
            // checks.
            this.EmpresaSolicitante = new FornecedorEmpresa();
            this.Fornecedor = new FornecedorEmpresa();
        }

        public FornecedorEmpresa EmpresaSolicitante { get; set; }
        public FornecedorEmpresa Fornecedor { get; set; }
        public string Comprador { get; set; }
        public string Observacoes { get; set; }
    }

    /// <summary>
    /// FornecedorEmpresa holds identification, address and phone strings and serves for either
    /// party.
    /// </summary>
    public class FornecedorEmpresa
    {
        public string RazaoSocial { get; set; }
        public string CNPJ { get; set; }
        public string Endereco { get; set; }
        public string Cidade { get; set; }
        public string UF { get; set; }
        public string CEP { get; set; }
        public string Fone { get; set; }
    }
}
