/*
 * Reconciles a Getnet card settlement file against receivable titles in the database.
 * RetornaTitulos parses the uploaded fixed-width file into ListaLinhaArquivo. CarregaTitulos then
 * filters the titles through MontaQueryTitulos to those whose card id, installment and installment
 * count match a file line. It copies the matched title values onto the lines and appends unmatched
 * lines as placeholder grid rows. The parsed lines are kept in the HTTP session under a per-user
 * key for RetornaArquivo, which throws until RetornaTitulos has run in the same session.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity.SqlServer;
using System.IO;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Getnet
{
    public class ConciliacaoGetnet
    {
        private DataBaseEntities db;
        /// <summary>
        /// Session key suffixed with the logged-in user's Cod, so each user's parsed file is stored
        /// separately; built once in the constructor.
        /// </summary>
        private string NomeSessaoArquivo;
        /// <summary>
        /// Lines parsed from the current file; filled by RetornaTitulos and read by
        /// MontaQueryTitulos and CarregaTitulos, so it must be populated before either of them
        /// runs.
        /// </summary>
        private List<LinhaArquivoGetnet> ListaLinhaArquivo;

        public ConciliacaoGetnet(DataBaseEntities db)
        {
            // A null context is replaced with a new DataBaseEntities, which also supplies the
            // SessionUser used for the session key below.
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;

            NomeSessaoArquivo = "ArquivoExtratoEletronico_" + this.db.SessionUser.Cod.ToString();
        }

        public List<LinhaArquivoGetnet> RetornaArquivo()
        {
            if (HttpContext.Current.Session[NomeSessaoArquivo] == null)
                throw new RegraDeNegocioException("Arquivo de conciliação da Getnet não encontrado.");

            ListaLinhaArquivo = (List<LinhaArquivoGetnet>)HttpContext.Current.Session[NomeSessaoArquivo];

            return ListaLinhaArquivo;
        }

        public Entidades.ConciliacaoCartoes RetornaTitulos(Stream arquivo)
        {
            string linha = string.Empty;
            string formaPagamento = string.Empty;

            ListaLinhaArquivo = new List<LinhaArquivoGetnet>();

            StreamReader r = new StreamReader(arquivo);

            // CanRead stays true while the stream is open, so the loop actually ends when ReadLine
            // returns null or when a record starts with 9.
            while (r.BaseStream.CanRead)
            {
                linha = r.ReadLine();

                if (linha == null)
                    break;

                if (linha.Substring(0, 1) == "9")
                    break;

                // A type-1 record sets the payment form that applies to the type-2 records after
                // it, until the next type-1 record.
                if (linha.Substring(0, 1) == "1")
                    formaPagamento = linha.Substring(168, 2);

                // Only type-2 records under a PG header are kept. Offsets are zero-based. Amounts
                // join ten integer digits and two decimal digits with a comma, so "000000012345"
                // at offset 110 becomes "0000000123,45". The gross value is net plus fee, and the
                // date reads day, month and year from offsets 122, 124 and 126.
                if (linha.Substring(0, 1) == "2" && formaPagamento == "PG")
                    ListaLinhaArquivo.Add(new LinhaArquivoGetnet
                    {
                        IdTransacao = linha.Substring(130, 10),
                        TotalParcelas = ConversorHelper.Byte((linha.Substring(106, 2))),
                        Parcela = ConversorHelper.Byte(linha.Substring(108, 2)),
                        ValorLiquido = ConversorHelper.Decimal(linha.Substring(110, 10) + "," + linha.Substring(120, 2)),
                        ValorTaxa = ConversorHelper.Decimal(linha.Substring(94, 10) + "," + linha.Substring(104, 2)),
                        ValorBruto = ConversorHelper.Decimal(linha.Substring(110, 10) + "," + linha.Substring(120, 2)) + ConversorHelper.Decimal(linha.Substring(94, 10) + "," + linha.Substring(104, 2)),
                        DataPagamento = new DateTime(ConversorHelper.Int(linha.Substring(126, 4)), ConversorHelper.Int(linha.Substring(124, 2)), ConversorHelper.Int(linha.Substring(122, 2))),
                        Operacao = (linha.Substring(171, 1) == "+" ? "Crédito" : "Débito")
                    });
            }
            r.Close();

            // CarregaTitulos relies on ListaLinhaArquivo having just been rebuilt above.
            return CarregaTitulos();
        }

        private Entidades.ConciliacaoCartoes CarregaTitulos()
        {
            // The query already narrows titles to the file's keys. The loop below matches them
            // again in memory for each line, comparing ids case-insensitively after zero-padding
            // the title id to 10 characters, so "4567" becomes "0000004567".
            List<ConciliacaoCartoesGrid> listaTitulos = MontaQueryTitulos().ToList();
            List<ConciliacaoCartoesGrid> linq = new List<ConciliacaoCartoesGrid>();

            for (int i = 0; i < ListaLinhaArquivo.Count; i++)
            {
                linq = listaTitulos.Where(x => ListaLinhaArquivo[i].IdTransacao.ToUpper().Equals(x.IDCartao.ToUpper().PadLeft(10, '0')) && ListaLinhaArquivo[i].Parcela == x.ParcelaCartao && ListaLinhaArquivo[i].TotalParcelas == x.TotalParcelasCartao).ToList();

                // A line matching several titles takes the emission and scheduled dates from the
                // first. Its fee, gross and net values become the sums over those titles,
                // replacing the figures read from the file.
                if (linq.Count > 0)
                {
                    ListaLinhaArquivo[i].PossuiRegistro = true;
                    ListaLinhaArquivo[i].DataEmissao = linq.First().DataEmissao;
                    ListaLinhaArquivo[i].DataPagamento = linq.First().DataProgramacao;
                    ListaLinhaArquivo[i].ValorTaxa = linq.Sum(x => x.ValorTaxaCartao);
                    ListaLinhaArquivo[i].ValorBruto = linq.Sum(x => x.ValorParcela);
                    ListaLinhaArquivo[i].ValorLiquido = linq.Sum(x => x.ValorLiquido);
                }
            }

            // Stored after matching, so RetornaArquivo returns lines with PossuiRegistro and the
            // title values already filled in.
            HttpContext.Current.Session.Add(NomeSessaoArquivo, ListaLinhaArquivo);

            // Lines with no matching title become grid rows with Cod 0 and zero Saldo that carry
            // the file's values, so they also count in the totals.
            foreach (var item in ListaLinhaArquivo.Where(x => x.PossuiRegistro == false))
            {
                listaTitulos.Add(new ConciliacaoCartoesGrid
                {
                    Cod = 0,
                    Bandeira = "",
                    DataEmissao = null,
                    DataProgramacao = item.DataPagamento,
                    IDCartao = item.IdTransacao,
                    Numero = "Título Não Encontrado",
                    Parcela = $"{item.Parcela}/{item.TotalParcelas}",
                    ParcelaCartao = item.Parcela,
                    TotalParcelasCartao = item.TotalParcelas,
                    TipoCartao = (item.Operacao),
                    ValorLiquido = item.ValorLiquido,
                    ValorParcela = item.ValorBruto,
                    ValorTaxaCartao = item.ValorTaxa,
                    Saldo = 0,
                });
            }

            return new Entidades.ConciliacaoCartoes()
            {
                ConciliacaoCartoesGrid = listaTitulos,
                Total = CalculaTotais(listaTitulos)
            };
        }

        private ConciliacaoCartoesGridTotais CalculaTotais(List<ConciliacaoCartoesGrid> listaTitulos)
        {
            // An empty list yields all-zero totals.
            if (listaTitulos.Count > 0)
                return new ConciliacaoCartoesGridTotais()
                {
                    SaldoTotal = listaTitulos.Sum(x => x.Saldo),
                    ValorLiquidoTotal = listaTitulos.Sum(x => x.ValorLiquido),
                    ValorParcelaTotal = listaTitulos.Sum(x => x.ValorParcela),
                    ValorTaxaCartaoTotal = listaTitulos.Sum(x => x.ValorTaxaCartao)
                };
            else
                return new ConciliacaoCartoesGridTotais()
                {
                    SaldoTotal = 0,
                    ValorLiquidoTotal = 0,
                    ValorParcelaTotal = 0,
                    ValorTaxaCartaoTotal = 0
                };
        }

        private IQueryable<ConciliacaoCartoesGrid> MontaQueryTitulos()
        {
            // Reads only titles of type R with a non-empty IDCartao and a matching card brand.
            // Null installment fields default to 1, null amounts to zero and null dates to
            // 1900-01-01. ValorParcela is value plus card fee, and Saldo is value minus amount
            // paid.
            IQueryable<ConciliacaoCartoesGrid> resultado =
                from tit in db.TAB_FinanceiroTitulos
                join band in db.TAB_BandeirasCartao on tit.CodBandeirasCartao equals band.Cod
                where tit.Tipo.Equals("R") && tit.IDCartao.Equals("") == false
                orderby tit.Cod, tit.Numero
                select new ConciliacaoCartoesGrid()
                {
                    Cod = tit.Cod,
                    Numero = tit.Numero,
                    Bandeira = band.Descricao,
                    IDCartao = tit.IDCartao,
                    TipoCartao = (tit.TipoCartao ?? 0) == 0 ? "Crédito" : "Débito",
                    ParcelaCartao = tit.ParcelaCartao ?? 1,
                    TotalParcelasCartao = tit.TotalParcelasCartao ?? 1,
                    Parcela = ((tit.ParcelaCartao ?? 1) > 0 ? (tit.ParcelaCartao ?? 1).ToString() : "1") + "/" + ((tit.TotalParcelasCartao ?? 1) > 0 ? (tit.TotalParcelasCartao ?? 1).ToString() : "1"),
                    ValorParcela = (tit.Valor ?? 0.0000M) + (tit.ValorTaxaCartao ?? 0.0000M),
                    ValorLiquido = (tit.Valor ?? 0.0000M),
                    Saldo = (tit.Valor ?? 0.0000M) - (tit.ValorPago ?? 0.0000M),
                    ValorTaxaCartao = tit.ValorTaxaCartao ?? 0.0000M,
                    DataEmissao = tit.DataEmissao ?? new DateTime(1900, 1, 1),
                    DataProgramacao = tit.DataProgramacao ?? new DateTime(1900, 1, 1),                    
                };

            // Starting from False, each file line ORs in one condition, so an empty file yields a
            // query with no rows. Replicate left-pads IDCartao with zeros to 10 characters in SQL
            // to match the file's id format.
            var linq = LinqKit.PredicateBuilder.False<ConciliacaoCartoesGrid>();

            foreach (LinhaArquivoGetnet item in ListaLinhaArquivo)
                linq = linq.Or(x => ((SqlFunctions.Replicate("0", (10 - x.IDCartao.Length)) + x.IDCartao)).Equals(item.IdTransacao) && x.ParcelaCartao == item.Parcela && x.TotalParcelasCartao == item.TotalParcelas);

            // AsExpandable lets LinqKit expand the composed predicate so Entity Framework can
            // translate it.
            resultado = resultado.AsExpandable().Where(linq);

            return resultado;
        }
    }
}
