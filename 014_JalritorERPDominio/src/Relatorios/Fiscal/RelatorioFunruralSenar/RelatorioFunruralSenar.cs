/*
 * Builds the Funrural and Senar purchase report from notes in the ERP database.
 * RetornaNotasCompras assembles a raw SQL query from the filters and maps each qualifying note to
 * an MV_NotasCompras row. RetornaComprasClienteReinf and RetornaComprasCPFCNPJReinf call it with
 * the register 2055 flag on and aggregate the rows, per client or per company and document. Both
 * Reinf methods move a RAT share out of Funrural when the general configuration sets a rate.
 * RetornaResumoProdutosNotasCompras separately sums FUNDEINFRA per product over given note codes,
 * and every query goes through the one context held in db.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Linq.Expressions;
using System.Text;
using System.Web.UI.WebControls;

using Evvavex.Util;
using Jalritor.EFDReinf;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFunruralSenar
{
    /// <summary>
    /// Report queries over purchase notes; each public method reads through the shared db context
    /// and returns lists or projections, keeping no other state.
    /// </summary>
    public class RelatorioFunruralSenar
    {
        /// <summary>
        /// Banco de dados do contexto do Entity Framework do ERP.
        /// </summary>
        protected DataBaseEntities db;

        /// <summary>
        /// Uses the caller's context when given, so these queries read through the same instance
        /// the caller uses; otherwise it creates a new DataBaseEntities of its own.
        /// </summary>
        public RelatorioFunruralSenar(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Retornar todas as notas de compras e serviços que possuem Funrural e/ou Senar.
        /// </summary>
        /// <param name="filtros">Filtros do relatório</param>
        /// <param name="atualizaRegistroReinf2055">Indica se será retornado os itens de nota de compra que possuem
        /// natureza de operação que atualiza o registro 2055 do Reinf</param>
        /// <returns>Lista das notas de compras</returns>
        public List<MV_NotasCompras> RetornaNotasCompras(FiltrosRelatorioFunruralSenar filtros, bool atualizaRegistroReinf2055 = false)
        {
            // Only the two date filters travel as SqlParameter values; company, client, enum ids
            // and the optional levy columns are written into the SQL text.
            var sbComandoSQL = new StringBuilder();
            var queryParamList = new List<SqlParameter>();

            // Two fragments grow together, one term per enabled levy. Example: with FETHAB and CDO
            // enabled, ValorFunruralSenar becomes Funrural + Senar + FETHAB + CDO and ValorLiquido
            // becomes base - Funrural - Senar - FETHAB - CDO.
            string sqlComponentesTotalNota = string.Empty;
            string sqlComponentesLiquido = string.Empty;

            #region Comando SQL

            // Read once per query from the general configuration; isnull turns a missing row or
            // null rate into 0, which makes ValorSuspenso 0 for every note.
            sbComandoSQL.AppendLine("declare @AliquotaFunruralPessoaFisica money;");
            sbComandoSQL.AppendLine("set @AliquotaFunruralPessoaFisica = isnull((select AliquotaFunruralPessoaFisica from TAB_ConfiguradorGeral),0);");

            sbComandoSQL.AppendLine(" Select nt.NumeroNota,");
            sbComandoSQL.AppendLine(" nt.Cod as CodNotas,");
            sbComandoSQL.AppendLine(" nt.CodEmpresas,");
            sbComandoSQL.AppendLine(" cli.Cod as CodClientes,");
            // nullif turns an empty CNPJ into null so the CPF is used instead; CNPJCPF is later
            // the key for matching Reinf inscriptions and client documents.
            sbComandoSQL.AppendLine(" isnull(nullif(cli.CNPJ, ''), cli.CPF) as CNPJCPF, ");
            sbComandoSQL.AppendLine(" cli.Descricao as Emitente,");
            sbComandoSQL.AppendLine(" convert(datetime, nt.DataEmissao,103) as DataEmissao,");
            sbComandoSQL.AppendLine(" nt.ValorTotalProduto as ValorProdutos,");
            sbComandoSQL.AppendLine(" isnull(nt.ValorFunrural, 0) as Funrural,");
            sbComandoSQL.AppendLine(" isnull(nt.ValorSenar, 0) as Senar,");

            // Each optional levy adds its own column only when its filter flag is set, and it also
            // adds its terms to the two running fragments used in the totals below.
            if (filtros.AnalisarFETHAB)
            {
                sbComandoSQL.AppendLine(" isnull(nt.ValorFETHAB, 0) as FETHAB,");
                sqlComponentesLiquido += " + isnull(nt.ValorFETHAB, 0)";
                sqlComponentesTotalNota += " - isnull(nt.ValorFETHAB, 0)";
            }

            if (filtros.AnalisarIMAFIR)
            {
                sbComandoSQL.AppendLine(" isnull(nt.ValorIMAFIR, 0) as IMAFIR,");
                sqlComponentesLiquido += " + isnull(nt.ValorIMAFIR, 0)";
                sqlComponentesTotalNota += " - isnull(nt.ValorIMAFIR, 0)";
            }

            if (filtros.AnalisarFUNDEMS)
            {
                sbComandoSQL.AppendLine(" isnull(nt.ValorFUNDEMS, 0) as FUNDEMS,");
                sqlComponentesLiquido += " + isnull(nt.ValorFUNDEMS, 0)";
                sqlComponentesTotalNota += " - isnull(nt.ValorFUNDEMS, 0)";
            }

            if (filtros.AnalisarFUNDERSUL)
            {
                sbComandoSQL.AppendLine(" isnull(nt.ValorFUNDERSUL, 0) as FUNDERSUL,");
                sqlComponentesLiquido += " + isnull(nt.ValorFUNDERSUL, 0)";
                sqlComponentesTotalNota += " - isnull(nt.ValorFUNDERSUL, 0)";
            }

            if (filtros.AnalisarIAGRO)
            {
                sbComandoSQL.AppendLine(" isnull(nt.ValorIAGRO, 0) as IAGRO,");
                sqlComponentesLiquido += " + isnull(nt.ValorIAGRO, 0)";
                sqlComponentesTotalNota += " - isnull(nt.ValorIAGRO, 0)";
            }

            if (filtros.AnalisarFUNDEINFRA)
            {
                sbComandoSQL.AppendLine(" isnull(nt.ValorFUNDEINFRA, 0) as FUNDEINFRA,");
                sqlComponentesLiquido += " + isnull(nt.ValorFUNDEINFRA, 0)";
                sqlComponentesTotalNota += " - isnull(nt.ValorFUNDEINFRA, 0)";
            }

            if (filtros.AnalisarCDO)
            {
                sbComandoSQL.AppendLine(" isnull(nt.ValorCDO, 0) as CDO,");
                sqlComponentesLiquido += " + isnull(nt.ValorCDO, 0)";
                sqlComponentesTotalNota += " - isnull(nt.ValorCDO, 0)";
            }

            // Every selected column ends with a comma except the last one before From, so any
            // column added here must keep that order.
            sbComandoSQL.AppendLine(" isnull(nt.ValorFunrural, 0) + isnull(nt.ValorSenar, 0)" + sqlComponentesLiquido + " as ValorFunruralSenar,");
            sbComandoSQL.AppendLine(" isnull(nt.ValorBaseCalculoFunruralSenar, 0) - isnull(nt.ValorFunrural, 0) - isnull(nt.ValorSenar, 0)" + sqlComponentesTotalNota + " as ValorLiquido,");
            sbComandoSQL.AppendLine(" nt.ValorContabil,");

            sbComandoSQL.AppendLine(" nt.CodCodigosFiscais,");
            // Only inscriptions with a non-empty LiminarFunrural get suspended values. Example:
            // product total 10000 at rate 1.5 gives ValorSuspenso 150 and BaseSuspenso 10000;
            // otherwise both are 0.
            sbComandoSQL.AppendLine(" case when isnull(ie.LiminarFunrural,'') <> '' Then (nt.ValorTotalProduto * @AliquotaFunruralPessoaFisica)/100 Else 0 End as ValorSuspenso,");
            sbComandoSQL.AppendLine(" case when isnull(ie.LiminarFunrural,'') <> '' Then nt.ValorTotalProduto Else 0 End as BaseSuspenso,");

            sbComandoSQL.AppendLine(" @AliquotaFunruralPessoaFisica as AliquotaFunruralPessoaFisica,");

            sbComandoSQL.AppendLine(" nt.CodCidades,");
            sbComandoSQL.AppendLine(" (Select descricao from TAB_Cidades where Cod = nt.CodCidades) as CidadeDescricao,");

            // Splits each note by which values are positive. BaseFunruralSenar takes the base when
            // either value is positive, the Integral columns need both, and the SomenteSenar
            // columns need Senar with zero Funrural. Example: Funrural 0, Senar 20, base 10000
            // gives BaseSomenteSenar 10000 and ValorSomenteSenar 20, with the Integral columns 0.
            // A note with only Funrural fills BaseFunruralSenar but none of the other five.
            sbComandoSQL.AppendLine(" Case When (isnull(nt.ValorFunrural,0) > 0  Or isnull(nt.ValorSenar,0) > 0) Then nt.ValorBaseCalculoFunruralSenar Else 0 End as BaseFunruralSenar,");
            sbComandoSQL.AppendLine(" Case When (isnull(nt.ValorFunrural,0) > 0 And isnull(nt.ValorSenar,0) > 0) Then nt.ValorBaseCalculoFunruralSenar Else 0 End as BaseIntegral,");
            sbComandoSQL.AppendLine(" Case When (isnull(nt.ValorFunrural,0) > 0 And isnull(nt.ValorSenar,0) > 0) Then nt.ValorFunrural Else 0 End as ValorFunruralIntegral,");
            sbComandoSQL.AppendLine(" Case When (isnull(nt.ValorFunrural,0) > 0 And isnull(nt.ValorSenar,0) > 0) Then nt.ValorSenar Else 0 End as ValorSenarIntegral,");
            sbComandoSQL.AppendLine(" Case When (isnull(nt.ValorFunrural,0) = 0 And isnull(nt.ValorSenar,0) > 0) Then nt.ValorBaseCalculoFunruralSenar Else 0 End as BaseSomenteSenar,");
            sbComandoSQL.AppendLine(" Case When (isnull(nt.ValorFunrural,0) = 0 And isnull(nt.ValorSenar,0) > 0) Then nt.ValorSenar Else 0 End as ValorSomenteSenar,");
            // With no CEI registration the case has no Else, so Observacao is null.
            sbComandoSQL.AppendLine(" Case When isnull(cli.MatriculaCEI,'') <> '' Then 'Matrícula CEI(INSS): ' + cli.MatriculaCEI End as Observacao, ");
            // The CAEPF on the note's inscription wins over the one on the client; empty string
            // when neither has one.
            sbComandoSQL.AppendLine(" Case When isnull(ie.NumeroCAEPF,'') <> '' Then ie.NumeroCAEPF ");
            sbComandoSQL.AppendLine(" Else isnull(cli.NumeroCAEPF, '') END as NumeroCAEPF, ");
            // Both indicators default to 1 when the client has none, so consumers never see null
            // here.
            sbComandoSQL.AppendLine(" isnull(cli.TipoTributacaoContribuicaoPrevidenciaria,1) as TipoTributacaoContribuicaoPrevidenciaria, ");
            sbComandoSQL.AppendLine(" isnull(cli.IndicativoAquisicaoProdutorRural, 1) as IndicativoAquisicaoProdutorRural ");

            sbComandoSQL.AppendLine(" From TAB_Notas nt ");

            sbComandoSQL.AppendLine(" Inner join TAB_NaturezaOperacao nat on nt.CodNaturezaOperacao = nat.Cod ");
            sbComandoSQL.AppendLine(" Inner Join TAB_Clientes cli on cli.Cod = nt.CodClientes ");
            // Left join keeps notes without an inscription; their ie columns are null and the
            // isnull calls above treat them as empty or zero.
            sbComandoSQL.AppendLine(" Left Join TAB_ClientesInscricoes ie on ie.Cod = nt.CodClientesInscricoes ");

            // CodEmpresas needs at least one code, since its values are written straight into the
            // IN list.
            sbComandoSQL.AppendLine(" Where nt.CodEmpresas in (" + String.Join(",", filtros.CodEmpresas) + ")");

            // The client filter applies only when the list has entries; null or empty means all
            // clients.
            if (filtros.CodClientes != null && filtros.CodClientes.Count > 0)
                sbComandoSQL.AppendLine(" And nt.CodClientes in (" + String.Join(",", filtros.CodClientes) + ")");

            // Each date bound is optional and is compared inclusively against DataEmissao.
            if (filtros.DataInicial != null)
            {
                sbComandoSQL.AppendLine(" And nt.DataEmissao >= @DataInicial ");
                queryParamList.Add(new SqlParameter("@DataInicial", filtros.DataInicial.Value));
            }

            if (filtros.DataFinal != null)
            {
                sbComandoSQL.AppendLine(" And nt.DataEmissao <= @DataFinal ");
                queryParamList.Add(new SqlParameter("@DataFinal", filtros.DataFinal.Value));
            }

            if (filtros.TipoFunrural != TipoFunrural.Todos)
                sbComandoSQL.AppendLine(" And isnull(ie.TipoFunrural,0) = " + Evvavex.Util.EnumHelper.RetornaIdDoEnumerado(filtros.TipoFunrural).ToString());

            // Only notes in situation N are read.
            sbComandoSQL.AppendLine(" And nt.situacao = 'N' ");

            // The operation nature type must equal the enum id of filtros.Tipo; this condition
            // always applies.
            sbComandoSQL.AppendLine(" And nat.tipo = " + Evvavex.Util.EnumHelper.RetornaIdDoEnumerado(filtros.Tipo).ToString());
            sbComandoSQL.AppendLine("  ");

            // The parentheses keep the optional Or inside this block, so the company, date and
            // situation conditions still bind notes brought in by the register 2055 nature.
            sbComandoSQL.AppendLine(" And (");
            sbComandoSQL.AppendLine("       (nat.Funrural = 1 or nat.Senar = 1) ");
            sbComandoSQL.AppendLine("       And (isnull(nt.ValorFunrural, 0) > 0 or isnull(nt.ValorSenar, 0) > 0) ");

            // With the flag on, notes whose nature updates register 2055 are included even with no
            // Funrural or Senar value.
            if (atualizaRegistroReinf2055)
                sbComandoSQL.AppendLine("   Or nat.AtualizaRegistroReinf2055 = 1 ");

            sbComandoSQL.AppendLine("     )  ");

            // Rows come back ordered by emission date; both Reinf methods regroup them afterwards.
            sbComandoSQL.AppendLine(" Order By DataEmissao ");

            #endregion

            // Runs the text with the date parameters and materializes all rows into a list.
            return db.Database.SqlQuery<MV_NotasCompras>(sbComandoSQL.ToString(), queryParamList.ToArray()).AsQueryable().ToList<MV_NotasCompras>();

        }

        /// <summary>
        /// Needs filtros.DataInicial, since the Reinf period is its year and month in yyyy-MM form;
        /// a start day in March gives the year followed by -03.
        /// </summary>
        public IQueryable<ComprasClientes> RetornaComprasClienteReinf(FiltrosRelatorioFunruralSenar filtros)
        {
            string periodoApuracao = ConversorHelper.Date(filtros.DataInicial.ToString()).ToString("yyyy-MM");

            var notasCompras = RetornaNotasCompras(filtros, true);

            // Distinct producer inscriptions already registered in TAB_Reinf for this contributor
            // and period in situation N; grouping leaves at most one entry per inscription.
            var listaReinfFunrural = db.TAB_Reinf.Where(r => r.CodEmpresasContribuinte == filtros.CodEmpresasContribuinte
                                                             && r.PeriodoApuracao == periodoApuracao
                                                             && r.Situacao.Equals("N"))
                                                 .GroupBy(r => new
                                                 {
                                                     r.InscricaoProdutor
                                                 })
                                                 .Select(g => new
                                                 {
                                                     InscricaoReinf = g.Key.InscricaoProdutor
                                                 }).ToList();

            // GroupJoin with DefaultIfEmpty is a left outer join on the document, so notes with no
            // Reinf match stay with r null. Since inscriptions are distinct, no note is
            // duplicated. The grouping key carries the inscription, or an empty string, and that
            // drives Enviado. ValorIntegral falls back to ValorContabil for notes with no Funrural
            // or Senar base, such as those included only by the register 2055 nature.
            var comprasClientes = notasCompras.GroupJoin(listaReinfFunrural, mov => mov.CNPJCPF, x => x.InscricaoReinf,
                                                         (mov, r) => new { mov, r })
                                              .SelectMany(a => a.r.DefaultIfEmpty(), (a, r) => new { a.mov, r })
                                               .GroupBy(g => new
                                               {
                                                   g.mov.CodClientes,
                                                   g.mov.Emitente,
                                                   g.mov.CNPJCPF,
                                                   InscricaoReinf = g.r != null ? g.r.InscricaoReinf : ""
                                               }).Select(g => new ComprasClientes()
                                               {
                                                   Cod = g.Key.CodClientes,
                                                   CodClientes = g.Key.CodClientes,
                                                   Cliente = g.Key.Emitente,
                                                   DocumentoCliente = g.Key.CNPJCPF,
                                                   ValorIntegral = g.Sum(x => x.mov.BaseFunruralSenar > 0 ? x.mov.BaseFunruralSenar : x.mov.ValorContabil),
                                                   ValorFunrural = g.Sum(x => x.mov.ValorFunruralIntegral),
                                                   ValorSenar = g.Sum(x => x.mov.ValorSenarIntegral + x.mov.ValorSomenteSenar),
                                                   ValorLiquido = g.Sum(x => (x.mov.BaseFunruralSenar > 0 ? x.mov.BaseFunruralSenar : x.mov.ValorContabil) - x.mov.ValorFunruralIntegral - x.mov.ValorSenarIntegral - x.mov.ValorSomenteSenar),
                                                   Enviado = string.IsNullOrEmpty(g.Key.InscricaoReinf) ? false : true,
                                               }).ToList();


            // A zero or null rate skips the step, so ValorRAT stays 0.
            decimal porcentagemRAT = db.ConfGeral.AliquotaRAT.GetValueOrDefault();

            if (porcentagemRAT > 0)
            {
                // Only clients with Funrural get a RAT share, and it is subtracted from their
                // Funrural. Example: ValorIntegral 10000 at rate 0.1 gives ValorRAT 10 and turns
                // Funrural 200 into 190. The product is not rounded here.
                foreach (var cliente in comprasClientes.Where(x => x.ValorFunrural > 0))
                {
                    cliente.ValorRAT = cliente.ValorIntegral * porcentagemRAT / 100;
                    cliente.ValorFunrural -= cliente.ValorRAT;
                }
            }

            // Sorting runs on the in-memory list wrapped as IQueryable, not in the database.
            var comprasClientesQueryable = comprasClientes.AsQueryable();

            string campo = "";

            // Descending is the default direction, but it matters only when an order field is
            // given.
            SortDirection direcao = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem)) campo = filtros.Ordem;

            if (filtros.DirecaoOrdem != null) direcao = (SortDirection)filtros.DirecaoOrdem;

            // With no field the list keeps its grouping order. An unknown field sorts by
            // CodClientes ascending whatever the direction.
            if (!string.IsNullOrWhiteSpace(campo))
            {
                switch (campo)
                {
                    case "CodClientes":
                        if (direcao == SortDirection.Ascending)
                            comprasClientesQueryable = comprasClientesQueryable.OrderBy(campox => campox.CodClientes);
                        else
                            comprasClientesQueryable = comprasClientesQueryable.OrderByDescending(campox => campox.CodClientes);
                        break;

                    case "Cliente":
                        if (direcao == SortDirection.Ascending)
                            comprasClientesQueryable = comprasClientesQueryable.OrderBy(campox => campox.Cliente);
                        else
                            comprasClientesQueryable = comprasClientesQueryable.OrderByDescending(campox => campox.Cliente);
                        break;

                    case "DocumentoCliente":
                        if (direcao == SortDirection.Ascending)
                            comprasClientesQueryable = comprasClientesQueryable.OrderBy(campox => campox.DocumentoCliente);
                        else
                            comprasClientesQueryable = comprasClientesQueryable.OrderByDescending(campox => campox.DocumentoCliente);
                        break;

                    case "ValorIntegral":
                        if (direcao == SortDirection.Ascending)
                            comprasClientesQueryable = comprasClientesQueryable.OrderBy(campox => campox.ValorIntegral);
                        else
                            comprasClientesQueryable = comprasClientesQueryable.OrderByDescending(campox => campox.ValorIntegral);
                        break;

                    case "ValorFunrural":
                        if (direcao == SortDirection.Ascending)
                            comprasClientesQueryable = comprasClientesQueryable.OrderBy(campox => campox.ValorFunrural);
                        else
                            comprasClientesQueryable = comprasClientesQueryable.OrderByDescending(campox => campox.ValorFunrural);
                        break;

                    case "ValorRAT":
                        if (direcao == SortDirection.Ascending)
                            comprasClientesQueryable = comprasClientesQueryable.OrderBy(campox => campox.ValorRAT);
                        else
                            comprasClientesQueryable = comprasClientesQueryable.OrderByDescending(campox => campox.ValorRAT);
                        break;

                    case "ValorSenar":
                        if (direcao == SortDirection.Ascending)
                            comprasClientesQueryable = comprasClientesQueryable.OrderBy(campox => campox.ValorSenar);
                        else
                            comprasClientesQueryable = comprasClientesQueryable.OrderByDescending(campox => campox.ValorSenar);
                        break;

                    case "ValorLiquido":
                        if (direcao == SortDirection.Ascending)
                            comprasClientesQueryable = comprasClientesQueryable.OrderBy(campox => campox.ValorLiquido);
                        else
                            comprasClientesQueryable = comprasClientesQueryable.OrderByDescending(campox => campox.ValorLiquido);
                        break;

                    default:
                        comprasClientesQueryable = comprasClientesQueryable.OrderBy(campox => campox.CodClientes);
                        break;
                }
            }

            return comprasClientesQueryable;
        }

        public List<ComprasClientes> RetornaComprasCPFCNPJReinf(FiltrosRelatorioFunruralSenar filtros)
        {
            // The same notes as the per-client method, including the register 2055 nature notes.
            var notasCompras = RetornaNotasCompras(filtros, true);

            // Collects distinct client codes that have a CAEPF and are taxed on
            // ComercializacaoProducao; any such client stops the whole method with a business rule
            // exception listing those codes.
            var cnpjComSenarFemR = string.Join(",", notasCompras.Where(x => !string.IsNullOrWhiteSpace(x.NumeroCAEPF)
                                                                            && x.TipoTributacaoContribuicaoPrevidenciaria == (int)TipoTributacaoContribuicaoPrevidenciaria.ComercializacaoProducao)
                                                                .Select(x => x.CodClientes)
                                                                .Distinct()
                                                                .ToList());

            if (!string.IsNullOrEmpty(cnpjComSenarFemR))
            {
                throw new Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException($"Cliente(s) {cnpjComSenarFemR}, possui(em) desconto(s) somente de Senar e está configurado como Forma de Contribuição pela Comercialização da Produção.");
            }


            // Documents of 11 characters are looked up as CPF and of 14 as CNPJ; other lengths or
            // null are not looked up and get the default contribution type below.
            var listaCPF = notasCompras.Where(x => x.CNPJCPF?.Length == 11).GroupBy(x => x.CNPJCPF).Where(x => x.Key.Length == 11).Select(x => x.Key).ToList();
            var listaCNPJ = notasCompras.Where(x => x.CNPJCPF?.Length == 14).GroupBy(x => x.CNPJCPF).Where(x => x.Key.Length == 14).Select(x => x.Key).ToList();

            // Clients are grouped by their CPF and CNPJ pair with nulls as empty strings. The
            // document taken is the CPF when TipoPessoa is false, else the CNPJ, and a missing
            // contribution type becomes ComercializacaoProducao.
            var clientes = db.TAB_Clientes.Where(cli => listaCPF.Contains(cli.CPF) || listaCNPJ.Contains(cli.CNPJ))
                                          .GroupBy(cli => new
                                          {
                                              CPF = cli.CPF != null ? cli.CPF : "",
                                              CNPJ = cli.CNPJ != null ? cli.CNPJ : ""
                                          }, cli => new { cli })
                                          .Select(g => new
                                          {
                                              CPFCNPJ = g.FirstOrDefault().cli.TipoPessoa == false ? g.Key.CPF : g.Key.CNPJ,
                                              TipoContribuicaoPrevidenciaria = g.FirstOrDefault().cli.TipoTributacaoContribuicaoPrevidenciaria ?? TipoTributacaoContribuicaoPrevidenciaria.ComercializacaoProducao
                                          }).ToList();

            //Esse dicionário server para fazer o join somente uma vez
            IDictionary<string, TipoTributacaoContribuicaoPrevidenciaria> documentosCliente = clientes.ToDictionary(x => x.CPFCNPJ, x => x.TipoContribuicaoPrevidenciaria);

            // One row per company, document and acquisition indicator, so one document with two
            // indicator values gives two rows. ValorIntegral sums only BaseFunruralSenar here,
            // with no ValorContabil fallback, while ValorContabil is summed in its own field.
            var compras = notasCompras.GroupBy(mov => new
            {
                mov.CodEmpresas,
                mov.CNPJCPF,
                mov.IndicativoAquisicaoProdutorRural
            }).Select(g => new ComprasClientes()
            {
                CodEmpresas = g.Key.CodEmpresas,
                DocumentoCliente = g.Key.CNPJCPF,
                ValorIntegral = g.Sum(x => x.BaseFunruralSenar),
                ValorFunrural = g.Sum(x => x.ValorFunruralIntegral),
                ValorSenar = g.Sum(x => x.ValorSenarIntegral + x.ValorSomenteSenar),
                ValorLiquido = g.Sum(x => x.BaseFunruralSenar - x.ValorFunruralIntegral - x.ValorSenarIntegral - x.ValorSomenteSenar),
                TipoContribuicaoPrevidenciaria = RetornaTipoContribuicaoDocumento(documentosCliente, g.Key.CNPJCPF),
                IndicativoAquisicaoProdutorRural = g.Key.IndicativoAquisicaoProdutorRural,
                ValorContabil = g.Sum(x => x.ValorContabil)
            }).ToList();

            // Same RAT rule as the per-client method: rate 0 or null leaves ValorRAT at 0.
            decimal porcentagemRAT = db.ConfGeral.AliquotaRAT.GetValueOrDefault();

            if (porcentagemRAT > 0)
            {
                foreach (var cliente in compras.Where(x => x.ValorFunrural > 0))
                {
                    // The share passes through FormatHelper.Valor with 2, 2 and
                    // ConversorHelper.Decimal before it is subtracted, unlike the raw product used
                    // per client.
                    cliente.ValorRAT = ConversorHelper.Decimal(FormatHelper.Valor(cliente.ValorIntegral * porcentagemRAT / 100, 2, 2));
                    cliente.ValorFunrural -= cliente.ValorRAT;
                }
            }

            return compras;

        }

        /// <summary>
        /// A null document or one not found in the dictionary yields the enum's default value, not
        /// ComercializacaoProducao.
        /// </summary>
        private static TipoTributacaoContribuicaoPrevidenciaria RetornaTipoContribuicaoDocumento(IDictionary<string, TipoTributacaoContribuicaoPrevidenciaria> documentos, string documento)
        {
            TipoTributacaoContribuicaoPrevidenciaria tipo;
            if (documento != null && documentos.TryGetValue(documento, out tipo))
                return tipo;
            return default(TipoTributacaoContribuicaoPrevidenciaria);
        }

        /// <summary>
        /// Retornar o resumo dos produtos das notas informadas, com o somatório do FUNDEINFRA.
        /// </summary>
        /// <param name="codNotas">Lista dos códigos de notas</param>
        /// <returns>Lista de produtos das notas informadas</returns>
        public List<MV_ResumoProdutos> RetornaResumoProdutosNotasCompras(List<int> codNotas)
        {
            var listaResumoProdutos = new List<MV_ResumoProdutos>();

            // Joins note items to products for the given note codes and groups by product. It
            // takes the first description and sums FUNDEINFRA, counting null as 0. An empty
            // codNotas list or notes with no items give an empty list.
            var resumoProduto = from it in db.TAB_NotasItens
                                join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                                where codNotas.Contains((int)it.CodNotas)
                                group new { it, prod } by new { it.CodProdutos } into g
                                select new MV_ResumoProdutos
                                {
                                    CodProdutos = g.Key.CodProdutos,
                                    DescricaoProduto = g.Select(x => x.prod.Descricao).FirstOrDefault(),
                                    ValorFUNDEINFRA = (decimal?)g.Sum(x => x.it.ValorFUNDEINFRA ?? 0)
                                };

            listaResumoProdutos = resumoProduto.ToList();

            return listaResumoProdutos;
        }

        /// <summary>
        /// Result row for both Reinf methods. The per-client method fills Cod, CodClientes, Cliente
        /// and Enviado, and the per-document one fills CodEmpresas, ValorContabil, the contribution
        /// type and the indicator. ValorRAT is nonzero only when a rate is set and Funrural is
        /// positive.
        /// </summary>
        public class ComprasClientes
        {
            public int CodEmpresas { get; set; }
            public int? Cod { get; set; }
            public int? CodClientes { get; set; }
            public string Cliente { get; set; }
            public string DocumentoCliente { get; set; }
            public decimal ValorIntegral { get; set; }
            public decimal ValorFunrural { get; set; }
            /// <summary>
            /// Already taken out of ValorFunrural when set, so Funrural plus RAT gives the total
            /// before the split.
            /// </summary>
            public decimal ValorRAT { get; set; }
            public decimal ValorSenar { get; set; }
            public decimal ValorLiquido { get; set; }
            public decimal ValorContabil { get; set; }
            public TipoTributacaoContribuicaoPrevidenciaria? TipoContribuicaoPrevidenciaria { get; set; }
            public int IndicativoAquisicaoProdutorRural { get; set; }
            /// <summary>
            /// True when the client's document matched an inscription in TAB_Reinf for the period.
            /// </summary>
            public bool Enviado { get; set; }
        }
    }
}
