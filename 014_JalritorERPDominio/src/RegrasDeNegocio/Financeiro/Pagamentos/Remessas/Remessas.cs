/*
 * Builds a bank payment remittance file from a payment request and, when run interactively, hands
 * it to the user together with a printed summary. Gerar first validates the bank, the titles, the
 * file sequence and the payment dates, then picks the issuing company and builds the emitter data
 * from the bank record and that company. It loads each requested title with its client from the
 * database and fills in the scheduled date from the request. The content comes either from the
 * new-format generator or from the legacy PagamentoRemessa. Failures reach the caller as
 * RegraDeNegocioException.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using Jalritor.Boleto.Pagamento;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades;
using System.Text;
using Jalritor.Util.Report;
using Jalritor.Boleto.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Remessas
{
    public class Remessas
    {
        /// <summary>
        /// Context used for the company lookup and the title query, and passed on to the printed
        /// report.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Bank numbers allowed to generate files. C# has no octal literals, so 033, 091 and 041
        /// are just 33, 91 and 41.
        /// </summary>
        private List<int> _bancosHabilitados = new List<int>() { 237 /*Bradesco*/, 1 /*Brasil*/, 748 /*Sicred*/, 033 /*Santander*/, 091 /*Unicred RS*/, 041 /*Banrisul*/, 341 /*Itau*/ };
        /// <summary>
        /// With no context given, the class creates its own; otherwise it shares the caller's.
        /// </summary>
        public Remessas(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }
        /// <summary>
        /// Returns the generated file. With RotinasAutomaticas set and a legacy generator that
        /// returns null, the result is null; in interactive mode a missing or blank file throws
        /// instead.
        /// </summary>
        public MV_Arquivo Gerar(RegrasDeNegocio.Financeiro.Pagamentos.Entidades.MV_RemessaPagamento remessaPagamento)
        {

            MV_Arquivo arq = null;
            try
            {
                // Banco is checked first because every later step reads its fields.
                if (remessaPagamento.Banco == null)
                    throw new RegraDeNegocioException("Banco informado não é um banco existente.");

                if (remessaPagamento.Titulos.Count == 0)
                    throw new RegraDeNegocioException("Para geração do arquivo é necessário informar ao menos um título.");

                // Zero and negative sequences are both rejected.
                if (remessaPagamento.SequenciaArquivo <= 0)
                    throw new RegraDeNegocioException("Para geração do arquivo é necessário informar uma sequência de arquivo diferente de 0.");


                if (!_bancosHabilitados.Contains(remessaPagamento.Banco.NumeroBanco))
                    throw new RegraDeNegocioException("Banco não habilitado para geração de arquivos de pagamento.");


                string errosTitulos = "";
                // Collects every title dated before today into one message instead of stopping at
                // the first; a date equal to today passes. Example: titles 10-1 and 12-2 dated
                // yesterday give "...data atual: 10-1, 12-2".
                foreach(MV_ConsultaTitulos titulo in remessaPagamento.Titulos.Where(x=>x.DataPagamento < DateTime.Today).ToList())
                {
                    if (string.IsNullOrEmpty(errosTitulos))
                        errosTitulos += "Os titulos a seguir possuem data de pagamento anterior a data atual: ";
                    else
                        errosTitulos += ", ";
                    errosTitulos += titulo.NumeroSequencia;
                }

                if(!string.IsNullOrEmpty(errosTitulos))
                    throw new RegraDeNegocioException(errosTitulos);

                TAB_Empresas empresa;

                // Titles from more than one company need the bank's CNPJ Cedente, and the company
                // is the one whose CNPJ matches it. Titles from one company use that company's
                // code directly.
                if (remessaPagamento.Titulos.Select(x => x.CodEmpresas).Distinct().Count() > 1)
                {
                    if (string.IsNullOrEmpty(remessaPagamento.Banco.CNPJCedente))
                        throw new RegraDeNegocioException("Não é permitido gerar remessa de várias empresas sem a informação do CNPJ Cedente no cadastro do banco selecionado.");

                    empresa = _db.TAB_Empresas.FirstOrDefault(x => x.CNPJ == remessaPagamento.Banco.CNPJCedente);
                }
                else
                {
                    // At least one title exists at this point, so this is the single company code.
                    int codEmp = remessaPagamento.Titulos.Select(x => x.CodEmpresas).Distinct().FirstOrDefault();
                    empresa = _db.TAB_Empresas.Find(codEmp);
                }

                // Also covers a CNPJ Cedente that matches no registered company.
                if (empresa == null)
                    throw new RegraDeNegocioException("Empresa informada é inválida.");

                if (string.IsNullOrEmpty(remessaPagamento.Banco.ConvenioPagamento))
                    throw new RegraDeNegocioException("Convênio de pagamento não informado.");


                string emiCNPJ;
                string emiRazao;
                // If the bank has a cedente description, the file names the bank's cedente CNPJ
                // and description as emitter. Otherwise it uses the company's CNPJ and corporate
                // name. The address always comes from the company.
                if (!string.IsNullOrEmpty(remessaPagamento.Banco.DescricaoCedente))
                {
                    emiCNPJ = remessaPagamento.Banco.CNPJCedente;
                    emiRazao = remessaPagamento.Banco.DescricaoCedente;
                }
                else
                {
                    emiCNPJ = empresa.CNPJ;
                    emiRazao = empresa.RazaoSocial;
                }
                MV_EmitenteBanco emitenteBanco = new MV_EmitenteBanco()
                {
                    Agencia = remessaPagamento.Banco.Agencia,
                    DigitoAgencia = remessaPagamento.Banco.DigitoAgencia,
                    Conta = remessaPagamento.Banco.Conta,
                    DigitoConta = remessaPagamento.Banco.DigitoConta,
                    Convenio = remessaPagamento.Banco.ConvenioPagamento,
                    CodigoInstrucaoMovimentoPagamento = remessaPagamento.Banco.CodigoInstrucaoMovimentoPagamento,
                    NumeroBanco = remessaPagamento.Banco.NumeroBanco,
                    Emi_Bairro = empresa.Bairro,
                    Emi_CEP = empresa.CEP,
                    Emi_Cidade = empresa.TAB_Cidades.Descricao,
                    Emi_Complemento = "",
                    Emi_Endereco = empresa.Endereco,
                    Emi_Estado = empresa.TAB_Cidades.Estado,
                    Emi_Numero = empresa.EnderecoNr,
                    Emi_CNPJ = emiCNPJ,
                    Emi_RazaoSocial = emiRazao,
                    IntermediadorContaCedenteNomenclatura = remessaPagamento.Banco.IntermediadorContaCedenteNomenclatura,
                    IntermediadorNumeroBancoNomenclatura = remessaPagamento.Banco.IntermediadorNumeroBancoNomenclatura
                };

                // Only these codes are read back from the database; request entries supply nothing
                // else but the payment date.
                List<int> codigosTitulos = remessaPagamento.Titulos.Select(x => x.CodFinanceiroTitulos).ToList();

                // The inner join with clients drops any title whose client row is not found, so
                // the result can hold fewer titles than the request.
                List<MV_Titulo> titulos = (from tit in _db.TAB_FinanceiroTitulos
                                           join cli in _db.TAB_Clientes on tit.CodClientes equals cli.Cod
                                           where codigosTitulos.Contains(tit.Cod)
                                           select new MV_Titulo()
                                           {
                                               // ValorPagamento is the open balance: Valor 100 and
                                               // ValorPago 30 give 70, and missing values count as
                                               // 0. The supplier document is the CPF when
                                               // non-empty, else the CNPJ. NumeroSequencia joins
                                               // number and sequence, e.g. 150 and 2 give "150-2".
                                               // Titles without a format default to barcode and
                                               // boleto.
                                               Cod = tit.Cod,
                                               CodigoBarras = tit.CodigoBarras,
                                               DataVencimento = tit.DataVencimento ?? DateTime.MinValue,
                                               DataEmissao = tit.DataEmissao ?? DateTime.MinValue,
                                               ValorAcrescimo = 0,
                                               ValorDesconto = 0,
                                               ValorPagamento = (tit.Valor ?? 0.0M) - (tit.ValorPago ?? 0.0M),
                                               ValorTitulo = tit.Valor ?? 0.0M,
                                               FornecedorNome = cli.Descricao,
                                               FornecedorCNPJCPF = (cli.CPF ?? "") == "" ? (cli.CNPJ ?? "") : (cli.CPF),
                                               NumeroSequencia = tit.Numero + "-" + (tit.Sequencia.ToString() ?? "") + "",
                                               FormatoPagamento = tit.FormatoPagamento != null ? tit.FormatoPagamento : FormatoPagamento.CodigoBarras,
                                               TipoCodigoBarrasPagamento = tit.TipoCodigoBarrasPagamento != null ? tit.TipoCodigoBarrasPagamento : TipoCodigoBarrasPagamento.Boleto,
                                               PixPagamento = tit.PixPagamento,
                                               FormaLancamento = tit.FormaLancamento,
                                               TipoChavePIX = tit.TipoChavePIX
                                           }).ToList();
                foreach (MV_Titulo titulo in titulos)
                {
                    // The scheduled date is not stored on the title, so it is copied from the
                    // request entry with the same code. Every loaded code came from the request,
                    // so a match exists.
                    titulo.DataPagamento = remessaPagamento.Titulos.FirstOrDefault(x => x.CodFinanceiroTitulos == titulo.Cod).DataPagamento;
                }

                StringBuilder remessa = new StringBuilder();
                PagamentoRemessa remessaPag = new PagamentoRemessa();
                try
                {
                    // The request flag chooses between the new generator and the legacy one.
                    if (remessaPagamento.GerarRemessaNovoFormato)
                    {
                        // The new generator always uses the Febraban standard layout. It also gets
                        // the intermediary's sequential counter from the bank record.
                        arq = new Jalritor.Boleto.Pagamento.Remessa.Remessa().Gerar(new Jalritor.Boleto.Pagamento.Entidades.MV_RemessaPagamento()
                        {
                            Titulos = titulos,
                            EmitenteBanco = emitenteBanco,
                            Layout = Boleto.Layout.PadraoFebraban,
                            SequenciaArquivo = remessaPagamento.SequenciaArquivo,
                            SequencialPagamentoFinnet = remessaPagamento.Banco.IntermediadorPagamentoSequencialPagamentos,
                            TipoArquivo = remessaPagamento.TipoArquivo // Vai definir pagamentos ou arrecadações da GPS
                        });
                    }
                    else
                    {
                        // The legacy generator returns the content as a StringBuilder and exposes
                        // the file name and extension on the instance afterwards.
                        remessa = remessaPag.Gerar(titulos, emitenteBanco, remessaPagamento.SequenciaArquivo);

                        if (remessa != null)
                        {

                            arq = new MV_Arquivo()
                            {
                                Conteudo = remessa.ToString(),
                                Extensao = remessaPag.ExtensaoArquivo,
                                Nome = remessaPag.NomeArquivo
                            };
                        }
                    }
                    // Automatic routines only receive the returned file; interactive runs also
                    // trigger a download.
                    if (!remessaPagamento.RotinasAutomaticas)
                    {
                        if (arq != null && !string.IsNullOrWhiteSpace(arq.Conteudo))
                        {
                            string nome = string.Empty;
                            GerarReport.Format formato = GerarReport.Format.TXT;
                            // Maps the file extension to the report format. Any extension other
                            // than REM or CSV is sent as TXT.
                            if (arq.Extensao == Boleto.Extencion.TXT)
                                formato = GerarReport.Format.TXT;
                            else if (arq.Extensao == Boleto.Extencion.REM)
                                formato = GerarReport.Format.REM;
                            else if (arq.Extensao == Boleto.Extencion.CSV)
                                formato = GerarReport.Format.CSV;

                            System.IO.FileInfo fileinfo = new System.IO.FileInfo(arq.Nome);
                            // The download name is the file name without its last extension:
                            // "REM0001.rem" becomes "REM0001".
                            nome = fileinfo.Name.Substring(0, fileinfo.Name.LastIndexOf('.'));
                            new GerarReport(remessaPagamento.UpdatePanel).Gerar(arq.Conteudo, formato, nome, true);
                        }
                        else
                            throw new RegraDeNegocioException("Não foi possível gerar o arquivo de remessa. Tente novamente ou entre em contato com o suporte.");
                    }
                }
                catch (Exception ex)
                {
                    // Any failure while generating or delivering the file is rethrown as a
                    // RegraDeNegocioException. It keeps the original message and the original
                    // exception as inner.
                    throw new RegraDeNegocioException(ex.Message, ex).asError();
                }

                // The printed summary is produced only after the file was generated and delivered,
                // and only in interactive mode.
                if (!remessaPagamento.RotinasAutomaticas)
                {
                    // One print row per loaded title, showing the scheduled date as the agenda
                    // date and the open balance as the value.
                    List<RegrasDeNegocio.Financeiro.Pagamentos.Impressao.ModelView.MV_RemessaPagamento> remessas =
                    titulos.Select(rp =>
                        new RegrasDeNegocio.Financeiro.Pagamentos.Impressao.ModelView.MV_RemessaPagamento
                        {
                            CodigoBarras = rp.CodigoBarras,
                            DataAgendamento = rp.DataPagamento,
                            DataEmissao = rp.DataEmissao,
                            DataVencimento = rp.DataVencimento,
                            Fornecedor = rp.FornecedorNome,
                            Numero = rp.NumeroSequencia,
                            Valor = rp.ValorPagamento
                        }).ToList();

                    // The report is filtered by the bank's description and the resolved company's
                    // code.
                    new RegrasDeNegocio.Financeiro.Pagamentos.Impressao.RemessaPagamento(remessaPagamento.UpdatePanel, _db).Gerar(new RegrasDeNegocio.Financeiro.Pagamentos.Impressao.FiltrosRemessaPagamento()
                    {
                        Banco = remessaPagamento.Banco.Descricao,
                        CodEmpresas = empresa.Cod,
                        RemessaPagamentos = remessas
                    });
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Business exceptions reach the caller with their message unchanged.
                throw ex;
            }
            catch (Exception ex)
            {
                // Other exceptions, such as those from database access, are wrapped so callers
                // only handle RegraDeNegocioException.
                throw new RegraDeNegocioException(ex.Message, ex).asError();
            }

            // Null only when the legacy generator produced nothing in an automatic run.
            return arq;
        }
    }
}
