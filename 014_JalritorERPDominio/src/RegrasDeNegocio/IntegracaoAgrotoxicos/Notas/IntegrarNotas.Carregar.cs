/*
 * Loads a company's notes to send to a state agrochemical system and fills in their items.
 * CarregaNotas reads header, company, customer and city data in one query and builds each Nota.
 * Then CarregaItensNota (pesticides, through the products' pesticide integration codes) or
 * CarregaItensSementesNota (seeds, through their state codes) reads the item lines of those notes
 * into the shared ItemCarregado shape. Both hand the lines to AdicionaItens, which groups them per
 * product and lot, attaches what an earlier send returned, and sets each note's Integrada and
 * IDIntegracao. The item loaders work on the list CarregaNotas returned.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Notas
{
    using Nota = Jalritor.Integracoes.Agrotoxicos.Entidades.Nota;

    public partial class IntegrarNotas
    {
        /// <summary>
        /// The company's notes to send, as the state system reads them: the issuing company (its
        /// CNPJ and SISDEV access hash), number, series, date and direction, the note it refers to, the operation kind by
        /// the operation's flags, the customer with its address, city (IBGE code, state, whether it
        /// lies outside the company's state) and RENASEM; a cancelled note goes as such.
        /// </summary>
        private List<Nota> CarregaNotas(TipoIntegracao tipoIntegracao, int codEmpresas, List<int> codNotas)
        {
            // Company, customer and operation are inner joins, so a note missing any of them is
            // not returned. The two cities are left joins: a missing one leaves its name and state
            // null and its IBGE code 0. Only notes of the given company and list come back,
            // ordered by code.
            var dados = (from nt in _db.TAB_Notas
                         join emp in _db.TAB_Empresas on nt.CodEmpresas equals emp.Cod
                         join cli in _db.TAB_Clientes on nt.CodClientes equals cli.Cod
                         join nat in _db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                         from cid in _db.TAB_Cidades.Where(x => x.Cod == cli.CodCidades).DefaultIfEmpty()
                         from cidEmp in _db.TAB_Cidades.Where(x => x.Cod == emp.CodCidades).DefaultIfEmpty()
                         where nt.CodEmpresas == codEmpresas && codNotas.Contains(nt.Cod)
                         orderby nt.Cod
                         select new
                         {
                             // CodNotaOrigem is the first referenced note found for this note, or
                             // 0 when it references none. A null Tipo counts as an entry note
                             // (Saida false). A null TipoPessoa counts as a natural person, so the
                             // CPF is used.
                             nt.Cod,
                             nt.CodEmpresas,
                             CNPJEmpresa = emp.CNPJ,
                             emp.HashAcessoSISDEV,
                             CodNotaOrigem = _db.TAB_NotasReferenciadas.Where(r => r.CodNotas == nt.Cod).Select(r => r.CodNotaOrigem).FirstOrDefault() ?? 0,
                             nt.NumeroNota,
                             nt.Serie,
                             nt.DataEmissao,
                             nt.Situacao,
                             Saida = nt.Tipo ?? false,
                             nat,
                             PessoaJuridica = cli.TipoPessoa ?? false,
                             cli.CNPJ,
                             cli.CPF,
                             cli.Descricao,
                             cli.Endereco,
                             cli.Bairro,
                             cli.Renasem,
                             Cidade = cid.Descricao,
                             cid.Estado,
                             CodCidadeIBGE = cid.CodCidadeIBGE ?? 0,
                             EstadoEmpresa = cidEmp.Estado
                         }).ToList();

            // Only Situacao "C" marks a note cancelled, and documents keep just their digits.
            // ClienteForaEstado needs both states known and different: a customer in "MG" with the
            // company in "SP" gives true, while a missing city on either side gives false.
            return dados.Select(x => new Nota
            {
                CodNotas = x.Cod,
                CodEmpresas = x.CodEmpresas,
                CNPJEmpresa = SomenteNumeros(x.CNPJEmpresa),
                RegistroHashEmpresa = x.HashAcessoSISDEV,
                CodNotaOrigem = x.CodNotaOrigem,
                NumeroNF = x.NumeroNota,
                SerieNF = x.Serie,
                DataEmissao = x.DataEmissao,
                Cancelada = x.Situacao == "C",
                OperacaoSaida = x.Saida,
                TipoOperacao = RetornaTipoOperacao(x.nat, x.Saida),
                CPFCNPJCliente = SomenteNumeros(x.PessoaJuridica ? x.CNPJ : x.CPF),
                NomeCliente = x.Descricao,
                EnderecoCliente = x.Endereco,
                BairroCliente = x.Bairro,
                NomeCidadeCliente = x.Cidade,
                UfCliente = x.Estado,
                CodCidadeIBGECliente = x.CodCidadeIBGE,
                ClienteForaEstado = !string.IsNullOrEmpty(x.Estado) && !string.IsNullOrEmpty(x.EstadoEmpresa) && x.Estado != x.EstadoEmpresa,
                ClienteRenasem = x.Renasem
            }).ToList();
        }

        /// <summary>
        /// The pesticide items of each note: the products registered for this integration (their
        /// integration and packaging unit codes), one per product and lot, with the quantity sold
        /// in packages (the product's volume converter; without one the quantity goes as it is)
        /// and what an earlier send of that lot returned.
        /// </summary>
        private void CarregaItensNota(ref List<Nota> notas, TipoIntegracao tipoIntegracao)
        {
            // Only items of these notes whose product is registered for this integration kind are
            // read; any other product is left out of the note. The list is changed by adding to
            // each note's NotaItens, and the reference itself is not replaced.
            var codNotas = notas.Select(x => x.CodNotas).ToList();
            var itens = (from itn in _db.TAB_NotasItens
                         join prod in _db.TAB_Produtos on itn.CodProdutos equals prod.Cod
                         join integ in _db.TAB_ProdutosAgrotoxicosIntegracoes on prod.Cod equals integ.CodProdutos
                         where itn.CodNotas.HasValue && codNotas.Contains(itn.CodNotas.Value) && integ.TipoIntegracao == tipoIntegracao
                         select new ItemCarregado
                         {
                             // Pesticide rows leave Volume, CodCultivar and CodCategoria at 0. A
                             // missing packaging code or converter also becomes 0, which
                             // AdicionaItens reads as none.
                             CodNotas = itn.CodNotas ?? 0,
                             CodProdutos = prod.Cod,
                             Lote = itn.Lote,
                             Descricao = prod.Descricao,
                             UnidadeVenda = prod.UnidadeVenda,
                             NCM = prod.NCM,
                             Quantidade = itn.QuantidadeLiquida,
                             CodigoIntegracao = integ.CodigoIntegracao,
                             CodigoUnidade = integ.CodigoVolumeEmbalagem ?? 0,
                             Conversor = prod.ConversorUnidadeVolumeEmbalagem ?? 0,
                             Receituario = itn.Receituario
                         }).ToList();

            // Adding the items also sets each note's Integrada and IDIntegracao.
            AdicionaItens(notas, itens, tipoIntegracao);
        }

        /// <summary>
        /// The seed items of each note: the products registered as seeds for this integration (the
        /// state's cultivar code and package volume), with the lot's category as the state codes
        /// it, one per product and lot, and what an earlier send of that lot returned.
        /// </summary>
        private void CarregaItensSementesNota(ref List<Nota> notas, TipoIntegracao tipoIntegracao)
        {
            // Seed products are found through their state registration of this kind; products
            // without one are left out.
            var codNotas = notas.Select(x => x.CodNotas).ToList();
            var itens = (from itn in _db.TAB_NotasItens
                         join prod in _db.TAB_Produtos on itn.CodProdutos equals prod.Cod
                         join integ in _db.TAB_ProdutosSementesIntegracoesEstaduais on prod.Cod equals integ.CodProdutos
                         where itn.CodNotas.HasValue && codNotas.Contains(itn.CodNotas.Value) && integ.TipoIntegracaoEstadual == tipoIntegracao
                         select new ItemCarregado
                         {
                             // The state code fills both CodigoIntegracao and CodCultivar, while
                             // Conversor and CodigoUnidade stay 0. The category is matched from
                             // the lot's details through the category's description text. It is 0
                             // when the lot, the category or its state code for this integration
                             // is missing.
                             CodNotas = itn.CodNotas ?? 0,
                             CodProdutos = prod.Cod,
                             Lote = itn.Lote,
                             Descricao = prod.Descricao,
                             UnidadeVenda = prod.UnidadeVenda,
                             NCM = prod.NCM,
                             Quantidade = itn.QuantidadeLiquida,
                             CodigoIntegracao = integ.CodIntegracaoEstadual,
                             Volume = integ.QuantidadeVolumeEmbalagem,
                             CodCultivar = integ.CodIntegracaoEstadual,
                             CodCategoria = (from lot in _db.TAB_ProdutosLotesDetalhes
                                             join cat in _db.TAB_Categorias on lot.Categoria equals cat.Descricao
                                             join ci in _db.TAB_CategoriaSementesIntegracoesEstaduais on cat.Cod equals ci.CodCategoria
                                             where lot.CodProdutos == prod.Cod && lot.Lote == itn.Lote && ci.TipoIntegracaoEstadual == tipoIntegracao
                                             select ci.CodIntegracaoEstadual).FirstOrDefault(),
                             Receituario = itn.Receituario
                         }).ToList();

            AdicionaItens(notas, itens, tipoIntegracao);
        }

        /// <summary>
        /// Turns loaded lines into NotaItens for each note, merging lines of the same product and
        /// lot, and marks the note from the earlier sends recorded for this integration kind.
        /// </summary>
        private void AdicionaItens(List<Nota> notas, List<ItemCarregado> itens, TipoIntegracao tipoIntegracao)
        {
            var codNotas = notas.Select(x => x.CodNotas).ToList();
            // Earlier send results for all the notes are read once, then looked up in memory for
            // each item.
            var integrados = _db.agrotoxico_TAB_NotasIntegracoes.Where(x => codNotas.Contains(x.CodNotas) && x.TipoIntegracao == tipoIntegracao).ToList();

            foreach (var nota in notas)
            {
                // One item per product and lot: the same lot sold on several lines goes summed.
                foreach (var grupo in itens.Where(x => x.CodNotas == nota.CodNotas).GroupBy(x => new { x.CodProdutos, Lote = x.Lote ?? "" }))
                {
                    // Descriptive fields come from the group's first line. A null lot and an empty
                    // one fall into the same group.
                    var item = grupo.First();
                    // The earlier send is matched by product and lot, again treating a null lot as
                    // empty. With no match the item goes as not integrated, with ID 0.
                    var integrado = integrados.FirstOrDefault(x => x.CodProdutos == item.CodProdutos && (x.Lote ?? "") == grupo.Key.Lote);
                    // All lines of the group are summed: lines of 3 and 2 give 5.
                    decimal quantidade = grupo.Sum(x => x.Quantidade);
                    // Conversion applies when the item has a seed package volume or a pesticide
                    // converter. With neither, NaoConverterQuantidadeEmbalagem is 1, so the
                    // quantity goes as it is.
                    bool converte = item.Volume > 0 || item.Conversor > 0;
                    // Quantidade is cut to a whole number (5.7 gives 5). QuantidadeLiquida keeps
                    // the decimal sum times the package volume: 5 packages of volume 20 give 100,
                    // and without a volume it equals the sum. A missing volume or converter is
                    // sent as 1.
                    nota.NotaItens.Add(new NotaItem
                    {
                        CodNotas = nota.CodNotas,
                        NumeroNota = nota.NumeroNF,
                        CodProdutos = item.CodProdutos,
                        NumeroLote = item.Lote,
                        DescricaoProduto = item.Descricao,
                        UnidadeVenda = item.UnidadeVenda,
                        NCMProduto = item.NCM,
                        Quantidade = (int)quantidade,
                        QuantidadeLiquida = quantidade * (item.Volume > 0 ? item.Volume : 1),
                        VolumeEmbalagem = item.Volume > 0 ? item.Volume : 1,
                        ConversorUnidadeVolumeEmbalagem = item.Conversor > 0 ? item.Conversor : 1,
                        NaoConverterQuantidadeEmbalagem = (byte)(converte ? 0 : 1),
                        CodigoIntegracaoProduto = item.CodigoIntegracao,
                        CodigoIntegracaoUnidadeMedida = item.CodigoUnidade,
                        CodCultivar = item.CodCultivar,
                        CodCategoriaSementes = item.CodCategoria,
                        NumeroReceituario = item.Receituario,
                        IDIntegracao = integrado?.IDIntegracao ?? 0,
                        Integrado = integrado?.Integrado ?? false
                    });
                }
                // A note counts as integrated only when it has items and every item was
                // integrated. A note with no items for this integration stays not integrated.
                nota.Integrada = nota.NotaItens.Count > 0 && nota.NotaItens.All(x => x.Integrado);
                // The note's ID is the first positive ID among its items, in the order they were
                // added, or 0 when none has one.
                nota.IDIntegracao = nota.NotaItens.Select(x => x.IDIntegracao).FirstOrDefault(x => x > 0);
            }
        }

        /// <summary>The state system's operation kind, from the operation's flags and the note's direction.</summary>
        private static TipoOperacao RetornaTipoOperacao(Repositorio.ModelERP.TAB_NaturezaOperacao nat, bool saida)
        {
            // The flags are checked in this order and the first true one wins; a null flag counts
            // as false. An operation flagged both Transferencia and Bonificacao goes as
            // Transferencia.
            if (nat.DevolucaoRemessaEntregaFutura == true) return TipoOperacao.DevolucaoRemessaEntregaFutura;
            if (nat.DevolucaoCompraVendaEntregaFutura == true) return TipoOperacao.DevolucaoCompraVendaEntregaFutura;
            if (nat.DevolucaoNotaOrigem == true) return TipoOperacao.DevolucaoNotaOrigem;
            if (nat.Transferencia == true) return TipoOperacao.Transferencia;
            if (nat.ConsumoProprio == true) return TipoOperacao.ConsumoProprio;
            if (nat.Bonificacao == true) return TipoOperacao.Bonificacao;
            if (nat.CompraEntregaFutura == true) return TipoOperacao.CompraEntregaFutura;
            if (nat.RemessaCompraFutura == true) return TipoOperacao.RemessaCompraFutura;
            if (nat.VendaEntregaFutura == true) return TipoOperacao.VendaEntregaFutura;
            if (nat.RemessaEntregaFutura == true) return TipoOperacao.RemessaEntregaFutura;
            // With no special flag, an entry note or an operation flagged as a purchase goes as
            // CompraMercadorias. Only an output note without that flag goes as VendaMercadorias.
            if (nat.CompraMercadorias == true || !saida) return TipoOperacao.CompraMercadorias;
            return TipoOperacao.VendaMercadorias;
        }

        /// <summary>
        /// Keeps only the digits of a document: "123.456-78" becomes "12345678", and null becomes
        /// an empty string.
        /// </summary>
        private static string SomenteNumeros(string texto)
        {
            return new string((texto ?? "").Where(char.IsDigit).ToArray());
        }

        /// <summary>
        /// One row shape for both pesticide and seed lines, so that AdicionaItens serves both.
        /// Fields a loader does not fill stay 0 or null.
        /// </summary>
        private class ItemCarregado
        {
            public int CodNotas { get; set; }
            public int CodProdutos { get; set; }
            public string Lote { get; set; }
            public string Descricao { get; set; }
            public string UnidadeVenda { get; set; }
            public string NCM { get; set; }
            public decimal Quantidade { get; set; }
            public int CodigoIntegracao { get; set; }
            public int CodigoUnidade { get; set; }
            public decimal Volume { get; set; }
            public decimal Conversor { get; set; }
            public int CodCultivar { get; set; }
            public int CodCategoria { get; set; }
            public string Receituario { get; set; }
        }
    }
}
