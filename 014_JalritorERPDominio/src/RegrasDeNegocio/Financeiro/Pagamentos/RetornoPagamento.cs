/*
 * Reads a bank's payment return file, matches each returned item to a financial title by bank and
 * barcode, and records any of its occurrences not yet stored. The parsed items are kept in the web
 * session under a per-user key. CarregaArquivo must run first: it saves the new occurrences,
 * stores the list, then calls CarregaRetorno to build the on-screen list. CarregaRetorno and
 * CarregaRetornoImpressao both read that session entry and throw a business exception when it is
 * missing. The first enriches items with title and client data from the database; the second maps
 * only the file's own values.
 */
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos
{
    public class RetornoPagamento
    {
        /// <summary>
        /// Context for every lookup and insert; when supplied by the caller it is shared with the
        /// caller's unit of work.
        /// </summary>
        private DataBaseEntities db;

        /// <summary>
        /// Includes the current user's Cod so each user's parsed return file is held separately in
        /// the session.
        /// </summary>
        private string SessionRetorno;
        /// <summary>
        /// The session key is built after db is assigned because it reads SessionUser through
        /// this.db.
        /// </summary>
        public RetornoPagamento(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;

            SessionRetorno = $"RetornoPagamentoBanco_{this.db.SessionUser.Cod}";
        }

        public List<MV_TitulosRetorno> CarregaArquivo(System.IO.Stream streamArquivo, int codBancos)
        {
            List<Retorno> listaRetorno = new List<Retorno>();

            // The bank's NumeroBanco tells the parser which layout to read; a null number becomes
            // 0.
            var banco = db.TAB_Bancos.Find(codBancos);
            try
            {
                listaRetorno = new Jalritor.Boleto.Pagamento.Retorno().CarregaRetorno(streamArquivo, banco.NumeroBanco.GetValueOrDefault());
            }
            catch (Exception ex)
            {
                // Parser failures are rethrown as a business exception that keeps only the
                // message.
                throw new RegraDeNegocioException(ex.Message);
            }

            int codFinanceiroTitulos = 0;

            // Seeded from the highest existing occurrence Cod, or 0 when the table is empty, and
            // incremented before each insert. For example, with max 41, the new rows get 42, 43
            // and so on. Keys are assigned in memory because nothing is saved until after the
            // loop.
            int codOcorrencia = ConversorHelper.Int(db.TAB_FinanceiroOcorrencias.Max(x => (int?)x.Cod) ?? 0);
            foreach (Retorno titulo in listaRetorno)
            {
                // A title without a bank counts as bank 0, so it never matches a real bank code.
                codFinanceiroTitulos = db.TAB_FinanceiroTitulos.Where(tit => (tit.CodBancos ?? 0) == codBancos && tit.CodigoBarras == titulo.CodigoBarras).Select(tit => (int?)tit.Cod).FirstOrDefault() ?? 0;

                if (codFinanceiroTitulos == 0)
                {
                    // Fallback: find the title through an occurrence already recorded with this
                    // barcode.
                    codFinanceiroTitulos = db.TAB_FinanceiroTitulos.Join(db.TAB_FinanceiroOcorrencias, tit => (int?)tit.Cod, oc => oc.CodFinanceiroTitulos, (tit, oc) => new { tit, oc }).Where(tit => (tit.tit.CodBancos ?? 0) == codBancos && tit.oc.CodigoBarras == titulo.CodigoBarras).Select(tit => (int?)tit.tit.Cod).FirstOrDefault() ?? 0;
                }

                // Unmatched items get no occurrences here but still stay in the session list.
                if (codFinanceiroTitulos > 0)
                {
                    // Each code/description pair becomes one occurrence whose text is "Key -
                    // Value".
                    foreach (var titOcorrencia in titulo.ListaTipoRetornoDescricao)
                    {
                        // Skips insertion when the same bank, barcode, text and date are already
                        // stored, so loading the same file again adds nothing. When the file gives
                        // no date (DateTime.MinValue), the date is not compared.
                        var codFinanceiroOcorrencia = db.TAB_FinanceiroOcorrencias.Where(oc => 
                            oc.CodBancos == codBancos && 
                            (titulo.DataOcorrencia != DateTime.MinValue ? titulo.DataOcorrencia == oc.Data : true) && 
                            oc.CodigoBarras.Equals(titulo.CodigoBarras) && 
                            oc.Ocorrencia.Equals(titOcorrencia.Key + " - " + titOcorrencia.Value)
                        ).FirstOrDefault();

                        if (codFinanceiroOcorrencia == null)
                        {
                            if (codFinanceiroTitulos > 0)
                            {
                                codOcorrencia++;
                                // Data is converted through the date's string form.
                                new GravarFinanceiroOcorrencias(db).Gravar(new MV_FinanceiroOcorrencias
                                {
                                    Cod = codOcorrencia,
                                    CodBancos = codBancos,
                                    CodigoBarras = titulo.CodigoBarras,
                                    Data = ConversorHelper.Data(titulo.DataOcorrencia.ToString()),
                                    Ocorrencia = titOcorrencia.Key + " - " + titOcorrencia.Value,
                                    CodFinanceiroTitulos = codFinanceiroTitulos,
                                    Editar = false
                                }, false);
                            }
                        }
                    }
                }
            }

            // A single save persists every occurrence inserted in the loop.
            db.SaveChanges();

            // Stores the whole parsed list, including items that matched no title.
            HttpContext.Current.Session[SessionRetorno] = listaRetorno;

            var lista = CarregaRetorno(codBancos);

            return lista;
        }

        public List<MV_TitulosRetorno> CarregaRetorno(int codBancos)
        {
            if (HttpContext.Current.Session[SessionRetorno] == null)
                throw new RegraDeNegocioException("Arquivo de retorno não foi encontrado. Tente carregar o arquivo novamente.");

            List<Retorno> listaRetorno = HttpContext.Current.Session[SessionRetorno] as List<Retorno>;

            // An empty file yields an empty result without touching the database.
            if (listaRetorno.Count == 0)
                return new List<MV_TitulosRetorno>();

            var listaRetTitulo = new List<MV_TitulosRetorno>();
            var banco = db.TAB_Bancos.Find(codBancos);

            foreach (Retorno retornoTitulo in listaRetorno)
            {
                // The inner join with clients drops titles whose client is not found. Numero
                // becomes "Numero-Sequencia", e.g. 1050 and 2 give "1050-2". The balance is
                // computed in the query and is null if either operand is null.
                var Titulo = db.TAB_FinanceiroTitulos.
                        Join(db.TAB_Clientes, tit => tit.CodClientes, cli => cli.Cod, (tit, cli) => new { tit, cli }).
                        Where(h => h.tit.CodBancos == codBancos && h.tit.CodigoBarras == retornoTitulo.CodigoBarras).
                        Select(tit => new { tit.tit.Cod, CodCliente = tit.tit.CodClientes, Fornecedor = tit.cli.Descricao, tit.tit.DataVencimento, tit.tit.CodigoBarras, ValorTitulo = tit.tit.Valor, tit.tit.ValorPago, ValorSaldo = tit.tit.Valor - tit.tit.ValorPago, Numero = tit.tit.Numero + "-" + (tit.tit.Sequencia.ToString() ?? "") }).FirstOrDefault();

                // Only titles matched directly by barcode appear here, even if CarregaArquivo
                // matched an item through the occurrence fallback.
                if (Titulo != null)
                {
                    MV_TitulosRetorno titulo = new MV_TitulosRetorno
                    {
                        CodFinanceiroTitulos = Titulo.Cod,
                        CodigoBarras = Titulo.CodigoBarras,
                        Fornecedor = Titulo.Fornecedor,
                        Numero = Titulo.Numero,
                        NumeroBanco = banco.NumeroBanco.GetValueOrDefault(),
                        ValorSaldo = Titulo.ValorSaldo ?? 0,
                        ValorTitulo = Titulo.ValorTitulo ?? 0,
                        ValorPagamento = retornoTitulo.ValorPago,
                        ValorPago = Titulo.ValorPago ?? 0,
                        DataOcorrencia = retornoTitulo.DataOcorrencia,
                        DataPagamento = retornoTitulo.DataPagamento,
                        DataVencimento = Titulo.DataVencimento ?? DateTime.MinValue,
                        ListaTipoRetornoDescricao = retornoTitulo.ListaTipoRetornoDescricao
                    };

                    listaRetTitulo.Add(titulo);
                }
            }

            // OrderByDescending is stable, so items with equal TituloLiquidado keep their file
            // order.
            listaRetTitulo = listaRetTitulo.OrderByDescending(x => x.TituloLiquidado).ToList();

            return listaRetTitulo;
        }

        public List<MV_TitulosRetorno> CarregaRetornoImpressao(int codBancos)
        {
            if (HttpContext.Current.Session[SessionRetorno] == null)
                throw new RegraDeNegocioException("Arquivo de retorno não foi encontrado. Tente carregar o arquivo novamente.");

            List<Retorno> listaRetorno = HttpContext.Current.Session[SessionRetorno] as List<Retorno>;

            if (listaRetorno.Count == 0)
                return new List<MV_TitulosRetorno>();

            var listaRetTitulo = new List<MV_TitulosRetorno>();
            var banco = db.TAB_Bancos.Find(codBancos);

            // Every item in the file is listed, with no title lookup, so CodFinanceiroTitulos and
            // ValorSaldo stay 0.
            foreach (Retorno retornoTitulo in listaRetorno)
            {
                MV_TitulosRetorno titulo = new MV_TitulosRetorno
                {
                    CodFinanceiroTitulos = 0,
                    CodigoBarras = retornoTitulo.CodigoBarras,
                    Fornecedor = retornoTitulo.Fornecedor,
                    Numero = retornoTitulo.Numero,
                    NumeroBanco = banco.NumeroBanco.GetValueOrDefault(),
                    ValorSaldo = 0,
                    ValorTitulo = retornoTitulo.ValorTitulo,
                    ValorPagamento = retornoTitulo.ValorPago,
                    ValorPago = retornoTitulo.ValorPago,
                    DataOcorrencia = retornoTitulo.DataOcorrencia,
                    DataPagamento = retornoTitulo.DataPagamento,
                    DataVencimento = retornoTitulo.DataVencimento,
                    ListaTipoRetornoDescricao = retornoTitulo.ListaTipoRetornoDescricao
                };

                listaRetTitulo.Add(titulo);
            }

            // Same ordering as CarregaRetorno, so both lists are sorted by TituloLiquidado in the
            // same way.
            listaRetTitulo = listaRetTitulo.OrderByDescending(x => x.TituloLiquidado).ToList();

            return listaRetTitulo;
        }
    }
}
