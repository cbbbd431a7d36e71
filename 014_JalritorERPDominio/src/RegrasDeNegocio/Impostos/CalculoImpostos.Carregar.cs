/*
 * Builds the tax engine's Venda from the database one part at a time: the customer, the products
 * with their NCM rates, costs and benefit codes, the ICMS rows per product, the interstate rates,
 * the ICMS, PIS/COFINS and withholding rules, the general and FCP settings and finally the items.
 * The loaders share the db context and the Venda being filled, and the order of calls matters: the
 * rule loaders read Venda.Empresa, Venda.Produtos, Venda.NaturezaOperacao and Venda.Cliente, and
 * the interstate and FCP loaders read the customer's state, so the customer and the products must
 * be loaded before them. Null columns become 0, false or an empty string before reaching the
 * engine. A missing customer, customer city or product stops the calculation with a
 * RegraDeNegocioException.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Impostos;
using Jalritor.Impostos.Cadastros;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos
{
    using ItemVenda = Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades.ItemVenda;

    /// <summary>
    /// Loaders that fill the tax engine's sale (Venda) with the customer, the products and the
    /// rules of the database. The engine itself chooses among the rules: a rule field of 0 or ""
    /// matches anything, so each rule is handed over once per company, operation type, customer,
    /// fiscal category and NCM it is linked to, and a rule whose links leave out this sale is not
    /// handed over at all.
    /// </summary>
    public partial class CalculoImpostos
    {
        /// <summary>
        /// The customer, with the state registration and city of the given registration
        /// (codClientesInscricao) when there is one, else those of the customer's own record.
        /// </summary>
        private void CarregarDadosCliente(int codClientes, int codClientesInscricao)
        {
            // The consumer-final flag comes from the customer's fiscal activity in the same query;
            // a customer with no activity gets null here, which becomes false further down.
            var cliente = (from cli in db.TAB_Clientes
                           where cli.Cod == codClientes
                           select new
                           {
                               cli.Cod,
                               cli.TipoPessoa,
                               cli.InscricaoEstadual,
                               cli.ContribuinteICMS,
                               cli.OptantePeloSimples,
                               cli.CodClientesAtividadeFiscal,
                               cli.CodCidades,
                               cli.AliquotaIRRF,
                               ConsumidorFinal = db.TAB_ClientesAtividadeFiscal.Where(caf => caf.Cod == cli.CodClientesAtividadeFiscal).Select(caf => caf.ConsumidorFinal).FirstOrDefault()
                           }).FirstOrDefault();

            // Raised when no customer has this code, including a code of 0.
            if (cliente == null)
                throw new RegraDeNegocioException("Cliente não informado para calcular os impostos.");

            // Start from the customer's own registration and city; a matching registration below
            // may replace them.
            string inscricaoEstadual = cliente.InscricaoEstadual;
            int? codCidades = cliente.CodCidades;

            if (codClientesInscricao > 0)
            {
                // The registration must belong to this customer: a code of another customer's
                // registration finds nothing and the customer's own data stay.
                var inscricao = db.TAB_ClientesInscricoes.Where(ins => ins.Cod == codClientesInscricao && ins.CodClientes == codClientes)
                                  .Select(ins => new { ins.Inscricao, ins.CodCidades }).FirstOrDefault();
                if (inscricao != null)
                {
                    inscricaoEstadual = inscricao.Inscricao;
                    // A registration with no city (null or 0) replaces only the state registration
                    // number, keeping the customer's own city.
                    if (inscricao.CodCidades.GetValueOrDefault() > 0)
                        codCidades = inscricao.CodCidades;
                }
            }

            // A null city code matches no row, so a customer with neither its own nor a
            // registration city ends in the exception below, as does a city with no state.
            var cidade = db.TAB_Cidades.Where(cid => cid.Cod == codCidades).Select(cid => new { cid.Estado, cid.AliquotaISSQN }).FirstOrDefault();
            if (cidade == null || string.IsNullOrEmpty(cidade.Estado))
                throw new RegraDeNegocioException("Cidade do cliente não informada para calcular os impostos.");

            Venda.Cliente.Cod = cliente.Cod;
            // TipoPessoa true is a company (CNPJ), false or null a person (CPF).
            Venda.Cliente.TipoPessoa = cliente.TipoPessoa.GetValueOrDefault() ? TipoPessoa.Juridica : TipoPessoa.Fisica;
            // Trimmed so stray spaces in the stored number do not reach the engine; null becomes
            // empty.
            Venda.Cliente.InscricaoEstadual = (inscricaoEstadual ?? string.Empty).Trim();
            // The column is numeric and only 1 counts as a contributor; null, 2 or any other value
            // counts as not contributing.
            Venda.Cliente.ContribuinteICMS = cliente.ContribuinteICMS.GetValueOrDefault() == 1;
            Venda.Cliente.ConsumidorFinal = cliente.ConsumidorFinal.GetValueOrDefault();
            Venda.Cliente.CodClienteAtividadeFiscal = cliente.CodClientesAtividadeFiscal.GetValueOrDefault();
            // The stored number is cast straight to RegimeCliente, so null gives the enum's 0
            // member.
            Venda.Cliente.Regime = (RegimeCliente)cliente.OptantePeloSimples.GetValueOrDefault();
            Venda.Cliente.Estado = cidade.Estado;
            // Null rates on the city or customer become 0.
            Venda.Cliente.AliquotaISSQNCidade = cidade.AliquotaISSQN.GetValueOrDefault();
            Venda.Cliente.AliquotaIRRF = cliente.AliquotaIRRF.GetValueOrDefault();
        }

        /// <summary>
        /// The products of the items with their NCM rates (of the first company's state), their
        /// cost per company (from the stock column the operation takes goods from) and their
        /// tax-benefit codes per state.
        /// </summary>
        private void CarregarDadosProdutos(int tipoEstoqueSaida, List<ItemVenda> itensVenda)
        {
            // Each product is loaded once even when several items carry it.
            var codProdutos = itensVenda.Select(x => x.CodProduto).Distinct().ToList();
            // The companies of the items, used to pick the stock costs per company.
            var codEmpresas = itensVenda.Select(x => x.CodEmpresa).Distinct().ToList();
            // NCM rates are taken for the state of the first loaded company only, so Venda.Empresa
            // must already be filled; with none the filter uses an empty state.
            string estadoEmpresa = Venda.Empresa.Select(x => x.Estado).FirstOrDefault() ?? string.Empty;

            var produtos = (from prod in db.TAB_Produtos
                            where codProdutos.Contains(prod.Cod)
                            select new
                            {
                                // Only the columns the engine needs are read from TAB_Produtos.
                                prod.Cod,
                                prod.NCM,
                                prod.CEST,
                                prod.Origem,
                                prod.MVA,
                                prod.PercentualIPI,
                                prod.BaseCalculoST,
                                prod.AliquotaISSQN,
                                prod.AliquotaIRRF,
                                prod.CalcularISSQN,
                                prod.PisCofins,
                                prod.AliquotaPIS,
                                prod.AliquotaCOFINS,
                                prod.CSTPisSaida,
                                prod.CSTCofinsSaida,
                                prod.PrecoPauta,
                                prod.TaxaCDO,
                                prod.TaxaFETHAB,
                                prod.TaxaIMAFIR,
                                prod.TaxaFUNDERSUL,
                                prod.TaxaFUNDEMS,
                                prod.TaxaIAGRO,
                                prod.TaxaFUNDEINFRA,
                                prod.PesoSaco,
                                prod.CodProdutosCategoriaFiscal,
                                prod.CodigoANP,
                                prod.ConversorUnidadeTributavel
                            }).ToList();

            foreach (var codProduto in codProdutos)
            {
                // Every product of the items must exist; the first code missing is named in the
                // message and nothing more is loaded.
                if (!produtos.Any(x => x.Cod == codProduto))
                    throw new RegraDeNegocioException(string.Format("Produto {0} não encontrado para calcular os impostos.", codProduto));
            }

            // Products without an NCM are left out of the rate lookup.
            var ncms = produtos.Select(x => x.NCM).Where(x => !string.IsNullOrEmpty(x)).Distinct().ToList();
            // One query for all NCMs of the sale, restricted to the company's state.
            var aliquotasNCM = db.TAB_NCM.Where(ncm => ncms.Contains(ncm.NCM) && ncm.UF == estadoEmpresa)
                                 .Select(ncm => new { ncm.NCM, ncm.AliquotaFederal, ncm.AliquotaFederalImportacao, ncm.AliquotaEstadual, ncm.AliquotaMunicipal })
                                 .ToList();

            // The stock type is compared as a byte in the query.
            byte tipoEstoque = (byte)tipoEstoqueSaida;
            // Several stock rows for one product and company collapse into one cost pair by taking
            // the maxima: rows with costs 10 and 12 give 12. Custo and CustoMedio are maximised
            // apart, so each may come from a different row.
            var custos = db.TAB_ProdutosEstoque.Where(est => codProdutos.Contains(est.CodProdutos) && codEmpresas.Contains(est.CodEmpresas) && est.TipoEstoque == tipoEstoque)
                           .GroupBy(est => new { est.CodProdutos, est.CodEmpresas })
                           .Select(g => new { g.Key.CodProdutos, g.Key.CodEmpresas, Custo = g.Max(x => x.Custo), CustoMedio = g.Max(x => x.CustoMedio) })
                           .ToList();

            // A benefit row with no product is read as product 0, which no item code is expected
            // to match.
            var beneficios = db.TAB_ProdutosCodigosBeneficioFiscal.Where(ben => codProdutos.Contains(ben.CodProdutos ?? 0))
                               .Select(ben => new { ben.CodProdutos, ben.CodigoBeneficioFiscal, ben.UF })
                               .ToList();

            foreach (var prod in produtos)
            {
                // Null columns become their defaults; CalcularIRRF is set only when the product
                // has an IRRF rate above 0, and the entry and IPI CSTs are left empty.
                var produto = new Jalritor.Impostos.Cadastros.Produto
                {
                    Cod = prod.Cod,
                    NCM = (prod.NCM ?? string.Empty).Trim(),
                    CEST = (prod.CEST ?? string.Empty).Trim(),
                    Origem = (OrigemProduto)prod.Origem.GetValueOrDefault(),
                    MVA = prod.MVA.GetValueOrDefault(),
                    AliquotaIPI = prod.PercentualIPI.GetValueOrDefault(),
                    BaseCalculoST = prod.BaseCalculoST.GetValueOrDefault(),
                    AliquotaISSQN = prod.AliquotaISSQN.GetValueOrDefault(),
                    AliquotaIRRF = prod.AliquotaIRRF.GetValueOrDefault(),
                    CalcularISSQN = prod.CalcularISSQN.GetValueOrDefault(),
                    CalcularIRRF = prod.AliquotaIRRF.GetValueOrDefault() > 0,
                    PisCofins = prod.PisCofins.GetValueOrDefault(),
                    AliquotaPis = prod.AliquotaPIS.GetValueOrDefault(),
                    AliquotaCofins = prod.AliquotaCOFINS.GetValueOrDefault(),
                    CSTPISSaida = prod.CSTPisSaida ?? string.Empty,
                    CSTPISEntrada = string.Empty,
                    CSTCofinsSaida = prod.CSTCofinsSaida ?? string.Empty,
                    CSTCofinsEntrada = string.Empty,
                    CSTIPISaida = string.Empty,
                    CSTIPIEntrada = string.Empty,
                    NaturezaReceitaPisCofins = string.Empty,
                    PrecoPauta = prod.PrecoPauta.GetValueOrDefault(),
                    TaxaCDO = prod.TaxaCDO.GetValueOrDefault(),
                    TaxaFETHAB = prod.TaxaFETHAB.GetValueOrDefault(),
                    TaxaIMAFIR = prod.TaxaIMAFIR.GetValueOrDefault(),
                    TaxaFUNDERSUL = prod.TaxaFUNDERSUL.GetValueOrDefault(),
                    TaxaFUNDEMS = prod.TaxaFUNDEMS.GetValueOrDefault(),
                    TaxaIAGRO = prod.TaxaIAGRO.GetValueOrDefault(),
                    TaxaFUNDEINFRA = prod.TaxaFUNDEINFRA.GetValueOrDefault(),
                    PesoSaco = prod.PesoSaco.GetValueOrDefault(),
                    CodProdutoCategoriaFiscal = prod.CodProdutosCategoriaFiscal,
                    CodigoANP = prod.CodigoANP ?? string.Empty,
                    ConversorUnidadeTributavel = prod.ConversorUnidadeTributavel.GetValueOrDefault()
                };

                // Matched on the NCM as stored, untrimmed; a product with no rate row for the
                // state keeps its NCM rates at their defaults.
                var aliquotaNCM = aliquotasNCM.FirstOrDefault(x => x.NCM == prod.NCM);
                if (aliquotaNCM != null)
                {
                    // Null rates in the NCM row become 0.
                    produto.NCMAliquotaFederal = aliquotaNCM.AliquotaFederal.GetValueOrDefault();
                    produto.NCMAliquotaFederalImportacao = aliquotaNCM.AliquotaFederalImportacao.GetValueOrDefault();
                    produto.NCMAliquotaEstadual = aliquotaNCM.AliquotaEstadual.GetValueOrDefault();
                    produto.NCMAliquotaMunicipal = aliquotaNCM.AliquotaMunicipal.GetValueOrDefault();
                }

                // One cost entry per company with a stock row of the chosen type; a company
                // without such a row gets no entry for this product.
                foreach (var custo in custos.Where(x => x.CodProdutos == prod.Cod))
                    produto.ProdutoCusto.Add(new ProdutoCusto { CodEmpresa = custo.CodEmpresas, Custo = custo.Custo.GetValueOrDefault(), CustoMedio = custo.CustoMedio.GetValueOrDefault() });

                // Products are added in the order the query returned them, not the order of the
                // items.
                Venda.Produtos.Add(produto);
            }

            // Rows with a blank benefit code are skipped; a null state becomes empty.
            foreach (var beneficio in beneficios.Where(x => !string.IsNullOrEmpty(x.CodigoBeneficioFiscal)))
                Venda.ProdutosBeneficioFiscal.Add(new ProdutoBeneficioFiscal { CodigoBeneficioFiscal = beneficio.CodigoBeneficioFiscal, Estado = beneficio.UF ?? string.Empty });
        }

        /// <summary>
        /// The ICMS of the products per company and state; a row with no company serves every
        /// company (CodEmpresa 0).
        /// </summary>
        private void CarregarDadosProdutosICMS(List<ItemVenda> itensVenda)
        {
            // Rows of all states and companies of these products are loaded; the engine picks the
            // one that applies.
            var codProdutos = itensVenda.Select(x => x.CodProduto).Distinct().ToList();

            // The ICMS message text is looked up in the same query; a row without a message gets
            // null, which becomes empty below.
            var produtosICMS = (from icms in db.TAB_ProdutosICMS
                                where codProdutos.Contains(icms.CodProdutos)
                                select new
                                {
                                    icms.CodProdutos,
                                    icms.CodEmpresas,
                                    icms.Estado,
                                    icms.CST,
                                    icms.CSOSN,
                                    icms.CFOP,
                                    icms.Base,
                                    icms.Aliquota,
                                    icms.AliquotaInterna,
                                    icms.MVA,
                                    icms.AliquotaICMDiferido,
                                    icms.AliquotaFCPICMS,
                                    icms.CodigoBeneficioFiscal,
                                    Mensagem = db.TAB_ICMMensagem.Where(msg => msg.Cod == icms.CodICMMensagem).Select(msg => msg.Descricao).FirstOrDefault()
                                }).ToList();

            foreach (var icms in produtosICMS)
            {
                // A null company becomes 0; other nulls become 0 or empty, except the benefit
                // code, which is passed on as read.
                Venda.ProdutosICMS.Add(new ProdutoICMS
                {
                    CodProduto = icms.CodProdutos,
                    CodEmpresa = icms.CodEmpresas.GetValueOrDefault(),
                    Estado = icms.Estado ?? string.Empty,
                    CST = icms.CST ?? string.Empty,
                    CSOSN = icms.CSOSN ?? string.Empty,
                    CFOP = icms.CFOP ?? string.Empty,
                    PercentualBaseCalculoICMS = icms.Base.GetValueOrDefault(),
                    AliquotaICMS = icms.Aliquota.GetValueOrDefault(),
                    AliquotaICMSInterna = icms.AliquotaInterna.GetValueOrDefault(),
                    MVA = icms.MVA.GetValueOrDefault(),
                    AliquotaICMSDiferido = icms.AliquotaICMDiferido.GetValueOrDefault(),
                    AliquotaICMSFCP = icms.AliquotaFCPICMS.GetValueOrDefault(),
                    CodigoBeneficioFiscal = icms.CodigoBeneficioFiscal,
                    Mensagem = icms.Mensagem ?? string.Empty
                });
            }
        }

        /// <summary>
        /// The interstate ICMS rates (TAB_ICMFora) for the customer's state and for the states
        /// of the companies, whose rows with no origin hold their internal rate.
        /// </summary>
        private void CarregarDadosICMSInterestadual()
        {
            // States of the loaded companies, blanks left out.
            var estados = Venda.Empresa.Select(x => x.Estado).Where(x => !string.IsNullOrEmpty(x)).ToList();
            // The customer's state is added even when a company shares it; the Contains filter
            // below reads each state once regardless.
            estados.Add(Venda.Cliente.Estado);

            // Only rows whose destination state is one of the sale's states are read.
            var regras = (from icm in db.TAB_ICMFora
                          where estados.Contains(icm.Estado)
                          select new
                          {
                              icm.Estado,
                              icm.EstadoOrigem,
                              icm.Regiao,
                              icm.AlicotaPessoaFisica,
                              icm.AlicotaPessoaJuridica,
                              icm.AlicotaInterna,
                              icm.AlicotaDiferenciadaImportacao,
                              icm.AlicotaDiferenciadaImportacaoF,
                              icm.ConveniadoSubstituicaoTributaria
                          }).ToList();

            foreach (var regra in regras)
            {
                // Region 2 gives R2; any other value, null included, gives R1.
                Venda.RegrasICMSInterestadual.Add(new RegraICMSInterestadual
                {
                    EstadoDestino = regra.Estado,
                    EstadoOrigem = regra.EstadoOrigem ?? string.Empty,
                    Regiao = regra.Regiao.GetValueOrDefault() == 2 ? RegiaoICMSInterestadual.R2 : RegiaoICMSInterestadual.R1,
                    AliquotaICMSPessoaFisica = regra.AlicotaPessoaFisica.GetValueOrDefault(),
                    AliquotaICMSPessoaJuridica = regra.AlicotaPessoaJuridica.GetValueOrDefault(),
                    AliquotaICMSInterna = regra.AlicotaInterna.GetValueOrDefault(),
                    AliquotaICMSDiferenciadaImportacaoContribuinte = regra.AlicotaDiferenciadaImportacao.GetValueOrDefault(),
                    // The F column holds the rate for buyers that are not ICMS contributors.
                    AliquotaICMSDiferenciadaImportadaoNaoContribuinte = regra.AlicotaDiferenciadaImportacaoF.GetValueOrDefault(),
                    ConveniadoSubstituicaoTributaria = regra.ConveniadoSubstituicaoTributaria.GetValueOrDefault()
                });
            }
        }

        /// <summary>
        /// Keeps, of a rule's links in one dimension, those of this sale: no links gives the
        /// wildcard 0; links none of which is in the sale give nothing (the rule is left out).
        /// </summary>
        private static List<int> VinculosDaVenda(List<int> vinculos, ICollection<int> daVenda)
        {
            // A rule with no links in this dimension is not restricted by it, so it is handed over
            // once with the wildcard.
            if (vinculos.Count == 0)
                return new List<int> { 0 };
            // Example: links {3, 5} and sale companies {5, 7} give {5}; links {3} give an empty
            // list, so the nested loops of the caller add nothing for the rule. Duplicate links
            // are kept once.
            return vinculos.Where(daVenda.Contains).Distinct().ToList();
        }

        /// <summary>
        /// Same as VinculosDaVenda for NCM links, which match a product's NCM by prefix.
        /// </summary>
        private static List<T> NCMsDaVenda<T>(List<T> vinculos, System.Func<T, string> ncm, List<string> ncmsVenda, T coringa)
        {
            // With no NCM links the wildcard (the rule's own NCM column) stands in, so the caller
            // decides whether that NCM fits the sale.
            if (vinculos.Count == 0)
                return new List<T> { coringa };
            // A link fits when some product NCM starts with it: "1201" fits "12019000". A null
            // link becomes empty, which every NCM starts with. Links are not deduplicated here.
            return vinculos.Where(v => ncmsVenda.Any(n => n.StartsWith(ncm(v) ?? string.Empty))).ToList();
        }

        /// <summary>
        /// The active ICMS rules, each once per company, operation type, customer, fiscal
        /// category and NCM/CEST link of this sale (0 or "" where the rule has no link).
        /// </summary>
        private void CarregarDadosRegrasICMS(List<ItemVenda> itensVenda)
        {
            // These read what CarregarDadosCliente, CarregarDadosProdutos and the company and
            // operation-type loads put in Venda, so they must run first.
            var empresasVenda = Venda.Empresa.Select(x => x.Cod).ToList();
            var categoriasVenda = Venda.Produtos.Select(x => x.CodProdutoCategoriaFiscal).Distinct().ToList();
            var ncmsVenda = Venda.Produtos.Select(x => x.NCM).Distinct().ToList();
            int codNatureza = Venda.NaturezaOperacao.Cod;
            int codCliente = Venda.Cliente.Cod;
            // A rule chosen on an item is handed over even if its links leave this sale out.
            var regrasInformadas = itensVenda.Select(x => x.CodRegraICMSInformada).Where(x => x > 0).ToList();

            // A rule with Ativo null counts as active; an inactive rule is still read when an item
            // names it.
            var regras = db.TAB_RegrasICMS.AsNoTracking().Where(r => r.Ativo != false || regrasInformadas.Contains(r.Cod)).ToList();
            // The link tables are read once for all rules and then filtered per rule in memory,
            // instead of one query per rule and dimension.
            var codRegras = regras.Select(r => r.Cod).ToList();

            // Null rule or company codes in the link rows become 0.
            var empresas = db.TAB_RegrasICMSEmpresas.Where(x => codRegras.Contains(x.CodRegrasICMS ?? 0)).Select(x => new { Regra = x.CodRegrasICMS ?? 0, Cod = x.CodEmpresas ?? 0 }).ToList();
            var naturezas = db.TAB_RegrasICMSNaturezaOperacao.Where(x => codRegras.Contains(x.CodRegrasICMS)).Select(x => new { Regra = x.CodRegrasICMS, Cod = x.CodNaturezaOperacao }).ToList();
            var clientes = db.TAB_RegrasICMSClientes.Where(x => codRegras.Contains(x.CodRegrasICMS)).Select(x => new { Regra = x.CodRegrasICMS, Cod = x.CodClientes }).ToList();
            var categorias = db.TAB_RegrasICMSProdutosCategoriaFiscal.Where(x => codRegras.Contains(x.CodRegrasICMS)).Select(x => new { Regra = x.CodRegrasICMS, Cod = x.CodProdutosCategoriaFiscal }).ToList();
            var ncms = db.TAB_RegrasICMSNCM.Where(x => codRegras.Contains(x.CodRegrasICMS ?? 0)).Select(x => new { Regra = x.CodRegrasICMS ?? 0, x.NCM, x.CEST }).ToList();

            foreach (var regra in regras)
            {
                // Whether some item named this rule explicitly.
                bool informada = regrasInformadas.Contains(regra.Cod);

                // Each dimension narrows to the rule's links that occur in the sale, or the
                // wildcard 0 when it has none.
                var codEmpresas = VinculosDaVenda(empresas.Where(x => x.Regra == regra.Cod).Select(x => x.Cod).ToList(), empresasVenda);
                var codNaturezas = VinculosDaVenda(naturezas.Where(x => x.Regra == regra.Cod).Select(x => x.Cod).ToList(), new[] { codNatureza });
                var codClientes = VinculosDaVenda(clientes.Where(x => x.Regra == regra.Cod).Select(x => x.Cod).ToList(), new[] { codCliente });
                var codCategorias = VinculosDaVenda(categorias.Where(x => x.Regra == regra.Cod).Select(x => x.Cod).ToList(), categoriasVenda);
                // The rule's own NCM column serves when it has no NCM links.
                var ncmsRegra = ncms.Where(x => x.Regra == regra.Cod).Select(x => new { NCM = (x.NCM ?? string.Empty).Trim(), CEST = (x.CEST ?? string.Empty).Trim() }).ToList();
                var coringaNCM = new { NCM = (regra.NCM ?? string.Empty).Trim(), CEST = string.Empty };
                var codNCMs = NCMsDaVenda(ncmsRegra, x => x.NCM, ncmsVenda, coringaNCM);
                // Without NCM links, a rule whose own NCM prefixes no product NCM is dropped: rule
                // NCM "1005" against sale NCMs {"12019000"} clears the list. An empty rule NCM
                // keeps the wildcard.
                if (ncmsRegra.Count == 0 && coringaNCM.NCM != string.Empty && !ncmsVenda.Any(n => n.StartsWith(coringaNCM.NCM)))
                    codNCMs.Clear();

                // A rule named on an item keeps one entry with every dimension as wildcard, even
                // when its links or its NCM check above left it out.
                if (informada)
                {
                    // Only the rule's values matter for a rule chosen on the item.
                    codEmpresas = new List<int> { 0 }; codNaturezas = new List<int> { 0 }; codClientes = new List<int> { 0 }; codCategorias = new List<int> { 0 };
                    codNCMs = new[] { new { NCM = string.Empty, CEST = string.Empty } }.ToList();
                }

                // One entry per combination of the kept values: 2 companies, 1 operation type, 1
                // customer, 3 categories and 1 NCM give 6 entries. Any empty list gives none.
                foreach (var codEmpresa in codEmpresas)
                    foreach (var codNaturezaRegra in codNaturezas)
                        foreach (var codClienteRegra in codClientes)
                            foreach (var codCategoria in codCategorias)
                                foreach (var ncm in codNCMs)
                                    Venda.RegrasICMS.Add(NovaRegraICMS(regra, codEmpresa, codNaturezaRegra, codClienteRegra, codCategoria, ncm.NCM, ncm.CEST));
            }
        }

        /// <summary>
        /// Dimension values come from the arguments, so each copy of a rule differs only in them;
        /// every other value is read from the rule row, nulls turned into defaults, and a
        /// person-type above 1 treated as both.
        /// </summary>
        private static RegraICMS NovaRegraICMS(TAB_RegrasICMS regra, int codEmpresa, int codNatureza, int codCliente, int codCategoria, string ncm, string cest)
        {
            return new RegraICMS
            {
                Cod = regra.Cod,
                CodEmpresa = codEmpresa,
                CodNaturezaOperacao = codNatureza,
                CodCliente = codCliente,
                CodProdutoCategoriaFiscal = codCategoria,
                NCM = ncm,
                CEST = cest,
                CodProduto = regra.CodProdutos.GetValueOrDefault(),
                CodClienteAtividadeFiscal = regra.CodClientesAtividadeFiscal.GetValueOrDefault(),
                CFOP = (regra.CFOP ?? string.Empty).Trim(),
                CFOPDestino = regra.CFOPDestino ?? string.Empty,
                Regiao = regra.Regiao ?? string.Empty,
                // A null registration, person type or contributor filter means both.
                TipoInscricaoEstadual = (TipoInscricaoEstadual)regra.InscricaoEstadual.GetValueOrDefault((byte)TipoInscricaoEstadual.Ambos),
                RegimeCliente = (RegimeCliente)regra.CodRegime.GetValueOrDefault(),
                TipoPessoa = regra.TipoPessoa.HasValue && regra.TipoPessoa.Value <= 1 ? (TipoPessoaRegraICMS)regra.TipoPessoa.Value : TipoPessoaRegraICMS.Ambos,
                ContribuinteICMS = (ContribuinteICMS)regra.ContribuinteICMS.GetValueOrDefault((byte)ContribuinteICMS.Ambos),
                OrigemProduto = (OrigemProduto)regra.Origem.GetValueOrDefault((int)OrigemProduto._99),
                MVA = regra.MVA.GetValueOrDefault(),
                AliquotaICMS = regra.Aliquota.GetValueOrDefault(),
                PercentualBaseCalculoICMS = regra.Base.GetValueOrDefault(),
                AliquotaInternaUFDestino = regra.AliquotaST.GetValueOrDefault(),
                PercentualBaseCalculoICMSST = regra.BaseST.GetValueOrDefault(),
                MensagemICMS = regra.Mensagem ?? string.Empty,
                AliquotaICMDiferido = regra.AliquotaICMDiferido.GetValueOrDefault(),
                PercentualCargaTributariaMedia = regra.PercentualCargaTributariaMedia.GetValueOrDefault(),
                AliquotaICMSFCP = regra.AliquotaFCPICMS.GetValueOrDefault(),
                CalcularValorFCPBaseCheia = regra.CalcularValorFCPBaseCheia.GetValueOrDefault(),
                CST = regra.CST ?? string.Empty,
                CSOSN = regra.CSOSN ?? string.Empty,
                NaoCalcularIPI = regra.NaoCalcularIPI.GetValueOrDefault() == 1,
                NaoCalcularDIFAL = regra.NaoCalcularDIFAL.GetValueOrDefault(),
                TipoBaseCalculoDIFAL = regra.TipoBaseCalculoDifal,
                BaseCalculoDIFAL = regra.BaseCalculoDIFAL.GetValueOrDefault(),
                IncluirIPIBaseICMS = regra.IncluirIPIBaseICMS.GetValueOrDefault() == 1,
                NaoSubtrairICMSProprioDaST = regra.NaoSubtrairICMSProprioDaST.GetValueOrDefault() == 1,
                NaoIncluirFreteBaseICMS = regra.NaoIncluirValorFreteBaseICMS.GetValueOrDefault(),
                NaoIncluirValorFreteBaseIPI = regra.NaoIncluirValorFreteBaseIPI.GetValueOrDefault(),
                NaoConsiderarMVAST = regra.NaoConsiderarMVaST.GetValueOrDefault() == 1,
                SubtrairICMdaSTReduzindoBaseST = regra.SubtrairICMdaSTreduzindoBaseST.GetValueOrDefault() == 1,
                CodigoBeneficioFiscal = regra.CodigoBeneficioFiscal,
                DesconsiderarIcmsDesoneradoTotalNF = regra.DesconsiderarIcmsDesoneradoTotalNF.GetValueOrDefault(),
                PrecoAbaixoPauta = regra.PrecoAbaixoPauta,
                NaoAplicarCalculoSTNormativa39 = regra.NaoAplicarCalculoSTNormativa39.GetValueOrDefault(),
                CodigoMotivoDesoneracaoICMS = (CodigoMotivoDesoneracaoICMS)regra.CodigoMotivoDesoneracaoICMS.GetValueOrDefault(),
                FormatoCalculoIcmsDesonerado = (Jalritor.Util.FormatoCalculoIcmsDesonerado)(int)regra.CalculoIcmsDesonerado.GetValueOrDefault(),
                TipoCalculoDIFAL = (Jalritor.Impostos.TipoCalculoDIFAL)(int)regra.TipoCalculoDIFAL,
                FormatoCalculoBaseICMSIPI = (Jalritor.Impostos.FormatoCalculoBaseICMSIPI)(int)regra.FormatoCalculoBaseICMSIPI.GetValueOrDefault(),
                CSTIPI = regra.CSTIPI,
                CodigoEnquadramentoIPI = regra.CodigoEnquadramentoIPI.GetValueOrDefault(),
                CalcularFundoReformaRS = regra.CalcularFundoReformaRS,
                PercentualFundoReformaRS = regra.PercentualFundoReformaRS,
                TipoCustoBaseCalculoICMS = regra.TipoCustoBaseCalculoICMS,
                TipoCustoBaseCalculoIPI = regra.TipoCustoBaseCalculoIPI,
                // A rule saved before this option existed does not look up the state's rate: its
                // own rate applies.
                BuscaAliquotaInterestadualUF = regra.BuscaAliquotaInterestadualUF ?? false
            };
        }

        /// <summary>
        /// The PIS/COFINS rules, each once per company, operation type, fiscal category and NCM
        /// link of this sale, like the ICMS rules.
        /// </summary>
        private void CarregarDadosRegrasPisCofins(List<ItemVenda> itensVenda)
        {
            // Same preconditions as the ICMS rules: companies, products, operation type and
            // customer already in Venda.
            var empresasVenda = Venda.Empresa.Select(x => x.Cod).ToList();
            var categoriasVenda = Venda.Produtos.Select(x => x.CodProdutoCategoriaFiscal).Distinct().ToList();
            var ncmsVenda = Venda.Produtos.Select(x => x.NCM).Distinct().ToList();
            int codNatureza = Venda.NaturezaOperacao.Cod;
            int codCliente = Venda.Cliente.Cod;

            // Customers are not a link table here: a rule is read when its own customer column is
            // empty or equals this customer. No active flag is checked.
            var regras = db.TAB_RegrasPisCofins.AsNoTracking().Where(r => (r.CodClientes ?? 0) == 0 || r.CodClientes == codCliente).ToList();
            var codRegras = regras.Select(r => r.Cod).ToList();

            // Link rows for all candidate rules, read once; null companies become 0.
            var empresas = db.TAB_RegrasPisCofinsEmpresas.Where(x => codRegras.Contains(x.CodRegrasPisCofins)).Select(x => new { Regra = x.CodRegrasPisCofins, Cod = x.CodEmpresas ?? 0 }).ToList();
            var naturezas = db.TAB_RegrasPisCofinsNaturezaOperacao.Where(x => codRegras.Contains(x.CodRegrasPisCofins)).Select(x => new { Regra = x.CodRegrasPisCofins, Cod = x.CodNaturezaOperacao }).ToList();
            var categorias = db.TAB_RegrasPisCofinsProdutosCategoriaFiscal.Where(x => codRegras.Contains(x.CodRegrasPisCofins)).Select(x => new { Regra = x.CodRegrasPisCofins, Cod = x.CodProdutosCategoriaFiscal }).ToList();
            var ncms = db.TAB_RegrasPisCofinsNCM.Where(x => codRegras.Contains(x.CodRegrasPisCofins ?? 0)).Select(x => new { Regra = x.CodRegrasPisCofins ?? 0, x.NCM }).ToList();

            foreach (var regra in regras)
            {
                // There is no customer dimension, so the copies vary only by company, operation
                // type, category and NCM.
                var codEmpresas = VinculosDaVenda(empresas.Where(x => x.Regra == regra.Cod).Select(x => x.Cod).ToList(), empresasVenda);
                var codNaturezas = VinculosDaVenda(naturezas.Where(x => x.Regra == regra.Cod).Select(x => x.Cod).ToList(), new[] { codNatureza });
                var codCategorias = VinculosDaVenda(categorias.Where(x => x.Regra == regra.Cod).Select(x => x.Cod).ToList(), categoriasVenda);
                // NCM links are plain strings, trimmed, and the rule's own NCM column is the
                // wildcard, as in the ICMS rules.
                var ncmsRegra = ncms.Where(x => x.Regra == regra.Cod).Select(x => (x.NCM ?? string.Empty).Trim()).ToList();
                string coringaNCM = (regra.NCM ?? string.Empty).Trim();
                var codNCMs = NCMsDaVenda(ncmsRegra, x => x, ncmsVenda, coringaNCM);
                // Drops a rule without NCM links whose own NCM prefixes no product NCM of the
                // sale.
                if (ncmsRegra.Count == 0 && coringaNCM != string.Empty && !ncmsVenda.Any(n => n.StartsWith(coringaNCM)))
                    codNCMs.Clear();

                // One entry per combination; an empty dimension leaves the rule out.
                foreach (var codEmpresa in codEmpresas)
                    foreach (var codNaturezaRegra in codNaturezas)
                        foreach (var codCategoria in codCategorias)
                            foreach (var ncm in codNCMs)
                            {
                                // The rule row gives everything but the dimensions; a true PIS or
                                // COFINS flag means taxed, false or null exempt, and null credit
                                // or contribution codes are read as "0" before conversion to their
                                // enums.
                                Venda.RegrasPisCofins.Add(new RegraPisCofins
                                {
                                    Cod = regra.Cod,
                                    CodEmpresa = codEmpresa,
                                    CodNaturezaOperacao = codNaturezaRegra,
                                    CodProdutoCategoriaFiscal = codCategoria,
                                    NCM = ncm,
                                    CodCliente = regra.CodClientes.GetValueOrDefault(),
                                    CodProduto = regra.CodProdutos.GetValueOrDefault(),
                                    RegimeCliente = (RegimeCliente)regra.CodRegime.GetValueOrDefault(),
                                    TipoPessoa = regra.TipoPessoa.HasValue && regra.TipoPessoa.Value <= 1 ? (TipoPessoaRegraICMS)regra.TipoPessoa.Value : TipoPessoaRegraICMS.Ambos,
                                    CFOP = (regra.CFOP ?? string.Empty).Trim(),
                                    Pis = regra.Pis.GetValueOrDefault() ? TipoPisCofins.Tributado : TipoPisCofins.Isento,
                                    CSTPis = regra.CSTPis ?? string.Empty,
                                    AliquotaPis = regra.AliquotaPis.GetValueOrDefault(),
                                    Cofins = regra.Cofins.GetValueOrDefault() ? TipoPisCofins.Tributado : TipoPisCofins.Isento,
                                    CSTCofins = regra.CSTCofins ?? string.Empty,
                                    AliquotaCofins = regra.AliquotaCofins.GetValueOrDefault(),
                                    TipoCreditoPisCofins = (regra.CodTipoCreditoPisCofins ?? "0").RetornaEnum<TipoCreditoPisCofins>(),
                                    CodigoContribuicaoSocial = (regra.CodigoContribuicaoSocial ?? "0").RetornaEnum<CodigoContribuicaoSocial>(),
                                    NaturezaReceitaPisCofins = regra.NaturezaReceitaPisCofins ?? string.Empty,
                                    BaseCalculoCreditoPisCofins = regra.BaseCalculoCreditoPisCofins.Decimal(),
                                    UtilizarLucroBaseCalculoPisCofins = regra.UtilizarLucroBaseCalculoPisCofins.GetValueOrDefault(),
                                    DiminuirValorICMBasePisCofins = regra.DiminuirValorICMBasePisCofins.GetValueOrDefault(),
                                    DiminuirValorSTBasePisCofins = regra.DiminuirValorSTBasePisCofins.GetValueOrDefault(),
                                    PercentualReducaoBaseCalculoPisCofins = regra.PercentualReducaoBaseCalculoPisCofins.GetValueOrDefault(),
                                    Mensagem = regra.Mensagem ?? string.Empty
                                });
                            }
            }
        }

        /// <summary>
        /// The PIS/COFINS withholding rules of the sale's companies, customer and operation type
        /// (a rule with no company, customer or operation type serves every one).
        /// </summary>
        private void CarregarDadosRegrasPisCofinsRetencao(List<ItemVenda> itensVenda)
        {
            // Needs the companies, operation type and customer already loaded.
            var empresasVenda = Venda.Empresa.Select(x => x.Cod).ToList();
            int codNatureza = Venda.NaturezaOperacao.Cod;
            int codCliente = Venda.Cliente.Cod;

            // The whole match is done in the query: an empty company, customer or operation type
            // column fits any sale, otherwise it must equal the sale's. There are no link tables,
            // so each rule is handed over once.
            var regras = db.TAB_RegrasPisCofinsRetencao.AsNoTracking().Where(r => ((r.CodEmpresas ?? 0) == 0 || empresasVenda.Contains(r.CodEmpresas ?? 0))
                                                                && ((r.CodClientes ?? 0) == 0 || r.CodClientes == codCliente)
                                                                && ((r.CodNaturezaOperacao ?? 0) == 0 || r.CodNaturezaOperacao == codNatureza)).ToList();

            foreach (var regra in regras)
            {
                // The NCM is passed on trimmed and unmatched; null rates become 0 and the invoice
                // message goes in as Mensagem.
                Venda.RegrasPisCofinsRetencao.Add(new RegraPisCofinsRetencao
                {
                    Cod = regra.Cod,
                    CodEmpresa = regra.CodEmpresas.GetValueOrDefault(),
                    CodCliente = regra.CodClientes.GetValueOrDefault(),
                    CodNaturezaOperacao = regra.CodNaturezaOperacao.GetValueOrDefault(),
                    NCM = (regra.NCM ?? string.Empty).Trim(),
                    AliquotaRetencaoPis = regra.AliquotaRetencaoPis.GetValueOrDefault(),
                    AliquotaRetencaoCofins = regra.AliquotaRetencaoCofins.GetValueOrDefault(),
                    Mensagem = regra.MensagemNF ?? string.Empty
                });
            }
        }

        /// <summary>
        /// The general settings of the calculation and the NCMs subject to the RS reform fund.
        /// </summary>
        private void CarregarDadosConfiguracoes()
        {
            // With no general settings row the engine settings keep their defaults; the NCM list
            // below is read either way.
            var confGeral = db.ConfGeral;
            if (confGeral != null)
            {
                // Null flags become false and null codes 0.
                Venda.Configuracao.SolicitarCFOPProduto = confGeral.SolicitarCFOPProduto.GetValueOrDefault();
                Venda.Configuracao.CalcularDIFALApenasClientesNaoContribuintesICMS = confGeral.CalcularDIFALApenasClientesNaoContribuintesICMS.GetValueOrDefault();
                Venda.Configuracao.TipoReducaoBaseCalculoST = confGeral.TipoReducaoBaseCalculoST.GetValueOrDefault();
                // Left at 0 when not set; the engine then reduces the base before the formula.
                Venda.Configuracao.ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual = (Jalritor.Impostos.Cadastros.ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual)(int)confGeral.ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual.GetValueOrDefault();
            }

            // Null NCMs are left out; the rest go in as stored, untrimmed.
            Venda.Configuracao.NCMsFundoReformaRS = db.TAB_ConfiguradorGeralNCMFundoReformaRS.Where(x => x.NCM != null).Select(x => x.NCM).ToList();
        }

        /// <summary>
        /// The FCP rates per NCM of the customer's state.
        /// </summary>
        private void CarregarDadosConfiguracaoFCP()
        {
            // The customer's state must already be set by CarregarDadosCliente, or no rows match.
            string estado = Venda.Cliente.Estado;

            // Rows with no NCM are skipped.
            var configuracoes = db.TAB_ConfiguracaoFCP.Where(x => x.UF == estado && x.NCM != null)
                                  .Select(x => new { x.NCM, x.AliquotaFCP, x.FinalidadeTributacao }).ToList();

            foreach (var configuracao in configuracoes)
            {
                // The NCM is trimmed, a null rate becomes 0 and the purpose code is cast to its
                // enum, null giving its 0 member.
                Venda.ConfiguracaoFCP.Add(new ConfiguracaoFCP
                {
                    NCM = configuracao.NCM.Trim(),
                    Aliquota = configuracao.AliquotaFCP.GetValueOrDefault(),
                    FinalidadeTributacao = (FinalidadeTributacaoFCP)configuracao.FinalidadeTributacao.GetValueOrDefault()
                });
            }
        }

        /// <summary>
        /// The items as the engine takes them, with the shares of discount, surcharge and freight
        /// already worked out.
        /// </summary>
        private void CarregarDadosItensVenda(List<ItemVenda> itensVenda)
        {
            // Items are added in the order given, each once, with the discount, surcharge and
            // freight shares as the caller computed them.
            foreach (var item in itensVenda)
            {
                // CodChave goes along so the engine's results can be tied back to the caller's
                // item; CodRegraICMSInformada links to the rule forced in CarregarDadosRegrasICMS.
                Venda.ItensVenda.Add(new Jalritor.Impostos.Impostos.ItemVenda
                {
                    CodChave = item.CodChave,
                    CodEmpresa = item.CodEmpresa,
                    CodProduto = item.CodProduto,
                    Servico = item.Servico,
                    QuantidadeLiquida = item.QuantidadeLiquida,
                    ValorUnitario = item.ValorUnitario,
                    ValorDesconto = item.ValorDesconto,
                    ValorAcrescimo = item.ValorAcrescimo,
                    ValorFrete = item.ValorFrete,
                    CustoReposicao = item.CustoReposicao,
                    ValorII = item.ValorII,
                    CodRegraICMSInformada = item.CodRegraICMSInformada
                });
            }
        }
    }
}
