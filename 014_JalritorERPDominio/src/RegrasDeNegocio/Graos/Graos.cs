using System;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Impostos.Cadastros;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos
{
    /// <summary>
    /// Grain rules shared by the sales tax calculation, the contracts and the inventory: the rural
    /// contributions (FETHAB, IMAFIR, IAGRO, FUNDEINFRA, FUNDERSUL, FUNDEMS, CDO) of a sale, and the sack weight the
    /// contract templates call.
    /// </summary>
    public partial class Graos
    {
        private readonly DataBaseEntities _db;

        public Graos(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The product's sack weight in kilograms, whole; 0 when the product has none or does not
        /// exist.
        /// </summary>
        public int PegaPesoSacoProduto(int codProdutos)
        {
            return ConversorHelper.Int(_db.TAB_Produtos.Where(x => x.Cod == codProdutos).Select(x => x.PesoSaco).FirstOrDefault());
        }

        /// <summary>
        /// Rates of the product's rural contributions and its sack weight (1 when the product has
        /// none, so a quantity divided by it stays as it is).
        /// </summary>
        public MV_TaxaContribuicoes RetornaTaxaContribuicoes(int codProdutos)
        {
            var taxas = (from prod in _db.TAB_Produtos
                         where prod.Cod == codProdutos
                         select new MV_TaxaContribuicoes
                         {
                             TaxaFETHAB = prod.TaxaFETHAB ?? 0,
                             TaxaIMAFIR = prod.TaxaIMAFIR ?? 0,
                             TaxaIAGRO = prod.TaxaIAGRO ?? 0,
                             TaxaFUNDEINFRA = prod.TaxaFUNDEINFRA ?? 0,
                             TaxaFUNDERSUL = prod.TaxaFUNDERSUL ?? 0,
                             TaxaFUNDEMS = prod.TaxaFUNDEMS ?? 0,
                             TaxaCDO = prod.TaxaCDO ?? 0,
                             PesoSaco = prod.PesoSaco ?? 0
                         }).FirstOrDefault() ?? new MV_TaxaContribuicoes();

            if (taxas.PesoSaco <= 0)
                taxas.PesoSaco = 1;

            return taxas;
        }

        /// <summary>
        /// Which contributions the operation type deducts or computes; a null flag counts as off.
        /// </summary>
        public MV_DescontarContribuicoes RetornaDescontarContribuicoes(int codNaturezaOperacao)
        {
            return (from nat in _db.TAB_NaturezaOperacao
                    where nat.Cod == codNaturezaOperacao
                    select new MV_DescontarContribuicoes
                    {
                        DescontarFETHAB = nat.DescontarFETHAB ?? false,
                        DescontarIMAFIR = nat.DescontarIMAFIR ?? false,
                        DescontarIAGRO = nat.DescontarIAGRO ?? false,
                        DescontarFUNDEINFRA = nat.DescontarFUNDEINFRA ?? false,
                        CalcularFUNDERSUL = nat.CalcularFUNDERSUL ?? false,
                        CalcularFUNDEMS = nat.CalcularFUNDEMS ?? false,
                        CalcularCDO = nat.CalcularCDO ?? false
                    }).FirstOrDefault() ?? new MV_DescontarContribuicoes();
        }

        /// <summary>
        /// Values of the rural contributions of one sale line. Each is computed only when the
        /// operation type turns it on: the product's rate per sack (quantity / sack weight), except
        /// FUNDEINFRA, whose rate is a percentage of the line total. Rounded to 2 places.
        /// </summary>
        public ContribuicoesRurais CalculaValorContribuicoesRurais(int codProdutos, int codEmpresas, int codNaturezaOperacao, decimal quantidade, decimal valorTotal)
        {
            var contribuicoes = new ContribuicoesRurais();

            if (codProdutos == 0 || codNaturezaOperacao == 0)
                return contribuicoes;

            var descontar = RetornaDescontarContribuicoes(codNaturezaOperacao);
            if (!(descontar.DescontarFETHAB || descontar.DescontarIMAFIR || descontar.DescontarIAGRO || descontar.DescontarFUNDEINFRA || descontar.CalcularFUNDERSUL || descontar.CalcularFUNDEMS || descontar.CalcularCDO))
                return contribuicoes;

            var taxas = RetornaTaxaContribuicoes(codProdutos);
            decimal sacas = quantidade / taxas.PesoSaco;

            if (descontar.DescontarFETHAB)
                contribuicoes.ValorFETHAB = ConversorHelper.Round(sacas * taxas.TaxaFETHAB, 2);
            if (descontar.DescontarIMAFIR)
                contribuicoes.ValorIMAFIR = ConversorHelper.Round(sacas * taxas.TaxaIMAFIR, 2);
            if (descontar.DescontarIAGRO)
                contribuicoes.ValorIAGRO = ConversorHelper.Round(sacas * taxas.TaxaIAGRO, 2);
            if (descontar.DescontarFUNDEINFRA)
                contribuicoes.ValorFUNDEINFRA = ConversorHelper.Round(valorTotal * taxas.TaxaFUNDEINFRA / 100, 2);
            if (descontar.CalcularFUNDERSUL)
                contribuicoes.ValorFUNDERSUL = ConversorHelper.Round(sacas * taxas.TaxaFUNDERSUL, 2);
            if (descontar.CalcularFUNDEMS)
                contribuicoes.ValorFUNDEMS = ConversorHelper.Round(sacas * taxas.TaxaFUNDEMS, 2);
            if (descontar.CalcularCDO)
                contribuicoes.ValorCDO = ConversorHelper.Round(sacas * taxas.TaxaCDO, 2);

            return contribuicoes;
        }
    }
}
