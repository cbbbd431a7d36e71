/*
 * Builds a fortnightly technical-loss statement for grains held for one client and one product,
 * and renders it either into an UpdatePanel or as a byte array. GerarRelatorio validates the
 * filters, then CarregaDados loads the product's grain settings and the receiving and invoice
 * movements. It inserts storage and loss marker rows on the 16th and the 1st of each month, walks
 * every row in date order to keep a running balance in kilograms, and derives the three summary
 * tables from the finished statement. Every step reads and writes the instance fields, so each
 * call to Gerar or GerarBytes replaces the state of the previous one.
 */
using Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util.UI.Mensagens;
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using System.Web.UI;
using Jalritor.Util;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal
{

    /// <summary>
    /// Extrato Quebra Técnica Quinzenal
    /// </summary>
    public partial class ExtratoQuebraTecnicaQuinzenal
    {
        /// <summary>
        /// Per-run state shared by the loading steps: filtros is set first, Produto and the
        /// movement lists next, and Extratos must exist before any summary is built.
        /// </summary>
        UpdatePanel upp;
        FiltrosExtratoQuebraTecnicaQuinzenal filtros;
        MV_Produto Produto;
        List<MV_ExtratoQuebraTecnicaQuinzenal> Romaneios;
        List<MV_ExtratoQuebraTecnicaQuinzenal> Notas;
        /// <summary>
        /// Romaneios and Notas joined and sorted by date; this is the raw input to the statement.
        /// </summary>
        List<MV_ExtratoQuebraTecnicaQuinzenal> Movimentacao;
        /// <summary>
        /// Final statement rows with running balances, which also feed every summary.
        /// </summary>
        List<MV_ExtratoQuebraTecnicaQuinzenal> Extratos;
        List<MV_ResumoArmazenagem> ResumoArmazenagem;
        List<MV_ResumoQuebraTecnica> ResumoQuebraTecnica;
        List<MV_ResumoRecepcao> ResumoRecepcao;
        List<DateTime> Datas;
        DataBaseEntities db = null;

        /// <summary>
        /// When no context is passed, a new DataBaseEntities is created and owned by this instance.
        /// </summary>
        public ExtratoQuebraTecnicaQuinzenal(UpdatePanel upp, DataBaseEntities db = null)
        {
            this.db = db ?? new DataBaseEntities();
            this.upp = upp;
        }

        public void Gerar(FiltrosExtratoQuebraTecnicaQuinzenal filtros)
        {
            // Renders into the UpdatePanel given at construction; GerarBytes builds the same
            // report but returns the rendered bytes instead.
            GerarRelatorio(filtros).Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosExtratoQuebraTecnicaQuinzenal filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        /// <summary>
        /// Validation must run before loading, because the queries use the filter codes and the
        /// balance loop needs the product's sack weight and loss rate.
        /// </summary>
        private ReportViewer GerarRelatorio(FiltrosExtratoQuebraTecnicaQuinzenal filtros)
        {
            this.filtros = filtros;

            ValidaFiltros();
            CarregaDados();

            ReportViewer viewer = new ReportViewer();
            viewer.ReportDefinition = Rec_ExtratoQuebraTecnicaQuinzenal.ExtratoQuebraTecnicaQuinzenal;
            viewer.ReportDataSource.Add(new ReportDataSource("MV_ExtratoQuebraTecnicaQuinzenal", Extratos));
            viewer.ReportDataSource.Add(new ReportDataSource("MV_ResumoArmazenagem", ResumoArmazenagem));
            viewer.ReportDataSource.Add(new ReportDataSource("MV_ResumoQuebraTecnica", ResumoQuebraTecnica));
            viewer.ReportDataSource.Add(new ReportDataSource("MV_ResumoRecepcao", ResumoRecepcao));

            // Only the first selected company supplies the logo, which is why ValidaFiltros
            // requires at least one company.
            viewer.CodEmpresaLogo = filtros.CodEmpresas[0];
            viewer.ReportParameter.Add("Cliente", filtros.ClienteCodigoDescricao);
            viewer.ReportParameter.Add("Produto", $"{Produto.Cod} - {Produto.Descricao}");
            viewer.ReportParameter.Add("Safra", filtros.Safra.ToString());
            viewer.ReportParameter.Add("Empresa", filtros.Empresa.First().ToString());            
            viewer.ReportParameter.Add("InscricaoEstadual", filtros.InscricaoEstadual);
            // The period parameter is added only when both dates are given; a report filtered by
            // harvest alone has no period.
            if (filtros.DataInicial.HasValue && filtros.DataFinal.HasValue)
            {
                string periodo = string.Format("{0:dd/MM/yyyy} à {1:dd/MM/yyyy}", filtros.DataInicial.Value, filtros.DataFinal.Value);
                viewer.ReportParameter.Add("Periodo", periodo);
            }
            viewer.Width = 45.9M;
            viewer.ModoImpressao = filtros.ModoImpressao;

            return viewer;
        }

        /// <summary>
        /// Raises RegraDeNegocioException on the first broken rule, naming the offending property
        /// so the screen can mark that field.
        /// </summary>
        private void ValidaFiltros()
        {
            if (filtros == null) throw new RegraDeNegocioException("Nenhum filtro informado.");
            if (filtros.CodEmpresas == null || filtros.CodEmpresas.Count == 0) throw new RegraDeNegocioException("Informe ao menos uma empresa.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.CodEmpresas)));
            if (filtros.CodClientes == 0) throw new RegraDeNegocioException("Informe o cliente.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.CodClientes)));
            if (filtros.CodProdutos == 0) throw new RegraDeNegocioException("Informe o produto.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.CodProdutos)));
            // Dates and harvest are alternatives: a non-zero Safra accepts missing dates, even
            // when only one of the two dates is filled in.
            if ((filtros.DataInicial == null || filtros.DataFinal == null) && filtros.Safra == 0)
            {
                if (filtros.DataInicial == null && filtros.DataFinal != null) throw new RegraDeNegocioException("Informe a data inicial.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.DataInicial)));
                if (filtros.DataInicial != null && filtros.DataFinal == null) throw new RegraDeNegocioException("Informe a data final.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.DataFinal)));
                // Reached when neither date is given and Safra is zero; one-sided dates have
                // already thrown the more specific messages above.
                throw new RegraDeNegocioException("Informe o período ou safra.", new List<AttributeValidation> { new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.DataInicial)), new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.DataFinal)), new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.Safra)) });
            }
            // Start and end order is checked whenever both dates are present, even when a harvest
            // is also given.
            if (filtros.DataInicial != null && filtros.DataFinal != null)
            {
                if (DateTime.Compare(filtros.DataInicial.Value, filtros.DataFinal.Value) > 0) throw new RegraDeNegocioException("A data inicial não pode ser maior que a data final.", new List<AttributeValidation> { new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.DataInicial)), new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.DataFinal)) });
            }
        }

        /// <summary>
        /// The order matters: CarregaDatas and CarregaExtrato read Movimentacao, and the summaries
        /// read Extratos.
        /// </summary>
        private void CarregaDados()
        {
            CarregaProduto();
            CarregaRomaneios();
            CarregaNotas();
            // Union drops items that the type's equality treats as duplicates, then the rows are
            // sorted by date.
            Movimentacao = Romaneios.Union(this.Notas).OrderBy(x => x.Data).ToList();
            // Stopping here ensures later steps never call Min or Max on an empty list.
            if (Movimentacao.Count == 0) throw new RegraDeNegocioException("Nenhum registro encontrado.");
            CarregaDatas();
            CarregaExtrato();
            CarregaResumos();
        }

        private void CarregaProduto()
        {
            // The second from with Where works as an inner join, so a product with no
            // TAB_ProdutosGraos row yields null and reaches the exception below.
            MV_Produto PrdAux = (
                    from prod in db.TAB_Produtos
                    from gra in db.TAB_ProdutosGraos.Where(x => x.CodProdutos == prod.Cod)
                    where prod.Cod == filtros.CodProdutos
                    select new MV_Produto()
                    {
                        Cod = prod.Cod,
                        Descricao = prod.Descricao,
                        PercentualTaxaQuebraTecnicaDiariaPeso = gra.PercentualTaxaQuebraTecnicaDiariaPeso ?? 0,
                        ValorTaxaArmazenagemDiariaSC = gra.ValorTaxaArmazenagemDiariaSC ?? 0,
                        CodCulturas = gra.CodCulturas ?? 0,
                        PesoSaco = (prod.PesoSaco ?? 0) == 0 ? 1 : prod.PesoSaco ?? 0,
                    }).FirstOrDefault();
            if (PrdAux == null) throw new RegraDeNegocioException("Produto sem configuração de grãos.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratoQuebraTecnicaQuinzenal>(x => x.CodProdutos)));
            Produto = PrdAux;
        }

        /// <summary>
        /// Builds Datas with a 15-day step: it starts at the filter's start date, or the earliest
        /// movement when none is given, and ends at the filter's end date, or today when none is
        /// given.
        /// </summary>
        private void CarregaDatas()
        {
            DateTime DataInicial = DateTime.MinValue;
            //Se não tiver sido informado a data inicial, pega a menor data da consulta.
            if (filtros.DataInicial != null)
                DataInicial = ConversorHelper.Date(filtros.DataInicial.ToString());
            DateTime DataFinal = filtros.DataFinal == null ? DateTime.Now.Date : ConversorHelper.Date(filtros.DataFinal.ToString());

            if (DataInicial == DateTime.MinValue)
            {
                // Movimentacao is never empty here because CarregaDados throws first, so a missing
                // start date always resolves to a real movement date.
                if (Movimentacao.Count > 0)
                    DataInicial = Movimentacao.Select(x => x.Data).OrderBy(x => x).FirstOrDefault();
            }

            Datas = ListaDatasQuinzenais(DataInicial, DataFinal);
        }

        /// <summary>
        /// Both ends are included. A start on day 1 and an end on day 31 give days 1, 16 and 31; a
        /// start after the end gives an empty list.
        /// </summary>
        private List<DateTime> ListaDatasQuinzenais(DateTime DataInicial, DateTime DataFinal)
        {
            List<DateTime> Datas = new List<DateTime>();
            for (DateTime dtAux = DataInicial; dtAux <= DataFinal; dtAux = dtAux.AddDays(15))
            {
                Datas.Add(dtAux);
            }
            return Datas;
        }

        private void CarregaExtrato()
        {
            List<MV_ExtratoQuebraTecnicaQuinzenal> extratosAux = new List<MV_ExtratoQuebraTecnicaQuinzenal>();

            // Marker dates follow the span of the actual movements, not the filter dates.
            DateTime dataInicial = Movimentacao.Min(x => x.Data);
            DateTime dataFinal = Movimentacao.Max(x => x.Data);

            // Inicializa com o primeiro dia do mês
            DateTime dataCorrenteNavegacao = new DateTime(dataInicial.Year, dataInicial.Month, 1);
            
            // Itera por cada mês no intervalo de datas dos extratos da consulta
            while (true)
            {
                int anoHeader = dataCorrenteNavegacao.Year;
                int mesHeader = dataCorrenteNavegacao.Month;

                // Verifica se a quinzena (dia 16 do mês) está no intervalo
                DateTime midMonth = new DateTime(anoHeader, mesHeader, 16);
                if (midMonth > dataFinal) break; // Se o dia 16 já está fora do intervalo, sai do loop
                ProcessaQuinzena(midMonth, extratosAux);

                // Verifica se o primeiro dia do próximo mês está no intervalo
                DateTime firstDayNextMonth = new DateTime(anoHeader, mesHeader, 1).AddMonths(1);
                if (firstDayNextMonth > dataFinal) break; // Se o próximo mês já está fora do intervalo, sai do loop
                // Each date passed to ProcessaQuinzena adds two rows, storage first and loss
                // second.
                ProcessaQuinzena(firstDayNextMonth, extratosAux);
                
                // Move para o mês seguinte
                dataCorrenteNavegacao = dataCorrenteNavegacao.AddMonths(1);
            }

            extratosAux.AddRange(Movimentacao);
            // Rows sort by date, and on equal dates storage comes before loss before real
            // movements, so a fortnight's loss uses the balance from before that day's receipts.
            extratosAux = extratosAux.OrderBy(x => x.Data).ThenBy(x => x.TipoMovimento == TipoMovimento.TaxaArmazenagemQuinzenal ? 0 : x.TipoMovimento == TipoMovimento.TaxaArmazenagemQuebraTecnicaQuinzenal ? 1 : 2).ToList();

            Extratos = new List<MV_ExtratoQuebraTecnicaQuinzenal>();
            decimal SaldoQuantidade= 0.0000M;
            decimal SaldoAnteriorQuantidade = 0.0000M;
            decimal SaldoAnteriorValor = 0.0000M;

            // Markers have zero quantity, so any marker dated before the first movement with a
            // non-zero quantity is skipped and never charged.
            bool entrouValidacao = false;
            foreach (MV_ExtratoQuebraTecnicaQuinzenal extratosAux01 in extratosAux)
            {
                //Verifica se entrou para iniciar validação.
                if (!entrouValidacao)
                {
                    //Todo extrato antes do primeiro romaneio é desconsiderado.
                    if (extratosAux01.Quantidade != 0.0000M)
                        entrouValidacao = true;

                }
                if (!entrouValidacao)
                {
                    continue;
                }

                // SaldoAnteriorQuantidade captures the balance before this row, and
                // SaldoAnteriorValor sums Valor over the rows already emitted.
                SaldoAnteriorQuantidade = SaldoQuantidade;
                SaldoAnteriorValor = RetornaSaldoCorrenteListaExtrato();
                SaldoQuantidade += extratosAux01.Quantidade;

                int TotalQuantidadeBruta = 0;
                Decimal TotalQuantidadeSC = 0M;
                Decimal TotalQuantidadeKG = 0M;
                //Romaneio, NotaFiscal Compra
                if (ConversorHelper.String(extratosAux01.TipoNatureza) == "" && (extratosAux01.TipoMovimento == TipoMovimento.Romaneio || extratosAux01.TipoMovimento == TipoMovimento.NotaFiscal))
                {
                    TotalQuantidadeBruta = extratosAux01.QuantidadeBruta;
                    TotalQuantidadeSC = extratosAux01.Quantidade / Produto.PesoSaco;
                    TotalQuantidadeKG = extratosAux01.Quantidade;
                }

                //Sumarização - Quinzenal
                if (extratosAux01.TipoMovimento == TipoMovimento.TaxaArmazenagemQuebraTecnicaQuinzenal && SaldoAnteriorQuantidade > 0.0000M)
                {
                    extratosAux01.QuantidadeQuebra = SaldoAnteriorQuantidade * Produto.PercentualTaxaQuebraTecnicaDiariaPeso / 100;
                    // This writes onto the marker object itself, which ProcessaQuinzena created
                    // fresh for this run.
                    extratosAux01.SaldoQuantidade = extratosAux01.Quantidade - extratosAux01.QuantidadeQuebra;
                    SaldoQuantidade = SaldoQuantidade - extratosAux01.QuantidadeQuebra;
                }

                // Each row is copied into a new object that carries the product's rates and sack
                // weight, so the summaries can divide by PesoSaco safely.
                Extratos.Add(new MV_ExtratoQuebraTecnicaQuinzenal()
                {
                    TipoMovimento = extratosAux01.TipoMovimento,
                    NumeroRomaneio = extratosAux01.NumeroRomaneio,
                    NumeroNota = extratosAux01.NumeroNota,
                    NFP = extratosAux01.NFP,
                    PesoSaco = Produto.PesoSaco,
                    Data = extratosAux01.Data,
                    ValorTaxaRecebimentoSC = extratosAux01.ValorTaxaRecebimentoSC,
                    ValorTaxaArmazenagemDiariaSC= Produto.ValorTaxaArmazenagemDiariaSC,
                    PercentualTaxaQuebraTecnicaDiariaPeso= Produto.PercentualTaxaQuebraTecnicaDiariaPeso,
                    Quantidade = extratosAux01.Quantidade,
                    QuantidadeBruta= extratosAux01.QuantidadeBruta,
                    QuantidadeQuebra = extratosAux01.QuantidadeQuebra,
                    Umidade = extratosAux01.Umidade,
                    TipoNatureza = extratosAux01.TipoNatureza ?? "",

                    SaldoAnteriorQuantidade = SaldoAnteriorQuantidade,
                    SaldoQuantidade = SaldoQuantidade,
                    SaldoAnteriorValor = SaldoAnteriorValor,
                    Historico = extratosAux01.Historico,

                    TotalizadorQuantidadeBruta = TotalQuantidadeBruta,
                    TotalizadorQuantidadeSC = TotalQuantidadeSC,
                    TotalizadorQuantidadeKG = TotalQuantidadeKG,

                });

            }

        }

        /// <summary>
        /// Adds a storage marker and a loss marker for one fortnight date. Both have zero quantity
        /// and differ only in type and history text.
        /// </summary>
        private void ProcessaQuinzena(DateTime dataBase, List<MV_ExtratoQuebraTecnicaQuinzenal> extratosAux)
        {
            extratosAux.Add(new MV_ExtratoQuebraTecnicaQuinzenal()
            {
                TipoMovimento = TipoMovimento.TaxaArmazenagemQuinzenal,
                Data = dataBase,
                NumeroRomaneio = "0",
                NumeroNota = "0",
                NFP = "0",
                Quantidade = 0.0000M,
                QuantidadeBruta = 0,
                SaldoQuantidade = 0.0000M,
                Umidade = 0.0000M,
                ValorTaxaRecebimentoSC = 0.0000M,
                ValorTaxaArmazenagemDiariaSC = 0.0000M,
                SaldoAnteriorQuantidade= 0.0000M,
                Historico = "Armazenagem Quinzena " + FormatHelper.Data(dataBase)
            });

            extratosAux.Add(new MV_ExtratoQuebraTecnicaQuinzenal()
            {
                TipoMovimento = TipoMovimento.TaxaArmazenagemQuebraTecnicaQuinzenal,
                Data = dataBase,
                NumeroRomaneio = "0",
                NumeroNota = "0",
                NFP = "0",
                Quantidade = 0.0000M,
                QuantidadeBruta = 0,
                SaldoQuantidade = 0.0000M,
                Umidade = 0.0000M,
                ValorTaxaRecebimentoSC = 0.0000M,
                ValorTaxaArmazenagemDiariaSC = 0.0000M,
                SaldoAnteriorQuantidade = 0.0000M,
                Historico = "Quebra Técnica Quinzena " + FormatHelper.Data(dataBase)
            });
        }

        /// <summary>
        /// Each summary reads only the finished Extratos, so the order of these three calls does
        /// not matter.
        /// </summary>
        private void CarregaResumos()
        {
            CarregaResumoRecepcao();
            CarregaResumoArmazenagem();
            CarregaResumoQuebraTecnica();
        }

        private void CarregaResumoRecepcao()
        {
            // Groups receipt rows by their receiving rate per sack, giving one summary line per
            // distinct rate with its quantity, sacks and value summed.
            List<MV_ResumoRecepcao> ResumoRecepcao = (from ext in Extratos
                                                      where ext.TipoMovimento == TipoMovimento.Romaneio
                                                      group ext by ext.ValorTaxaRecebimentoSC into g
                                                      select new MV_ResumoRecepcao()
                                                      {
                                                          QuantidadeValor = g.Sum(x => x.Quantidade),
                                                          QuantidadeSC = g.Sum(x => x.QuantidadeSC),
                                                          Valor = g.Sum(x => x.ValorTaxaRecebimento),
                                                          TaxaValor = g.Key
                                                      }).ToList();
            this.ResumoRecepcao = ResumoRecepcao;
        }

        private void CarregaResumoArmazenagem()
        {
            // One line per storage marker, with sacks taken from the balance held before that
            // fortnight's date.
            List<MV_ResumoArmazenagem> ResumoArmazenagem = (from ext in Extratos
                                                            where ext.TipoMovimento == TipoMovimento.TaxaArmazenagemQuinzenal
                                                            select new MV_ResumoArmazenagem()
                                                            {
                                                                QuantidadeSC = ext.SaldoAnteriorQuantidade / ext.PesoSaco,
                                                                Valor = ext.ValorTaxaArmazenagem,
                                                                Quinzena = ext.Data,
                                                                TaxaValor = ext.ValorTaxaArmazenagemDiariaSC
                                                            }).ToList();
            this.ResumoArmazenagem = ResumoArmazenagem;
        }

        private void CarregaResumoQuebraTecnica()
        {
            // One line per loss marker, giving the balance the loss was charged on and the
            // kilograms lost; markers skipped with no prior stock show zero loss.
            List<MV_ResumoQuebraTecnica> ResumoQuebraTecnica = (from ext in Extratos
                                                                where ext.TipoMovimento == TipoMovimento.TaxaArmazenagemQuebraTecnicaQuinzenal
                                                                select new MV_ResumoQuebraTecnica()
                                                                {
                                                                    QuantidadeValor = ext.SaldoAnteriorQuantidade,
                                                                    Peso = ext.QuantidadeQuebra,
                                                                    Quinzena = ext.Data,
                                                                    TaxaPorcentagem = ext.PercentualTaxaQuebraTecnicaDiariaPeso
                                                                }).ToList();
            this.ResumoQuebraTecnica = ResumoQuebraTecnica;
        }

        /// <summary>
        /// Returns zero before the first row so the opening balance value starts empty; after that
        /// it sums Valor over every emitted row, which takes time proportional to the row count.
        /// </summary>
        private Decimal RetornaSaldoCorrenteListaExtrato()
        {
            if (Extratos.Count > 0)
                return Extratos.Sum(x => x.Valor);
            else
                return 0.0000M;
        }
    }
}
