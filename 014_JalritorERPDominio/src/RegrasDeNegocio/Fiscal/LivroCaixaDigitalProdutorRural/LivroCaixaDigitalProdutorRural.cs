/*
 * Builds the rural producer's cash book from the database through one shared context.
 * CarregarDados calls three steps in a fixed order. First it loads the properties, then the
 * movements of only those property codes, then the monthly summary. The summary is built from the
 * movements' running balances. Each step runs a few set-based queries and joins the results in
 * memory through dictionaries and lists. The balance is rebuilt from zero on every load.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural
{
    /// <summary>
    /// Loads the rural producer's digital cash book of a period: the companies chosen stand for the
    /// producer's rural properties, their participants for the third parties sharing them, and
    /// the bank and cash entries of the chosen banks whose account of the chart is marked to go to
    /// the book (IncluirMovimentoContabilLCDPR) for its movements.
    /// </summary>
    public class LivroCaixaDigitalProdutorRural
    {
        private readonly DataBaseEntities db;

        public LivroCaixaDigitalProdutorRural(DataBaseEntities db)
        {
            this.db = db;
        }

        /// <summary>
        /// The order matters. Movements need the codes of the properties already loaded, and the
        /// monthly summary reads SaldoFinal values that CarregarMovimentos has already accumulated.
        /// </summary>
        public LCDPR CarregarDados(FiltrosLivroCaixaDigitalProdutorRural filtros)
        {
            var livro = new LCDPR();
            livro.listaCadastroImoveisRurais = CarregarImoveis(filtros);
            // Only codes of companies that exist reach the movement query. A code in the filter
            // with no matching company gives neither a property nor movements.
            var codImoveis = livro.listaCadastroImoveisRurais.Select(i => i.CodigoImovel).ToList();
            livro.listaDemonstrativoResultadoAtividadeRural = CarregarMovimentos(filtros, codImoveis);
            livro.listaResumoMensalDemonstrativoResultadoAtividadeRural = ResumirPorMes(livro.listaDemonstrativoResultadoAtividadeRural);
            return livro;
        }

        /// <summary>
        /// The chosen companies (every one when none is chosen) with their address, and the
        /// participants of each with their share.
        /// </summary>
        private List<CadastroImoveisRurais> CarregarImoveis(FiltrosLivroCaixaDigitalProdutorRural filtros)
        {
            // A null company list is treated like an empty one, so both select every company.
            var codEmpresas = filtros.CodEmpresas ?? new List<int>();
            var empresas = db.TAB_Empresas.AsQueryable();
            if (codEmpresas.Count > 0)
                empresas = empresas.Where(e => codEmpresas.Contains(e.Cod));

            // The left join keeps a company whose city is missing. The property still appears,
            // only without Cidade and UF. Ordering by code fixes the order of the properties in
            // the book.
            var imoveis = (from e in empresas
                           join c in db.TAB_Cidades on e.CodCidades equals (int?)c.Cod into cidades
                           from c in cidades.DefaultIfEmpty()
                           orderby e.Cod
                           select new CadastroImoveisRurais
                           {
                               CodigoImovel = e.Cod,
                               NomeImovel = e.Descricao,
                               CAEPF = e.NumeroCAEPF,
                               InscricaoEstadual = e.InscricaoEstadual,
                               Endereco = e.Endereco,
                               Numero = e.EnderecoNr,
                               Bairro = e.Bairro,
                               Cidade = c.Descricao,
                               UF = c.Estado,
                               CEP = e.CEP,
                               PercentualParticipacao = e.PercentualParticipacaoExploracaoImovel
                           }).ToList();

            // Participants for all properties come from one query and are split per property in
            // memory. This avoids one query per property.
            var codImoveis = imoveis.Select(i => i.CodigoImovel).ToList();
            var participantes = (from p in db.TAB_EmpresasClientesParticipantesLivroCaixaDigitalProdutorRural
                                 where codImoveis.Contains(p.CodEmpresas)
                                 orderby p.Cod
                                 select new { p.CodEmpresas, p.TAB_Clientes.Descricao, p.TAB_Clientes.TipoPessoa, p.TAB_Clientes.CPF, p.TAB_Clientes.CNPJ, p.PercentualParticipacao })
                                 .ToList();

            // A property with no participants gets an empty list, not null. Participants keep the
            // order of their own code. The document is the CNPJ when TipoPessoa is true, and the
            // CPF when it is false or null.
            foreach (var imovel in imoveis)
                imovel.CadastrosTerceiros = participantes.Where(p => p.CodEmpresas == imovel.CodigoImovel)
                                                         .Select(p => new CadastroTerceiros
                                                         {
                                                             CodigoImovel = p.CodEmpresas,
                                                             Nome = p.Descricao,
                                                             Documento = FormatHelper.CPF_CNPJ(p.TipoPessoa == true ? p.CNPJ : p.CPF),
                                                             PercentualParticipacao = p.PercentualParticipacao
                                                         }).ToList();
            return imoveis;
        }

        /// <summary>
        /// The period's entries of the properties in the chosen banks (every bank when none is
        /// chosen) whose account goes to the book, in date order, with the balance after each. The
        /// document type is the one of the title the entry settles or, for an entry the statement
        /// settings post, the one of the setting of its bank, account and history.
        /// </summary>
        private List<DemonstrativoResultadoAtividadeRural> CarregarMovimentos(FiltrosLivroCaixaDigitalProdutorRural filtros, List<int> codImoveis)
        {
            DateTime dataInicial = filtros.DataInicial.Date;
            // The end date is exclusive on the following midnight, so the whole last day counts
            // whatever its time. Example: a final date of the 31st keeps entries before 00:00 on
            // the 1st of the next month.
            DateTime dataFinal = filtros.DataFinal.Date.AddDays(1);
            var codBancos = filtros.CodBancos ?? new List<int>();

            // An entry counts only when its chart account exists and is flagged true. An entry
            // without an account, or with the flag false or null, never enters the book.
            var lancamentos = db.TAB_FinanceiroBancosCaixa.Where(m => codImoveis.Contains(m.CodEmpresas) && m.Data >= dataInicial && m.Data < dataFinal
                                                                      && db.TAB_ContabilidadePlanoContas.Any(pc => pc.Cod == m.CodPlanoContas && pc.IncluirMovimentoContabilLCDPR == true));
            // With a bank filter, entries with no bank are dropped. Without a filter they stay and
            // come out with CodigoConta 0 and a null Conta.
            if (codBancos.Count > 0)
                lancamentos = lancamentos.Where(m => m.CodBancos.HasValue && codBancos.Contains(m.CodBancos.Value));

            // Date, then code, is the order in which the running balance is accumulated. The code
            // breaks ties between entries of the same date, so the balances are repeatable.
            var movimentos = lancamentos.OrderBy(m => m.Data).ThenBy(m => m.Cod)
                                        .Select(m => new { m.Cod, m.Data, m.CodEmpresas, m.CodBancos, m.Numero, m.Historico, m.Tipo, m.Valor, m.CodPlanoContas, m.CodFinanceiroTitulosPagamentos })
                                        .ToList();

            var codPagamentos = movimentos.Where(m => m.CodFinanceiroTitulosPagamentos.HasValue).Select(m => m.CodFinanceiroTitulosPagamentos.Value).Distinct().ToList();
            // Titles are keyed by payment code for the per-entry lookup. The client join is a left
            // join, so a title without a client yields null person data.
            var titulos = (from p in db.TAB_FinanceiroTitulosPagamentos
                           join t in db.TAB_FinanceiroTitulos on p.CodFinanceiroTitulos equals (int?)t.Cod
                           join c in db.TAB_Clientes on t.CodClientes equals (int?)c.Cod into clientes
                           from c in clientes.DefaultIfEmpty()
                           where codPagamentos.Contains(p.Cod)
                           select new { p.Cod, t.TipoDocumentoLivroCaixaDigitalProdutorRural, c.TipoPessoa, c.CPF, c.CNPJ })
                           .ToList().ToDictionary(t => t.Cod);

            // Bank names and statement settings are fetched only for banks that occur among the
            // movements.
            var codBancosMovimentos = movimentos.Where(m => m.CodBancos.HasValue).Select(m => m.CodBancos.Value).Distinct().ToList();
            var bancos = db.TAB_Bancos.Where(b => codBancosMovimentos.Contains(b.Cod)).Select(b => new { b.Cod, b.Descricao }).ToList().ToDictionary(b => b.Cod, b => b.Descricao);
            // Settings with no document type are left out. The fallback lookup below therefore
            // finds only a setting that can actually supply a type.
            var configuracoes = db.TAB_FinanceiroBancosCaixaExtratosConfig.Where(c => codBancosMovimentos.Contains(c.CodBancos) && c.TipoDocumentoLivroCaixaDigitalProdutorRural != null)
                                  .Select(c => new { c.CodBancos, c.CodPlanoContas, c.Historico, c.TipoDocumentoLivroCaixaDigitalProdutorRural }).ToList();

            var lista = new List<DemonstrativoResultadoAtividadeRural>();
            // The balance starts at zero, so entries before the period never affect it.
            decimal saldo = 0;
            foreach (var m in movimentos)
            {
                var titulo = m.CodFinanceiroTitulosPagamentos.HasValue && titulos.ContainsKey(m.CodFinanceiroTitulosPagamentos.Value) ? titulos[m.CodFinanceiroTitulosPagamentos.Value] : null;
                // The title's type wins. If the title's type is null, or there is no title, the
                // first setting with the same bank, account and exactly equal history is used.
                // Otherwise the type stays null.
                byte? tipoDocumento = titulo?.TipoDocumentoLivroCaixaDigitalProdutorRural
                                      ?? configuracoes.Where(c => c.CodBancos == m.CodBancos && c.CodPlanoContas == m.CodPlanoContas && c.Historico == m.Historico)
                                                      .Select(c => c.TipoDocumentoLivroCaixaDigitalProdutorRural).FirstOrDefault();
                // Tipo true is a receipt. False or null is treated as a payment.
                bool entrada = m.Tipo == true;
                // A null value still produces a row, worth 0, which leaves the balance unchanged.
                decimal valor = m.Valor ?? 0;
                // Example: a receipt of 100 then a payment of 30 gives balances of 100 and then
                // 70.
                saldo += entrada ? valor : -valor;

                // The description is filled only for codes defined in Enumerados.TipoDocumento, so
                // an undefined code such as 9 leaves it null. The participant's document comes
                // only from a settled title's client. TipoLancamento is 1 for a receipt and 2 for
                // a payment.
                lista.Add(new DemonstrativoResultadoAtividadeRural
                {
                    Data = m.Data.Value,
                    CodigoImovel = m.CodEmpresas,
                    CodigoConta = m.CodBancos ?? 0,
                    Conta = m.CodBancos.HasValue && bancos.ContainsKey(m.CodBancos.Value) ? bancos[m.CodBancos.Value] : null,
                    NumeroDocumento = m.Numero,
                    TipoDocumento = tipoDocumento,
                    DescricaoTipoDocumento = tipoDocumento.HasValue && Enum.IsDefined(typeof(Enumerados.TipoDocumento), (int)tipoDocumento.Value)
                                             ? ((Enumerados.TipoDocumento)tipoDocumento.Value).RetornaDescricaoDoEnumerado() : null,
                    Historico = m.Historico,
                    DocumentoParticipante = titulo == null ? null : FormatHelper.CPF_CNPJ(titulo.TipoPessoa == true ? titulo.CNPJ : titulo.CPF),
                    TipoLancamento = (byte)(entrada ? 1 : 2),
                    ValorEntrada = entrada ? valor : 0,
                    ValorSaida = entrada ? 0 : valor,
                    SaldoFinal = saldo
                });
            }
            return lista;
        }

        /// <summary>
        /// The receipts and payments of each month with movements, and the balance at its end.
        /// </summary>
        private static List<ResumoMensalDemonstrativoResultadoAtividadeRural> ResumirPorMes(List<DemonstrativoResultadoAtividadeRural> movimentos)
        {
            // Months with no movements get no summary row. The movements arrive in date order, and
            // GroupBy keeps that order inside each group, so Last gives the balance after the
            // month's final entry. Example: a month whose entries leave balances of 100 and 70 is
            // summarised with SaldoFinal 70.
            return movimentos.GroupBy(m => new { m.Data.Year, m.Data.Month })
                             .OrderBy(g => g.Key.Year).ThenBy(g => g.Key.Month)
                             .Select(g => new ResumoMensalDemonstrativoResultadoAtividadeRural
                             {
                                 Mes = string.Format("{0:00}/{1:0000}", g.Key.Month, g.Key.Year),
                                 ValorEntrada = g.Sum(m => m.ValorEntrada),
                                 ValorSaida = g.Sum(m => m.ValorSaida),
                                 SaldoFinal = g.Last().SaldoFinal
                             }).ToList();
        }
    }
}
