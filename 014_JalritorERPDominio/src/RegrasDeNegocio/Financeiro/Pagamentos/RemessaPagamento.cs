/*
 * Builds a bank payment remittance file from a set of selected titles and then prints a matching
 * report. Gerar first checks the bank, the titles, the sequence number and the payment dates, then
 * picks the paying company and fills an MV_EmitenteBanco header. Next it reloads the titles from
 * the database as MV_Titulo records and passes them to PagamentoRemessa, which returns the file
 * text. That text goes to the page through GerarReport and the UpdatePanel, and only after that is
 * the report printed, using the same database context.
 */
using Jalritor.Boleto.Pagamento;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Remessa;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Remessa.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.Report;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.IO;
using System.Linq;
using System.Text;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos
{
    public class RemessaPagamento
    {
        /// <summary>
        /// Database context used for all lookups here; it is also handed to the report printer, so
        /// both read through one context.
        /// </summary>
        DataBaseEntities db;
        /// <summary>
        /// Allowed values for the bank's NumeroBanco. A bank with a null NumeroBanco becomes 0
        /// through GetValueOrDefault and is rejected because 0 is not listed.
        /// </summary>
        List<int> bancosHabilitados = new List<int>() { 237, 1, 748, 33, 91, 41 };
        /// <summary>
        /// When the caller passes a context, its tracked state is shared; otherwise a fresh context
        /// is created and owned by this instance.
        /// </summary>
        public RemessaPagamento(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Each check throws RegraDeNegocioException and stops the run before any file or report is
        /// produced. The UpdatePanel is only passed on to the file download and the report printer.
        /// </summary>
        public void Gerar(List<MV_ConsultaTitulos> listaTitulos, int codBancos, int sequenciaArquivo, UpdatePanel upp)
        {
            try
            {
                var banco = db.TAB_Bancos.Find(codBancos);
                if (banco == null)
                    throw new RegraDeNegocioException("Banco informado não é um banco existente.");

                var numBanco = banco.NumeroBanco.GetValueOrDefault();

                if (listaTitulos.Count == 0)
                    throw new RegraDeNegocioException("Para geração do arquivo é necessário informar ao menos um título.");

                if (sequenciaArquivo <= 0)
                    throw new RegraDeNegocioException("Para geração do arquivo é necessário informar uma sequência de arquivo diferente de 0.");

                if (!bancosHabilitados.Contains(numBanco))
                    throw new RegraDeNegocioException("Banco não habilitado para geração de arquivos de pagamento.");

                var msg = "";

                // Comparing with DateTime.Today accepts a payment date of today at any time. Only
                // earlier days are collected, so every late title is reported at once. For
                // example, late titles "10-1" and "12-2" give "...data atual: 10-1, 12-2".
                foreach (var itemTit in listaTitulos.Where(x => x.DataPagamento < DateTime.Today).ToList())
                {
                    if (string.IsNullOrEmpty(msg))
                        msg += "Os titulos a seguir possuem data de pagamento anterior a data atual: ";
                    else
                        msg += ", ";
                    msg += itemTit.NumeroSequencia;
                }

                if (!string.IsNullOrEmpty(msg))
                    throw new RegraDeNegocioException(msg);


                TAB_Empresas empresas;
                // With titles from more than one company, the company is found by matching its
                // CNPJ to the bank's CNPJCedente. For example, titles from companies 3 and 5 need
                // that field filled. With a single company, it is found by its code instead.
                if (listaTitulos.Select(x => x.CodEmpresas).Distinct().Count() > 1)
                {
                    if (string.IsNullOrEmpty(banco.CNPJCedente))
                        throw new RegraDeNegocioException(
                            "Não é permitido gerar remessa de várias empresas sem a informação do CNPJ Cedente no cadastro do banco selecionado.");
                    empresas = db.TAB_Empresas.FirstOrDefault(x => x.CNPJ == banco.CNPJCedente);
                }
                else
                {
                    var codEmp = listaTitulos.Select(x => x.CodEmpresas).Distinct().FirstOrDefault();
                    empresas = db.TAB_Empresas.Find(codEmp);
                }

                if (empresas == null)
                    throw new RegraDeNegocioException("Empresa informada é inválida.");

                if (string.IsNullOrEmpty(banco.ConvenioPagamento))
                    throw new RegraDeNegocioException("Convênio de pagamento não informado.");

                var emp_CNPJ = "";
                var emp_RazaoSocial = "";

                // A non-empty DescricaoCedente makes the bank's cedente CNPJ and name replace the
                // company's own. The address fields below still come from the company in both
                // cases.
                if (!string.IsNullOrEmpty(banco.DescricaoCedente))
                {
                    emp_CNPJ = banco.CNPJCedente;
                    emp_RazaoSocial = banco.DescricaoCedente;
                }
                else
                {
                    emp_CNPJ = empresas.CNPJ;
                    emp_RazaoSocial = empresas.RazaoSocial;
                }


                var emiBanco = new MV_EmitenteBanco
                {
                    Agencia = banco.Agencia,
                    DigitoAgencia = banco.DigitoAgencia,
                    Conta = banco.Conta,
                    DigitoConta = banco.DigitoConta,
                    Convenio = banco.ConvenioPagamento,
                    NumeroBanco = banco.NumeroBanco.GetValueOrDefault(),

                    Emi_Bairro = empresas.Bairro,
                    Emi_CEP = empresas.CEP,
                    Emi_Cidade = empresas.TAB_Cidades.Descricao,
                    Emi_Complemento = "",
                    Emi_Endereco = empresas.Endereco,
                    Emi_Estado = empresas.TAB_Cidades.Estado,
                    Emi_Numero = empresas.EnderecoNr,
                    Emi_CNPJ = emp_CNPJ,
                    Emi_RazaoSocial = emp_RazaoSocial
                };



                // The titles are reloaded from the database with an inner join on clients, so a
                // title whose client row is missing does not appear in the file. Added and
                // discounted amounts are fixed at 0, and the payment amount equals the title
                // value. A null value becomes 0.00 and a null date becomes DateTime.MinValue.
                var listaCodTitulos = listaTitulos.Select(x => x.CodFinanceiroTitulos).ToList();
                var titulos = (from tit in db.TAB_FinanceiroTitulos join cli in db.TAB_Clientes on tit.CodClientes equals cli.Cod
                              where listaCodTitulos.Contains(tit.Cod)
                              select new MV_Titulo
                              {
                                  Cod = tit.Cod,

                                  CodigoBarras = tit.CodigoBarras,

                                  DataVencimento = tit.DataVencimento ?? DateTime.MinValue,
                                  DataEmissao = tit.DataEmissao ?? DateTime.MinValue,
                                  ValorAcrescimo = 0,
                                  ValorDesconto = 0,
                                  ValorPagamento = tit.Valor ?? 0.00m,
                                  ValorTitulo = tit.Valor ?? 0.00m,
                                  FornecedorNome = cli.Descricao,
                                  FornecedorCNPJCPF = (cli.CPF ?? "") == "" ? (cli.CNPJ ?? "") : cli.CPF,
                                  NumeroSequencia = tit.Numero + "-" + (tit.Sequencia.ToString() ?? "")
                              }).ToList();
                // The payment date is not read from the database; it is copied from the caller's
                // entry with the same CodFinanceiroTitulos.
                foreach (var titulo in titulos)
                    titulo.DataPagamento =
                        listaTitulos.FirstOrDefault(x => x.CodFinanceiroTitulos == titulo.Cod).DataPagamento;
                var sb = new StringBuilder();
                var rotinaRemessa = new PagamentoRemessa
                ();
                // Errors raised by the file generator are wrapped so their message reaches the
                // caller as a business error.
                try
                {
                    sb = rotinaRemessa.Gerar(titulos, emiBanco, sequenciaArquivo, null);
                }
                catch (Exception ex)
                {
                    throw new RegraDeNegocioException(ex.Message, ex).asError();
                }

                if (sb != null)
                {
                    // TXT is the default, so an extension matching none of the three checks still
                    // produces a TXT download.
                    var formato = GerarReport.Format.TXT;
                    var nomeArquivo = string.Empty;

                    if (rotinaRemessa.ExtensaoArquivo == Jalritor.Boleto.Extencion.TXT)
                        formato = GerarReport.Format.TXT;
                    else if (rotinaRemessa.ExtensaoArquivo == Jalritor.Boleto.Extencion.REM)
                        formato = GerarReport.Format.REM;
                    else if (rotinaRemessa.ExtensaoArquivo == Jalritor.Boleto.Extencion.CSV)
                        formato = GerarReport.Format.CSV;

                    // The download name is the generator's file name without its path and last
                    // extension; for example "PG0101.REM" becomes "PG0101".
                    var arquivo = new FileInfo(rotinaRemessa.NomeArquivo);
                    nomeArquivo = arquivo.Name.Substring(0, arquivo.Name.LastIndexOf('.'));

                    new GerarReport(upp).Gerar(sb.ToString(), formato, nomeArquivo, true);
                }
                else
                {
                    throw new RegraDeNegocioException("Não foi possível gerar o arquivo de remessa. Tente novamente ou entre em contato com o suporte.");
                }

                // The report rows come from the same reloaded titles that went into the file, so
                // both list the same titles and amounts.
                var remessaPagamento = titulos.Select(rp => new Impressao.Remessa.ModelView.MV_RemessaPagamento
                {
                    CodigoBarras = rp.CodigoBarras,
                    DataAgendamento = rp.DataPagamento,
                    DataEmissao = rp.DataEmissao,
                    DataVencimento = rp.DataVencimento,
                    Fornecedor = rp.FornecedorNome,
                    Numero = rp.NumeroSequencia,
                    Valor = rp.ValorPagamento
                }).ToList();
                new Impressao.Remessa.RemessaPagamento(upp, db).Gerar(
                    new FiltrosRemessaPagamento
                    {
                        Banco = banco.Descricao,
                        CodEmpresas = empresas.Cod,
                        RemessaPagamentos = remessaPagamento,
                    });
            }
            catch (RegraDeNegocioException ext)
            {
                throw ext;
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex).asError();
            }
        }
    }
}
