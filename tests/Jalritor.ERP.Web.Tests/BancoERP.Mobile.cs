// The rows the mobile API's invoices, pre-sale price tables and barcodes read: a product with its
// barcodes (product, grid variant, internal), a bank and a card brand, an invoice of seller 1 with
// an item, its payment forms and its settled titles, an invoice of seller 2, a cancelled invoice, three price tables (one
// inactive), the company's pre-sale configurator, and a customer in the company's city with a rule
// that assigns it one table.
using System;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Web.Tests
{
    internal static partial class BancoERP
    {
        public const string LinhaDigitavelBoleto = "00190000090123456789012345678901234567890000015000";

        public static int CodTabelaVarejo { get; private set; }
        public static int CodTabelaAtacado { get; private set; }
        public static int CodClienteComRegra { get; private set; }
        public static int CodNotaCancelada { get; private set; }

        private static void CriarMobile(DataBaseEntities db, TAB_Empresas empresa, TAB_Cidades cidade)
        {
            int codFazenda = db.TAB_Clientes.Local.Single(c => c.Descricao == "Fazenda Boa Vista").Cod;
            int codGranja = db.TAB_Clientes.Local.Single(c => c.Descricao == "Granja de Outro Vendedor").Cod;
            var produto = db.TAB_Produtos.Add(new TAB_Produtos { Descricao = "Semente de Soja", Ativo = true });
            var banco = db.TAB_Bancos.Add(new TAB_Bancos { Descricao = "Banco do Brasil", NumeroBanco = 1, CodEmpresas = empresa.Cod });
            var bandeira = db.TAB_BandeirasCartao.Add(new TAB_BandeirasCartao { Descricao = "Visa" });
            db.SaveChanges();

            // Barcodes of the product: its own and a grid variant's changed ten days ago and yesterday, and an internal code
            db.TAB_ProdutosCodigoBarra.Add(new TAB_ProdutosCodigoBarra { CodProdutos = produto.Cod, CodigoBarra = "7891000100103", Tipo = 0, DataUltimaAlteracao = DateTime.Today.AddDays(-10) });
            db.TAB_ProdutosCodigoBarra.Add(new TAB_ProdutosCodigoBarra { CodProdutos = produto.Cod, CodigoBarra = "17891000100100", Tipo = 1, DataUltimaAlteracao = DateTime.Today.AddDays(-1) });
            db.TAB_ProdutosCodigoBarra.Add(new TAB_ProdutosCodigoBarra { CodProdutos = produto.Cod, CodigoBarra = "000123", Tipo = 2, DataUltimaAlteracao = DateTime.Today.AddDays(-1) });

            // An invoice of seller 1 to the farm issued three days ago: one item (4 x 10, freight 2, discount 6), paid
            // in cash at the bank, by card, and by a bank slip; its card title and the slip's form stand for the same money
            var nota = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 9001, Situacao = "N", CodClientes = codFazenda, CodVendedor = 1, CodEmpresas = empresa.Cod, CodNaturezaOperacao = 1, DataEmissao = DateTime.Today.AddDays(-3), ValorContabil = 36m });
            var outra = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 9002, Situacao = "N", CodClientes = codGranja, CodVendedor = 2, CodEmpresas = empresa.Cod, CodNaturezaOperacao = 1, DataEmissao = DateTime.Today.AddDays(-3), ValorContabil = 10m });
            // A cancelled invoice, out of the app's lists, whose documents the tests sign
            var cancelada = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 9003, Situacao = "C", CodClientes = codFazenda, CodVendedor = 1, CodEmpresas = empresa.Cod, CodNaturezaOperacao = 1, DataEmissao = DateTime.Today.AddDays(-3), ValorContabil = 10m });
            db.SaveChanges();
            CodNotaCancelada = cancelada.Cod;
            db.TAB_NotasItens.Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 4m, ValorUnitario = 10m, ValorFrete = 2m, ValorDesconto = 6m });
            db.TAB_NotasItens.Add(new TAB_NotasItens { CodNotas = outra.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 1m, ValorUnitario = 10m });
            db.TAB_NotasFormasPagamento.Add(new TAB_NotasFormasPagamento { CodNotas = nota.Cod, Tipo = 1, Valor = 10m, CodBancos = banco.Cod });
            db.TAB_NotasFormasPagamento.Add(new TAB_NotasFormasPagamento { CodNotas = nota.Cod, Tipo = 3, Valor = 11m, CodBandeirasCartao = bandeira.Cod, Data = DateTime.Today.AddDays(27) });
            db.TAB_NotasFormasPagamento.Add(new TAB_NotasFormasPagamento { CodNotas = nota.Cod, Tipo = 4, Valor = 15m });
            db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = "9001", Sequencia = 1, CodEmpresas = empresa.Cod, CodVendedores = 1, CodClientes = codFazenda, CodNotas = nota.Cod, Valor = 15m, ValorPago = 15m, Boleto = 1, NossoNumero = "12345", LinhaDigitavel = LinhaDigitavelBoleto, CodBancos = banco.Cod, DataEmissao = DateTime.Today.AddDays(-3), DataVencimento = DateTime.Today.AddDays(30) });
            db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = "9001", Sequencia = 2, CodEmpresas = empresa.Cod, CodVendedores = 1, CodClientes = codFazenda, CodNotas = nota.Cod, Valor = 11m, ValorPago = 11m, CodBandeirasCartao = bandeira.Cod, DataEmissao = DateTime.Today.AddDays(-3), DataVencimento = DateTime.Today.AddDays(27) });

            // Price tables (the inactive one last) and the company's pre-sale configurator: slots atacado, inactive, varejo
            var varejo = db.TAB_ProdutosPrecosTipos.Add(new TAB_ProdutosPrecosTipos { Descricao = "Varejo" });
            var atacado = db.TAB_ProdutosPrecosTipos.Add(new TAB_ProdutosPrecosTipos { Descricao = "Atacado" });
            db.SaveChanges();
            var inativa = db.TAB_ProdutosPrecosTipos.Add(new TAB_ProdutosPrecosTipos { Descricao = "Tabela Antiga", Inativo = true });
            db.SaveChanges();
            CodTabelaVarejo = varejo.Cod;
            CodTabelaAtacado = atacado.Cod;
            db.TAB_PreVendaConfiguradorPrecos.Add(new TAB_PreVendaConfiguradorPrecos { CodEmpresas = empresa.Cod, CodTabelaPreco1 = atacado.Cod, CodTabelaPreco2 = inativa.Cod, CodTabelaPreco3 = varejo.Cod, CodTabelaPrecoMinimo = varejo.Cod, CodTabelaPrecoInclusaoAutomaticaProdutos = atacado.Cod });

            // A customer of seller 2 in the company's city, to whom a rule assigns the retail table
            var cooperativa = db.TAB_Clientes.Add(new TAB_Clientes { Descricao = "Cooperativa Regional", CPF = "12312312312", TipoPessoa = false, Cliente = true, Ativo = true, CodVendedores = 2, CodCidades = cidade.Cod });
            var regra = db.TAB_RegrasAtribuicaoTabelasPreco.Add(new TAB_RegrasAtribuicaoTabelasPreco { Descricao = "Cooperativas no varejo", TipoPessoa = 1 });
            db.SaveChanges();
            CodClienteComRegra = cooperativa.Cod;
            db.TAB_RegrasAtribuicaoTabelasPrecoClientes.Add(new TAB_RegrasAtribuicaoTabelasPrecoClientes { CodRegrasAtribuicaoTabelasPreco = regra.Cod, CodClientes = cooperativa.Cod });
            db.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.Add(new TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos { CodRegrasAtribuicaoTabelasPreco = regra.Cod, CodProdutosPrecosTipos = varejo.Cod });
            // The rule also names the old table, which the API user is barred from (price type 3)
            db.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.Add(new TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos { CodRegrasAtribuicaoTabelasPreco = regra.Cod, CodProdutosPrecosTipos = inativa.Cod });
            db.SaveChanges();
        }
    }
}
