/*
 * Reads a bank payment return file through the boleto library, matches each returned record to a
 * financial title by barcode, and then either persists the records or keeps them in the web
 * session for on-screen review. CarregarArquivoNovoFormato stamps bank, file name and one batch
 * Guid on every record, resolves title codes in bulk through AjustarDadosTitulos, and hands the
 * records to GravarTitulos. CarregaArquivo resolves codes one record at a time, adds occurrences
 * not yet recorded, saves once, and stores the raw records in the session under a per-user key.
 * CarregaRetorno and CarregaRetornoImpressao read that session list back and throw when it is
 * absent, so a load must come first in the same session.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Web;
using Evvavex.Util;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Retornos.Titulos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Retornos
{
    public class Retornos
    {
        private DataBaseEntities _db;
        
        private MV_Filtros _filtros;

        private string SessionRetorno;

        /// <summary>
        /// When no context is passed, the instance creates and owns its own, so a caller that
        /// shares a unit of work must pass its context in.
        /// </summary>
        public Retornos(MV_Filtros filtros, DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            _filtros = filtros;
            // The key depends only on the user code, e.g. user 7 gives "RetornoPagamentoBanco_7",
            // so a second upload by the same user replaces the first list in the session.
            SessionRetorno = string.Format("RetornoPagamentoBanco_{0}", _db.SessionUser.Cod);
        }

        public void CarregarArquivoNovoFormato(ref List<Retorno> titulosRetornos)
        {
            // Checked before parsing because both the bank number used by the parser and the bank
            // Cod stamped on every record come from this entity.
            if(_filtros.TAB_Bancos == null)
                throw new RegraDeNegocioException("Banco não encontrado para carregar o retorno.");

            var retornos = new Jalritor.Boleto.Pagamento.Retorno().CarregaRetorno(_filtros.DiretorioArquivo, _filtros.TAB_Bancos.NumeroBanco.GetValueOrDefault());
            // A null or empty parse result leaves the database and the caller's list untouched.
            if(retornos != null && retornos.Any())
            {
                // One Guid groups every record of this file; a Guid supplied in the filters is
                // reused so an outside process can tie its own data to the batch.
                var idGuid = _filtros.IDGuid ?? System.Guid.NewGuid();
                foreach(var retorno in retornos)
                {
                    retorno.CodBancos = _filtros.TAB_Bancos.Cod;
                    retorno.Banco = _filtros.TAB_Bancos.Descricao;
                    retorno.NomeArquivo = _filtros.NomeArquivo;
                    retorno.NumeroBancoArquivo = _filtros.NumeroBancoArquivo;
                    retorno.IDGuid = idGuid;
                }
                // Title codes must be resolved before Gravar runs, because the records are
                // persisted with whatever CodFinanceiroTitulos they hold at that point.
                AjustarDadosTitulos(retornos);
                // The same record objects are appended, not copies, so the caller sees the
                // resolved title codes.
                if (titulosRetornos != null) titulosRetornos.AddRange(retornos);
                GravarTitulos gravarTitulos = new GravarTitulos(_db);
                var tipoImportacao = _filtros.TipoImportacao.ToString();

                // For automatic routines the stored import type carries the routine description,
                // e.g. "RotinasAutomaticasAPI(description)".
                if (_filtros.TipoImportacao == TipoImportacao.RotinasAutomaticasFinnet
                    || _filtros.TipoImportacao == TipoImportacao.RotinasAutomaticasAPI)
                {
                    tipoImportacao = $"{_filtros.TipoImportacao}({_filtros.DescricaoRorinaAutomatica})";
                }

                gravarTitulos.Gravar(retornos, tipoImportacao);
                gravarTitulos.GravarOcorrencias(_filtros.TAB_Bancos.Cod, retornos);
            }
        }

        /// <summary>
        /// Two passes: records are first matched against the title's own barcode; only records left
        /// unmatched are searched against occurrence barcodes. The second pass's leftover list is
        /// discarded, so records unmatched by both passes keep the CodFinanceiroTitulos they
        /// arrived with.
        /// </summary>
        private void AjustarDadosTitulos(List<Retorno> retornos)
        {
            var titulos = RetornaTitulos(retornos, TipoPesquisaTitulos.TitulosBoletos);

            var titulosFinal = RecuperaFinanceiroTitulos(retornos, titulos);

            // If the first pass matched every record, the occurrence query is skipped.
            if (titulosFinal?.Count > 0)
            {
                titulos = RetornaTitulos(titulosFinal, TipoPesquisaTitulos.TitulosOcorrencias);

                RecuperaFinanceiroTitulos(retornos, titulos);
            }
        }

        /// <summary>
        /// Queries in batches of 100 barcodes so each Contains list, which Entity Framework turns
        /// into an IN clause, stays small; e.g. 250 records give batches at i = 0, 100 and 200 of
        /// 100, 100 and 50 barcodes. The result lists title codes by barcode and may hold several
        /// entries for one barcode.
        /// </summary>
        private List<Retorno> RetornaTitulos(List<Retorno> titulos, TipoPesquisaTitulos tipoPesquisa)
        {
            var retorno = new List<Retorno>();
            
            for (var i = 0; i < titulos.Count; i = i + 100)
            {
                var loteTitulosCodigosBarras = titulos.Skip(i).Take(100).Select(x => x.CodigoBarras).ToList();
                if (loteTitulosCodigosBarras.Count > 0)
                {
                    List<Retorno> temp;

                    switch (tipoPesquisa)
                    {
                        case TipoPesquisaTitulos.TitulosBoletos:
                            temp =
                                _db.TAB_FinanceiroTitulos.Where(tit => loteTitulosCodigosBarras.Contains(tit.CodigoBarras))
                                    .Select(tit => new Retorno() { CodFinanceiroTitulos = tit.Cod, CodigoBarras = tit.CodigoBarras }).ToList();
                            if(temp.Count > 0)
                                retorno.AddRange(temp);
                            break;
                        case TipoPesquisaTitulos.TitulosOcorrencias:
                            // The join yields one row per occurrence, so a title with several
                            // occurrences sharing the barcode appears more than once; the caller
                            // only uses the first match.
                            temp = _db.TAB_FinanceiroTitulos.Join(_db.TAB_FinanceiroOcorrencias,
                                                                    tit => tit.Cod,
                                                                    oc => oc.CodFinanceiroTitulos,
                                                                    (tit, oc) => new { tit, oc })
                                                            .Where(h => loteTitulosCodigosBarras.Contains(h.oc.CodigoBarras))
                                                            .Select(h => new Retorno() {
                                                                                        CodFinanceiroTitulos = h.tit.Cod, 
                                                                                        CodigoBarras = h.oc.CodigoBarras }).ToList();
                            if (temp.Count > 0)
                                retorno.AddRange(temp);
                            break;
                    }
                }
            }

            return retorno;
        }

        /// <summary>
        /// Sets CodFinanceiroTitulos on each record whose barcode appears in the matches and
        /// returns the records with no match. When the match list is null or empty, every record
        /// comes back unchanged. A match whose code is 0 counts as no match.
        /// </summary>
        private List<Retorno> RecuperaFinanceiroTitulos(List<Retorno> titulos, List<Retorno> titulosFinal)
        {
            var retorno = new List<Retorno>();

            foreach (var item in titulos)
            {
                if (titulosFinal?.Count > 0)
                {
                    var cod = titulosFinal.Where(x => x.CodigoBarras == item.CodigoBarras)?.FirstOrDefault()?.CodFinanceiroTitulos ?? 0;
                    if (cod > 0)
                        item.CodFinanceiroTitulos = cod;
                    else
                        retorno.Add(item);
                }
                else
                    retorno.Add(item);
            }

            return retorno;
        }

        /// <summary>
        /// Older path that resolves each record with its own queries instead of batching, and does
        /// not persist the titles themselves.
        /// </summary>
        public List<MV_TitulosRetorno> CarregaArquivo()
        {
            List<Retorno> retornos = new List<Retorno>();
            if(_filtros.TAB_Bancos == null)
                throw new RegraDeNegocioException("Banco não encontrado para carregar o retorno.");

            retornos = new Jalritor.Boleto.Pagamento.Retorno().CarregaRetorno(_filtros.DiretorioArquivo, _filtros.TAB_Bancos.NumeroBanco.GetValueOrDefault());

            int codTit = 0;
            TAB_FinanceiroOcorrencias financeiroOcorrencia;
            bool salvaBanco = false;
            foreach (var titulo in retornos)
            {
                codTit = (from tit in _db.TAB_FinanceiroTitulos
                          where tit.CodigoBarras == titulo.CodigoBarras
                          select tit.Cod ).FirstOrDefault();
                // Fallback: the barcode may belong to an occurrence of a title rather than to the
                // title itself.
                if (codTit == 0)
                {
                    codTit = (from tit in _db.TAB_FinanceiroTitulos
                              join oc in _db.TAB_FinanceiroOcorrencias
                              on tit.Cod equals oc.CodFinanceiroTitulos
                              where oc.CodigoBarras == titulo.CodigoBarras
                              select tit.Cod).FirstOrDefault();
                }
                if (codTit > 0){ 
                    foreach (var titOcorrencia in titulo.TiposRetornosDescricoes)
                    {
                        // Duplicate check so reloading the same file does not add the occurrence
                        // twice: same bank, same barcode, same "key - value" text, and the same
                        // date only when the file supplied one (DateTime.MinValue means no date).
                        financeiroOcorrencia = (from oc in _db.TAB_FinanceiroOcorrencias
                                                where oc.CodBancos == _filtros.TAB_Bancos.Cod
                                                && (titulo.DataOcorrencia != DateTime.MinValue ? titulo.DataOcorrencia == oc.Data : true)
                                                && oc.CodigoBarras.Equals(titulo.CodigoBarras)
                                                && oc.Ocorrencia.Equals(titOcorrencia.Key
                                                                          + " - " + titOcorrencia.Value)
                                                select oc).FirstOrDefault();
                        if (financeiroOcorrencia == null)
                        {
                            if (codTit > 0)
                            {
                                GravarFinanceiroOcorrencias oc = new GravarFinanceiroOcorrencias(_db);
                                oc.Gravar(new MV_FinanceiroOcorrencias()
                                          {
                                              CodBancos = _filtros.TAB_Bancos.Cod,
                                              CodigoBarras = titulo.CodigoBarras,
                                              Data = titulo.DataOcorrencia.ToString().Date(),
                                              Ocorrencia = titOcorrencia.Key + " - " + titOcorrencia.Value,
                                              CodFinanceiroTitulos = codTit,
                                              Editar = false
                                          },
                                          false);
                                // Occurrences are only queued here; one SaveChanges after the loop
                                // writes them all.
                                salvaBanco = true;
                            }
                        }
                    }
                }
            }
            if(salvaBanco)
                _db.SaveChanges();

            // The whole parsed list is stored, including records that matched no title; the
            // readers below decide what to show.
            HttpContext.Current.Session[SessionRetorno] = retornos;

            return CarregaRetorno(_filtros.TAB_Bancos);
        }

        /// <summary>
        /// Builds the review rows by joining each session record to a title and its client through
        /// the title's own barcode. Records with no such title, or whose title has no matching
        /// client, are left out, including records matched only through an occurrence barcode
        /// during loading.
        /// </summary>
        public List<MV_TitulosRetorno> CarregaRetorno(TAB_Bancos tabBancos)
        {
            if (HttpContext.Current.Session[SessionRetorno] == null)
                throw new RegraDeNegocioException("Arquivo de retorno não foi encontrado. Tente carregar o arquivo novamente.");

            var titulos = HttpContext.Current.Session[SessionRetorno] as List<Retorno>;

            if (titulos.Count == 0)
                return new List<MV_TitulosRetorno>();

            var retorno = new List<MV_TitulosRetorno>();
            MV_TitulosRetorno titRetorno;
            foreach (var retornoTitulo in titulos)
            {

                var titulo = (from tit in _db.TAB_FinanceiroTitulos
                              join cli in _db.TAB_Clientes
                              on tit.CodClientes equals cli.Cod
                              where tit.CodigoBarras == retornoTitulo.CodigoBarras
                              select new
                                     {
                                         tit.Cod,
                                         CodCliente = tit.CodClientes,
                                         Fornecedor = cli.Descricao,
                                         tit.DataVencimento,
                                         tit.CodigoBarras,
                                         ValorTitulo = tit.Valor,
                                         tit.ValorPago,
                                         ValorSaldo = tit.Valor - (tit.ValorPago ?? 0m),
                                         Numero = tit.Numero + "-" + (tit.Sequencia.ToString() ?? "")
                                     }).FirstOrDefault();
                if(titulo != null)
                { 
                    titRetorno = new MV_TitulosRetorno
                          {
                              CodFinanceiroTitulos = titulo.Cod,
                              CodigoBarras = titulo.CodigoBarras,
                              Fornecedor = titulo.Fornecedor,
                              Numero = titulo.Numero,
                              NumeroBanco = tabBancos.NumeroBanco.GetValueOrDefault(),
                              CodBancos = tabBancos.Cod,
                              BancoSistema = tabBancos.Cod + " - " + tabBancos.Descricao,
                              ValorSaldo = titulo.ValorSaldo.GetValueOrDefault(0.00m),
                              ValorTitulo = titulo.ValorTitulo.GetValueOrDefault(0.00m),
                              ValorPagamento = retornoTitulo.ValorPago,
                              ValorPago = titulo.ValorPago.GetValueOrDefault(0.00m),
                              DataVencimento = titulo.DataVencimento ?? DateTime.MinValue,
                              DataOcorrencia = retornoTitulo.DataOcorrencia,
                              DataPagamento = retornoTitulo.DataPagamento,
                              OcorrenciaCodigoMotivo = retornoTitulo.OcorrenciaCodigoMotivo
                          };
                    retorno.Add(titRetorno);
                }
            }
            // OrderByDescending is stable, so rows with equal TituloLiquidado keep the file's
            // order.
            retorno = retorno.OrderByDescending(x => x.TituloLiquidado).ToList();

            return (retorno);
        }

        /// <summary>
        /// Print variant: it queries no database and keeps every session record, matched or not,
        /// taking supplier, number, values and dates from the file itself. CodFinanceiroTitulos and
        /// ValorSaldo are fixed at 0, and ValorPago repeats the file's amount.
        /// </summary>
        public List<MV_TitulosRetorno> CarregaRetornoImpressao(TAB_Bancos tabBancos)
        {
            if (HttpContext.Current.Session[SessionRetorno] == null)
                throw new RegraDeNegocioException("Arquivo de retorno não foi encontrado. Tente carregar o arquivo novamente.");

            var titulos = HttpContext.Current.Session[SessionRetorno] as List<Retorno>;

            if (titulos.Count == 0)
                return new List<MV_TitulosRetorno>();

            var retorno = new List<MV_TitulosRetorno>();
            MV_TitulosRetorno tit;
            foreach (var retornoTitulo in titulos)
            {
                    tit = new MV_TitulosRetorno
                    {
                        CodFinanceiroTitulos = 0,
                        CodigoBarras = retornoTitulo.CodigoBarras,
                        Fornecedor = retornoTitulo.Fornecedor,
                        Numero = retornoTitulo.Numero,
                        NumeroBanco = tabBancos.NumeroBanco.GetValueOrDefault(),
                        CodBancos = tabBancos.Cod,
                        BancoSistema = tabBancos.Cod + " - " + tabBancos.Descricao,
                        ValorSaldo = 0m,
                        ValorTitulo = retornoTitulo.ValorTitulo,
                        ValorPagamento = retornoTitulo.ValorPago,
                        ValorPago = retornoTitulo.ValorPago,
                        DataOcorrencia = retornoTitulo.DataOcorrencia,
                        DataPagamento = retornoTitulo.DataPagamento,
                        DataVencimento = retornoTitulo.DataVencimento,
                        OcorrenciaCodigoMotivo = retornoTitulo.OcorrenciaCodigoMotivo
                    };
                    retorno.Add(tit);
            }
            // Sorted the same way as CarregaRetorno so the printout lists rows in the screen's
            // order.
            retorno = retorno.OrderByDescending(x => x.TituloLiquidado).ToList();

            return (retorno);
        }
    }
}
