using System;
using System.Data.SqlClient;
using System.Linq;
using System.Web.Http;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers
{
    /// <summary>
    /// The settlements the automatic bank return routine posts to this system (the collection
    /// returns' paid titles and bank fees, the payment returns' paid titles) and the value a title
    /// would have on its payment date, which the return check compares with what the bank received.
    /// Each answers a RetornoApi; an Objeto starting with "Erro: " is read by the callers as a failure.
    /// </summary>
    [RoutePrefix("api/Financeiro")]
    public class FinanceiroController : ApiController
    {
        [HttpPost]
        [Route("BaixarCobrancasRetornos")]
        public IHttpActionResult BaixarCobrancasRetornos([FromBody] MV_TitulosBaixarRotinasAutomaticas baixarTitulos)
        {
            new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
            return Baixar(baixarTitulos, true);
        }

        [HttpPost]
        [Route("BaixarPagamentosRetornos")]
        public IHttpActionResult BaixarPagamentosRetornos([FromBody] MV_TitulosBaixarRotinasAutomaticas baixarTitulos)
        {
            new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
            return Baixar(baixarTitulos, false);
        }

        /// <summary>
        /// The title's value on the payment date: after the due date, the boleto's fine
        /// (BoletoMulta, a percentage) when calcularMulta, and its interest (BoletoJurosMora, a
        /// percentage a month) for each day late. The return check posts it at the system's external
        /// address without a token, so none is asked; it reads one title and changes nothing.
        /// </summary>
        [HttpPost]
        [Route("CorrigeTituloRetorno")]
        public IHttpActionResult CorrigeTituloRetorno(int cod, string dataPagamento, string dataVencimento, string valor, bool calcularMulta)
        {
            try
            {
                using (var db = new DataBaseEntities())
                {
                    var taxas = db.Database.SqlQuery<TaxasBoleto>("SELECT ISNULL(BoletoJurosMora, 0) AS JurosMora, ISNULL(BoletoMulta, 0) AS Multa FROM TAB_FinanceiroTitulos WHERE Cod = @cod",
                        new SqlParameter("@cod", cod)).FirstOrDefault();
                    if (taxas == null)
                        return Ok(new RetornoApi { Objeto = "Erro: Título " + cod + " não encontrado." });

                    decimal valorTitulo = ConversorHelper.Decimal(valor);
                    decimal valorCorrigido = valorTitulo;
                    int diasAtraso = (ConversorHelper.Date(dataPagamento).Date - ConversorHelper.Date(dataVencimento).Date).Days;
                    if (diasAtraso > 0)
                    {
                        if (calcularMulta)
                            valorCorrigido += valorTitulo * taxas.Multa / 100;
                        valorCorrigido += valorTitulo * taxas.JurosMora / 100 / 30 * diasAtraso;
                    }

                    return Ok(new RetornoApi { Objeto = Math.Round(valorCorrigido, 2) });
                }
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Settles each title of the list with what the bank paid for it (a collection's paid value,
        /// a payment's balance), up to its balance, the rest as interest: its paid value and payment
        /// date, a payment in the liquidation bank with OcorrenciaBaixaTitulo as its history, and
        /// that bank's entry (in for a receivable, out for a payable). A title left with no balance
        /// is not settled again. A bank fee (an entry flagged Tarifa, or the fee of a paid boleto)
        /// is an out entry of the liquidation bank. All or nothing.
        /// </summary>
        private IHttpActionResult Baixar(MV_TitulosBaixarRotinasAutomaticas baixarTitulos, bool receber)
        {
            try
            {
                int baixados = 0;
                using (var db = new DataBaseEntities())
                using (var transacao = db.Database.BeginTransaction())
                {
                    foreach (MV_TitulosBaixar item in baixarTitulos.TitulosBaixar)
                    {
                        TAB_FinanceiroTitulos titulo = db.TAB_FinanceiroTitulos.Find(item.CodFinanceiroTitulos);
                        if (titulo == null)
                            throw new RegraDeNegocioException("Título " + item.CodFinanceiroTitulos + " não encontrado.");

                        if (item.Tarifa)
                        {
                            LancarTarifa(db, titulo, item, baixarTitulos.OcorrenciaBaixaTitulo);
                            continue;
                        }

                        decimal pago = receber ? item.ValorPago : item.Saldo;
                        decimal valor = Math.Min(pago, (titulo.Valor ?? 0) - (titulo.ValorPago ?? 0));
                        if (valor <= 0)
                            continue;

                        DateTime data = ConversorHelper.DateNull(item.DataPagamento) ?? ConversorHelper.DateNull(item.DataPagamentoBoleto) ?? DateTime.Today;
                        titulo.ValorPago = (titulo.ValorPago ?? 0) + valor;
                        titulo.DataPagamento = data;
                        var pagamento = db.TAB_FinanceiroTitulosPagamentos.Add(new TAB_FinanceiroTitulosPagamentos
                        {
                            CodBancos = item.CodBancosLiquidacao,
                            CodFinanceiroTitulos = titulo.Cod,
                            Data = data,
                            DataCriacao = DateTime.Now,
                            Valor = valor,
                            Juros = pago - valor,
                            Historico = baixarTitulos.OcorrenciaBaixaTitulo,
                        });
                        db.SaveChanges();

                        db.TAB_FinanceiroBancosCaixa.Add(new TAB_FinanceiroBancosCaixa
                        {
                            CodBancos = item.CodBancosLiquidacao,
                            CodEmpresas = titulo.CodEmpresas ?? 0,
                            Data = data,
                            Tipo = receber,
                            Valor = pago,
                            Numero = item.NumeroTitulo,
                            Historico = baixarTitulos.OcorrenciaBaixaTitulo,
                            CodFinanceiroTitulosPagamentos = pagamento.Cod,
                        });
                        if (item.ValorTarifa > 0)
                            LancarTarifa(db, titulo, item, baixarTitulos.OcorrenciaBaixaTitulo);
                        baixados++;
                    }

                    db.SaveChanges();
                    transacao.Commit();
                }

                return Ok(new RetornoApi { Objeto = baixados + " título(s) baixado(s)." });
            }
            catch (RegraDeNegocioException ex)
            {
                return Ok(new RetornoApi { Objeto = "Erro: " + ex.Message });
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        private static void LancarTarifa(DataBaseEntities db, TAB_FinanceiroTitulos titulo, MV_TitulosBaixar item, string ocorrenciaBaixaTitulo)
        {
            db.TAB_FinanceiroBancosCaixa.Add(new TAB_FinanceiroBancosCaixa
            {
                CodBancos = item.CodBancosLiquidacao,
                CodEmpresas = titulo.CodEmpresas ?? 0,
                Data = ConversorHelper.DateNull(item.DataTarifa) ?? ConversorHelper.DateNull(item.DataPagamento) ?? DateTime.Today,
                Tipo = false,
                Valor = item.ValorTarifa,
                Numero = item.NumeroTitulo,
                Historico = "Tarifa bancária " + item.NossoNumero + " - " + ocorrenciaBaixaTitulo,
            });
        }

        private class TaxasBoleto
        {
            public decimal JurosMora { get; set; }
            public decimal Multa { get; set; }
        }
    }
}
