/*
 * Builds the report's aggregate lists from the already loaded listaMovimentacoesItens. Products,
 * clients and salespeople are grouped and totalled, and the product summary copies items one to
 * one. Each method stores its result in a class field. The product, client and salesperson loaders
 * check filtros first and store an empty list when their option is off, so consumers see no rows
 * rather than null. listaMovimentacoesItens must be filled before any of these run.
 */
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        #region Metodos 

        #region Private 

        private void CarregaMovimentacoesProdutos()
        {
            // Any analysis other than "P" leaves the product list empty.
            if (filtros.Analise != "P")
            {
                listaMovimentacoesProdutos = new List<MV_MovimentacoesProdutos>();
                return;
            }
            // The key has seven fields, so items of one CodProdutos that differ in, say, Categoria
            // become separate rows. A null CodProdutos becomes 0, and null quantities count as 0:
            // items with quantities 3 and null total 3.
            var listaAgrupada = listaMovimentacoesItens.GroupBy(it => new { it.CodProdutos, it.Produto, it.NCM, it.GrupoSimilaridade, it.Referencia, it.UnidadeVenda, it.Categoria }).OrderBy(g => g.Key.Produto).Select(g => new MV_MovimentacoesProdutos()
            {
                CodProdutos = g.Key.CodProdutos.GetValueOrDefault(),
                Produto = g.Key.Produto,
                NCM = g.Key.NCM,
                GrupoSimilaridade = g.Key.GrupoSimilaridade,
                Unidade = g.Key.UnidadeVenda,
                Referencia = g.Key.Referencia,
                Quantidade = g.Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                Valor = g.Sum(x => x.ValorTotal),
                Categoria = g.Key.Categoria
            });

            listaMovimentacoesProdutos = listaAgrupada.ToList();
        }

        /// <summary>
        /// Returns client codes paired with phone text, or an empty list when
        /// MostrarTelefoneCliente is off.
        /// </summary>
        private List<MV_MovimentacoesClientesTelefones> RetornaTelefonesClientes()
        {
            //-- Não retorna telefone dos clientes se a opção de mostrar telefone estiver desmarcada
            List<MV_MovimentacoesClientesTelefones> clientesTelefones = new List<MV_MovimentacoesClientesTelefones>();
            if (filtros.MostrarTelefoneCliente)
            {
                // Distinct keeps each client once, so the phone lookup runs only once per client.
                List<int> listaCodClientes = listaMovimentacoesItens.Select(x => x.CodClientes).Distinct().ToList();

                //-- Filtro os clientes pelo código para retornar os erros antes de chamar a função
                var erps = _db.TAB_Clientes.Where(cli => listaCodClientes.Contains(cli.Cod)).Select(cli => new MV_MovimentacoesClientesTelefones()
                {
                    CodClientes = cli.Cod,
                    Telefone = _db.FUN_TelefoneCliente(cli.Cod, 0)
                }).ToList();

                // Only clients found in TAB_Clientes get an entry; others later get a null
                // Telefone.
                return erps;
            }

            return clientesTelefones;
        }

        /// <summary>
        /// Groups the items by client for analysis "C", attaching phones and totals.
        /// </summary>
        private void CarregaMovimentacoesClientes()
        {
            //-- Só preenchemos a lista dos clientes se for a análise de clientes
            if (filtros.Analise != "C")
            {
                listaMovimentacoesClientes = new List<MV_MovimentacoesClientes>();
                return;
            }

            // Phones are fetched once before grouping, so each group's lookup searches this
            // in-memory list.
            var listaClientesTelefones = RetornaTelefonesClientes();

            // Address and city are part of the key, so a client appearing with two different
            // addresses yields two rows. The phone is the first match, or null when there is none.
            var listaAgrupada = listaMovimentacoesItens
                            .GroupBy(it => new { it.CodClientes, it.Cliente, it.CPFCNPJ, it.Cidade, it.EnderecoCliente })
                            .OrderBy(g => g.Key.Cliente)
                            .Select(g => new MV_MovimentacoesClientes()
                            {
                                CodClientes = g.Key.CodClientes,
                                Cliente = g.Key.Cliente,
                                CPFCNPJ = Evvavex.Util.FormatHelper.CPF_CNPJ(g.Key.CPFCNPJ),
                                Endereco = g.Key.EnderecoCliente,
                                Cidade = g.Key.Cidade,
                                Telefone = listaClientesTelefones.Where(x => x.CodClientes == g.Key.CodClientes).Select(x => x.Telefone).FirstOrDefault(),
                                Quantidade = g.Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                                Valor = g.Sum(x => x.ValorTotal)
                            });

            //-- Ordenação dos clientes
            if (filtros.Ordem == "C") listaAgrupada = listaAgrupada.OrderBy(x => x.Cliente);
            // "C" reorders by name and "V" by value, highest first; any other Ordem keeps the name
            // order set above.
            if (filtros.Ordem == "V") listaAgrupada = listaAgrupada.OrderByDescending(x => x.Valor);

            listaMovimentacoesClientes = listaAgrupada.ToList();
        }

        private void CarregaMovimentacoesResumoProdutos()
        {
            // One row per item, with no grouping and no filter check, so this list is always
            // rebuilt.
            var movimentacoes = listaMovimentacoesItens.Select(it => new MV_MovimentacoesResumoProdutos()
            {
                CodProdutos = it.CodProdutos,
                Produto = it.Produto,
                ProdutoGradeLote = it.ProdutoGradeLote,
                NCM = it.NCM,
                TemLoteGrade = it.TemLoteGrade,
                TipoNota = it.TipoNota,
                QuantidadeLiquida = it.QuantidadeLiquida,
                ValorTotal = it.ValorTotal,
            });

            movimentacoesResumoProdutos = movimentacoes.ToList();
        }

        /// <summary>
        /// Totals entries and exits per salesperson when ResumoVendedores is set.
        /// </summary>
        private void CarregaResumoVendedores()
        {
            if (!filtros.ResumoVendedores)
            {
                listaResumoVendedores = new List<MV_ResumoVendedores>();
                return;
            }

            // Items with TipoNota false count as entrada and true as saída. For example, a
            // salesperson with (false, 5 units, 100) and (true, 2 units, 40) gets
            // QuantidadeEntrada 5, ValorEntrada 100, QuantidadeSaida 2 and ValorSaida 40.
            var resumoVendedores = listaMovimentacoesItens
            .GroupBy(it => new { it.CodFuncionarios, it.Funcionario })
            .OrderBy(g => g.Key.Funcionario)
            .Select(g => new MV_ResumoVendedores()
            {
                CodVendedores = g.Key.CodFuncionarios,
                Vendedor = g.Key.Funcionario,
                QuantidadeEntrada = g.Where(x => x.TipoNota == false).Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                QuantidadeSaida = g.Where(x => x.TipoNota == true).Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                ValorEntrada = g.Where(x => x.TipoNota == false).Sum(x => x.ValorTotal),
                ValorSaida = g.Where(x => x.TipoNota == true).Sum(x => x.ValorTotal)
            });

            listaResumoVendedores = resumoVendedores.ToList();
        }
        #endregion

        #endregion
    }
}
