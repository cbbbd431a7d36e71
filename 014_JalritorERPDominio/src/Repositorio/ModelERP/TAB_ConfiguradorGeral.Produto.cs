// Members of TAB_ConfiguradorGeral that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        public RegrasDeNegocio.ProdutosPrecos.ConfiguracaoAtualizarPrecosAutomaticamente AtualizarPrecosAutomaticamente { get; set; }
        public byte? BloquearAcertoEstoque { get; set; }
        public byte? DiminuirICMSProprioNotaFiscalEntradaCustoProdutos { get; set; }
        public byte? DiminuirPisCofinsNotaFiscalEntradaCustoProdutos { get; set; }
        public string EmpresasEstoqueDisponivel { get; set; }
        public string FormulaCustoReposicao { get; set; }
        public string FormulaEstoqueDisponivel { get; set; }
        public string FormulaValorComercial { get; set; }
        public byte? NaoConcederDescontoGeralItensPromocao { get; set; }
        public byte? NaoConsiderarPedidosComprasDisponivel { get; set; }
        public byte? NaoSomarIPICustoProduto { get; set; }
        public TipoGeracaoPrecoVenda TipoGeracaoPrecoVenda { get; set; }
        public byte? TipoPesquisaPeloCodigodeBarras { get; set; }
        public byte? UsarControleAgrotoxicos { get; set; }
        public byte? UsarControleVendedorGrupos { get; set; }
        public byte? UtilizarRegrasPromocoesPedidos { get; set; }
    }
}
