/*
 * Computes the taxes for each item of a sale. The public CalcularImpostos spreads the sale's
 * global discount, surcharge and freight over its items in proportion to each item's total, adds
 * each item's own promotion and discount amounts, and builds a list of ItemVenda records. It
 * passes that list to a private overload, which loads company, customer, operation, product, ICMS,
 * PIS/COFINS and configuration data into the shared Venda object and hands it to CalculoImposto.
 * Before the discount is spread, CalculaDiferencaDesconto does one dry run to find the rounding
 * remainder, and the real pass hands that remainder out one cent at a time.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Impostos;
using Jalritor.Impostos.Impostos;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos
{
    using ItemVenda = Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades.ItemVenda;

    public partial class CalculoImpostos
    {
        /// <summary>
        /// Database context used by the loader methods and by Graos; RateiaDesconto also reads
        /// ConfGeral from it, and the private overload reads the session user.
        /// </summary>
        protected DataBaseEntities db;


        /// <summary>
        /// Tax input object created in the constructor; the private overload sets its properties on
        /// each call and passes it to CalculoImposto.
        /// </summary>
        private Jalritor.Impostos.Impostos.Venda Venda;


       /// <summary>
       /// Source of the rural contributions value, which is computed from the first item of the
       /// sale.
       /// </summary>
       private Graos.Graos graos;
        public CalculoImpostos(DataBaseEntities db)
        {
            this.db = db;
            this.graos = new Graos.Graos(db);
            this.Venda = new Jalritor.Impostos.Impostos.Venda();
        }


        public List<ProdutoImposto> CalcularImpostos(Entidades.Venda venda)
        {
            // Base for the proportional surcharge and freight shares. If it is zero and a global
            // surcharge or freight is set, the decimal division on a non-last item throws
            // DivideByZeroException.
            decimal totalVenda = venda.ItensVenda.Sum(x => x.ValorTotal);
            // Running sums of the rounded shares, so the last item can take the exact remainder of
            // each global value.
            decimal valorRateioDescontoAcumulado = 0,
                valorRateioFreteAcumulado = 0,
                valorRateioAcrescimoAcumulado = 0;

            bool ultimoItemLista = false;
            // Cents left over after rounding; RateiaDesconto reduces it by 0.01 each time it adds
            // a cent to an item.
            decimal valorDiferencaDesconto = CalculaDiferencaDesconto(venda);

            List<ItemVenda> itensVenda = new List<ItemVenda>();

            foreach (var produto in venda.ItensVenda)
            {
                // IndexOf returns the first match, so an item listed twice sets the flag at its
                // first position, and the flag is never reset once it is set.
                if (venda.ItensVenda.IndexOf(produto) == venda.ItensVenda.Count - 1) ultimoItemLista = true;

                // The surcharge starts as the item's own unit surcharge and is kept as is when
                // there is no global surcharge.
                decimal valorRateioDesconto = 0,
                    valorRateioFrete = 0,
                    valorRateioFreteItem = produto.ValorAcrescimoUnitario ?? 0.00m;

                this.RateiaDesconto(ultimoItemLista, false, totalVenda, venda.valorDescontoGlobal, ref valorRateioDesconto, ref valorRateioDescontoAcumulado, ref valorDiferencaDesconto, produto, venda);

                // Percent promotion, for example a total of 200 at 5% gives 10.00.
                decimal descontoRegraPromoção = (Evvavex.Util.ConversorHelper.Round(produto.ValorTotal * (produto.PercentualDescontoRegraPromocao / 100), 2));
                valorRateioDesconto += descontoRegraPromoção;
                // The unit promotion discount is multiplied by quantity only when the quantity is
                // positive, for example 3 × 1.50 gives 4.50; otherwise the unit value is used
                // once.
                valorRateioDesconto += Evvavex.Util.ConversorHelper.Round(produto.QuantidadeLiquida > 0 ? produto.QuantidadeLiquida * produto.ValorDescontoUnitarioRegraPromocao : produto.ValorDescontoUnitarioRegraPromocao, 2);

                // The percent discount is applied after the promotion, on the original total when
                // it is set. For example 200 original, 10 promotion and 10% give 19.00.
                if (produto.ValorTotalOriginal > 0.0m)
                    valorRateioDesconto += Evvavex.Util.ConversorHelper.Round(((produto.ValorTotalOriginal - descontoRegraPromoção) * (produto.PercentualDesconto / 100)), 2);
                else
                    valorRateioDesconto += Evvavex.Util.ConversorHelper.Round(((produto.ValorTotal - descontoRegraPromoção) * (produto.PercentualDesconto / 100)), 2);


                valorRateioDesconto += Evvavex.Util.ConversorHelper.Round(produto.QuantidadeLiquida > 0 ? produto.QuantidadeLiquida * produto.ValorDescontoUnitario : produto.ValorDescontoUnitario, 2);

                if (venda.valorAcrescimoGlobal > 0.0m)
                {
                    if (ultimoItemLista)
                    {
                        // The last item takes the global surcharge minus what earlier items
                        // received, so the shares add up exactly.
                        valorRateioFreteItem = venda.valorAcrescimoGlobal - valorRateioAcrescimoAcumulado;
                    }
                    else
                    {
                        // For example a surcharge of 10 on an item worth 30 out of 90 gives 3.33.
                        valorRateioFreteItem = Evvavex.Util.ConversorHelper.Round(venda.valorAcrescimoGlobal * (produto.ValorTotal / totalVenda), 2);
                        valorRateioAcrescimoAcumulado += valorRateioFreteItem;
                    }

                    if (valorRateioFreteItem < 0) valorRateioFreteItem = 0;

                    // Rounding up on earlier items can push the sum over the global value; the
                    // excess is removed from this item's share.
                    if (valorRateioAcrescimoAcumulado > venda.valorAcrescimoGlobal)
                    {
                        valorRateioFreteItem -= valorRateioAcrescimoAcumulado - venda.valorAcrescimoGlobal;
                        valorRateioAcrescimoAcumulado = venda.valorAcrescimoGlobal;
                    }
                }

                // Freight is spread with the same remainder and overshoot rules as the surcharge.
                if (venda.valorFreteGlobal > 0.0m)
                {
                    if (ultimoItemLista)
                    {
                        valorRateioFrete = (venda.valorFreteGlobal - valorRateioFreteAcumulado);
                    }
                    else
                    {
                        valorRateioFrete = Evvavex.Util.ConversorHelper.Round(venda.valorFreteGlobal * (produto.ValorTotal / totalVenda), 2);
                        valorRateioFreteAcumulado += valorRateioFrete;
                    }

                    if (valorRateioFrete < 0) valorRateioFrete = 0;

                    if (valorRateioFreteAcumulado > venda.valorFreteGlobal)
                    {
                        valorRateioFrete -= valorRateioFreteAcumulado - venda.valorFreteGlobal;
                        valorRateioFreteAcumulado = venda.valorFreteGlobal;
                    }
                }

                // An item with no company (0 or less) takes the sale's company.
                itensVenda.Add(new ItemVenda { CodChave = produto.CodChave, CodEmpresa = produto.CodEmpresa > 0 ? produto.CodEmpresa : venda.CodEmpresas, CodProduto = produto.CodProduto, Servico = produto.Servico, Lote = produto.Lote, QuantidadeLiquida = produto.QuantidadeLiquida, ValorUnitario = produto.ValorUnitario, ValorDesconto = valorRateioDesconto, ValorAcrescimo = valorRateioFreteItem, ValorFrete = valorRateioFrete, CustoReposicao = produto.CustoReposicao });
            }

            List<ProdutoImposto> produtoImpostos;

            // An empty list skips the overload, which would otherwise throw on empty input.
            if (itensVenda.Count > 0)
            {
                produtoImpostos = this.CalcularImpostos(venda.CodClientes, venda.CodClientesInscricoes, 0, venda.CodNaturezaOperacao, false, itensVenda, 0, 0);
            }
            else
            {
                produtoImpostos = new List<ProdutoImposto>();
            }

            return produtoImpostos;
        }
        /// <summary>
        /// Sempre retorna 0 caso não tenha sido informado desconto global
        /// </summary>
        private decimal CalculaDiferencaDesconto(Entidades.Venda venda)
        {

            // Only a global discount of exactly zero returns early. A negative one runs the loop,
            // but RateiaDesconto assigns nothing, so the global value itself is returned.
            if (venda.valorDescontoGlobal == 0)
            {
                return 0;
            }

            bool ultimoItemLista = false;
            decimal valorRateioDesconto = 0,
                valorRateioDescontoAcumulado = 0,
                valorDiferencaDesconto = 0,
                totalVenda = venda.ItensVenda.Sum(x => x.ValorTotal);

            foreach (var produto in venda.ItensVenda)
            {
                if (venda.ItensVenda.IndexOf(produto) == venda.ItensVenda.Count - 1) ultimoItemLista = true;
                // Dry run: true stops the cent adjustment and the last-item remainder, so the
                // accumulated total is just the sum of the rounded proportional shares.
                this.RateiaDesconto(ultimoItemLista, true, totalVenda, venda.valorDescontoGlobal, ref valorRateioDesconto, ref valorRateioDescontoAcumulado, ref valorDiferencaDesconto, produto, venda);
            }

            // For example, 10.00 spread over three equal items gives 3.33 each, so 9.99 is
            // accumulated and the difference is 0.01.
            valorDiferencaDesconto = Evvavex.Util.ConversorHelper.Decimal(venda.valorDescontoGlobal - valorRateioDescontoAcumulado);

            return valorDiferencaDesconto;
        }
        /// <summary>
        /// Rateia o valor desconto dos impostos dos itens de venda
        /// </summary>
        private void RateiaDesconto(bool ultimoItemLista, bool calcularDiferencaDesconto, decimal valorTotalProdutos, decimal valorDescontoGlobal, ref decimal valorDescontoItem, ref decimal valorDescontoAcumulado, ref decimal valorDiferencaDesconto, ItemVenda itemVenda, Entidades.Venda venda)
        {
            // A setting of 0 gives every item a share of the global discount, and 1 excludes items
            // that have a promotion rule. Any other value gives no share to any item.
            var ConfGeralNaoConcederDescontoGeralItensPromocao = this.db.ConfGeral.NaoConcederDescontoGeralItensPromocao;
            decimal promocaoTotal = 0, descontoTotal = 0;
            // Totals every item's promotion and discount without rounding, to find the net base.
            // This runs again for each item.
            foreach (var item in venda.ItensVenda)
            {
                var promocao = item.ValorDescontoUnitarioRegraPromocao * item.QuantidadeLiquida + ((item.ValorTotal) * (item.PercentualDescontoRegraPromocao / 100));
                promocaoTotal += promocao;

                var desconto = item.ValorDescontoUnitario * item.QuantidadeLiquida + ((item.ValorTotal - promocao) * (item.PercentualDesconto / 100));
                descontoTotal += desconto;
            }
            var valorTotalCalculo = valorTotalProdutos - descontoTotal - promocaoTotal;

            // Reset so an item that does not qualify gets no share.
            valorDescontoItem = 0;

            if (valorDescontoGlobal > 0 && (ConfGeralNaoConcederDescontoGeralItensPromocao == 0 || (ConfGeralNaoConcederDescontoGeralItensPromocao == 1 && itemVenda.CodRegrasPromocoes == 0)))
            {
                var valorTotalItem = itemVenda.ValorTotal;
                var valorDescontoItemOriginal = itemVenda.ValorDescontoOriginal;
                var promocao = itemVenda.ValorDescontoUnitarioRegraPromocao * itemVenda.QuantidadeLiquida + ((valorTotalItem) * (itemVenda.PercentualDescontoRegraPromocao / 100));
                var desconto = itemVenda.ValorDescontoUnitario * itemVenda.QuantidadeLiquida + ((valorTotalItem - promocao) * (itemVenda.PercentualDesconto / 100));
                var descontoCalculo = desconto + promocao;

                // Share of the net base. For example, a global discount of 10 on an item net of 40
                // out of 120 gives 3.33; a zero base throws.
                valorDescontoItem = Evvavex.Util.ConversorHelper.Round(valorDescontoGlobal * (((valorTotalItem - descontoCalculo)) / valorTotalCalculo), 2);

                // A stored original discount replaces the proportional share.
                if (valorDescontoItemOriginal > 0)
                {
                    valorDescontoItem = valorDescontoItemOriginal;
                }

                if (!calcularDiferencaDesconto)
                {
                    // With a difference of 0.02, the first two qualifying items each get one extra
                    // cent.
                    if (valorDiferencaDesconto >= 0.01m)
                    {
                        valorDescontoItem = valorDescontoItem + 0.01m;
                        valorDiferencaDesconto = valorDiferencaDesconto - 0.01m;
                    }
                }


                if (ultimoItemLista)
                {
                    if (!calcularDiferencaDesconto)
                    {
                        // The last item absorbs the rest of the global discount. If the settings
                        // exclude it, this branch is not reached and no item takes the remainder.
                        valorDescontoItem = valorDescontoGlobal - valorDescontoAcumulado;
                    }

                    valorDescontoAcumulado += valorDescontoItem;
                }
                else
                {
                    valorDescontoAcumulado += valorDescontoItem;
                }

                // The accumulator has already taken the unclamped value before this clamp.
                if (valorDescontoItem < 0) valorDescontoItem = 0;

                if (valorDescontoAcumulado > valorDescontoGlobal)
                {
                    valorDescontoItem -= (valorDescontoAcumulado - valorDescontoGlobal);
                    valorDescontoAcumulado = valorDescontoGlobal;
                }
            }
        }

        private List<ProdutoImposto> CalcularImpostos(int codClientes, int codClientesIncricao, int codCidadesIncidenciaISSQN, int codNaturezaOperacao, bool vendaInterestadualRetiradaPresencial, List<ItemVenda> itensVenda, decimal valorDespesasAcessorias, decimal valorOutrasDeducoesNFSe)
        {
            // A sale with no items or no operation nature is rejected before any data is loaded.
            if (itensVenda == null || itensVenda.Count == 0) throw new RegraDeNegocioException("Itens não informado para calcular os impostos.");
            if (codNaturezaOperacao == 0) throw new RegraDeNegocioException("Natureza de operação não informada para calcular os impostos.");

            this.Venda.CodigoClientePortal = db.SessionUser.CodigoCliente;
            this.Venda.CodCidadeIBGEIncidenciaISSQN = codCidadesIncidenciaISSQN;
            // The invoice model comes from the numbering setup of the first item's company. The
            // ISSQN rate is loaded for "NFS" sales that include service items, and it falls back
            // to 0 when the city is missing or has no rate.
            this.Venda.ModeloNF = ConfiguradorNumeracoesHelper.RetornaConfiguradorNumeracoes(db, itensVenda.First().CodEmpresa, codNaturezaOperacao).Modelo;
            if (this.Venda.ModeloNF.Equals("NFS") && itensVenda.Where(x => x.Servico).Any())
                Venda.AliquotaIncidenciaISSQN = db.TAB_Cidades.Where(cid => cid.Cod == codCidadesIncidenciaISSQN).Select(cid => cid.AliquotaISSQN).FirstOrDefault() ?? 0;
            Venda.VendaInterestadualRetiradaPresencial = vendaInterestadualRetiradaPresencial;
            Venda.ValorDespesasAcessorias = valorDespesasAcessorias;
            Venda.ValorOutrasDeducoesNFSE = valorOutrasDeducoesNFSe;

            this.CarregarDadosEmpresa(itensVenda.Select(x => x.CodEmpresa).ToList());
            this.CarregarDadosCliente(codClientes, codClientesIncricao);
            this.CarregarDadosCidadeInscidenciaISSQN(codCidadesIncidenciaISSQN);
            int codClientesRegimeTributario;
            // The regime read with the operation nature is needed by the product loader, so this
            // order must be kept.
            this.CarregarDadosNaturezaOperacao(codNaturezaOperacao, out codClientesRegimeTributario);
            this.CarregarDadosProdutos(codClientesRegimeTributario, itensVenda);
            this.CarregarDadosProdutosICMS(itensVenda);
            this.CarregarDadosICMSInterestadual();
            this.CarregarDadosRegrasICMS(itensVenda);
            this.CarregarDadosRegrasPisCofins(itensVenda);
            this.CarregarDadosRegrasPisCofinsRetencao(itensVenda);
            this.CarregarDadosConfiguracoes();
            this.CarregarDadosConfiguracaoFCP();
            this.CarregarDadosItensVenda(itensVenda);

            // Rural contributions use only the first item's product, quantity and total.
            Venda.ContribuicoesRurais = graos.CalculaValorContribuicoesRurais(itensVenda.First().CodProduto, itensVenda.First().CodEmpresa, codNaturezaOperacao, itensVenda.First().QuantidadeLiquida, itensVenda.First().ValorTotal);

            List<ProdutoImposto> produtoImpostos;
            try
            {
                produtoImpostos = new CalculoImposto(Venda).Calcular();
            }
            catch (Exception e)
            {
                // Any failure is rethrown as a business-rule exception that carries the message
                // and the inner exception of the original error, but not the original exception
                // itself.
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
            return produtoImpostos;
        }
    }
}
