/*
 * Drives a file-exchange TEF client. Each operation writes a key = value request to
 * REQ\IntPos.001, waits for the IntPos.STS status file in RESP\, then polls for the
 * RESP\IntPos.001 response and parses it with ArquivoResposta. Every flow uses the paths built by
 * the constructor and CarregarNomeDiretorios, and sale and confirmation requests plus sale
 * responses are also copied into Historico_Dia under time-stamped names. A sale needs a separate
 * CNF request, sent by VendaConfirmada or by the caller through ConfirmacaoVenda. Administrativa
 * and Cancelamento send their own CNF when the response still requires confirmation and carries a
 * receipt.
 */
using Evvavex.Util;
using Jalritor.TEF.UtilTEF;
using Jalritor.TEF.Entidades;
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace Jalritor.TEF
{
    public class Transacao
    {
        private string _diretorio = string.Empty;
        private string _cnpjEmpresa = string.Empty;
        private string _informacoesSubAdquirenciaTEF = string.Empty;
        private Enumerados.TipoTEF _tipoTEF;
        /// <summary>
        /// Folder paths derived once in the constructor. Because _diretorio always ends in a
        /// backslash here, these are plain concatenations.
        /// </summary>
        private string _diretorioRequisicao = string.Empty;
        private string _diretorioResposta = string.Empty;
        private string _diretorioHistorico = string.Empty;
        /// <summary>
        /// File paths rebuilt by CarregarNomeDiretorios. Request and response share the name
        /// IntPos.001 in different folders, and the history names embed the HHmmss at the moment of
        /// the rebuild.
        /// </summary>
        private string _arquivoRequisicao = string.Empty;
        private string _arquivoRequisicaoHistorico = string.Empty;
        private string _arquivoResposta = string.Empty;
        private string _arquivoRespostaHistorico = string.Empty;
        private string _arquivoStatus = string.Empty;

        public Transacao(string diretorio, Enumerados.TipoTEF tipoTEF = Enumerados.TipoTEF.Outros, string cnpjEmpresa="", string informacoesSubAdquirenciaTEF = "")
        {
            _diretorio = diretorio;
            _tipoTEF = tipoTEF;
            _cnpjEmpresa = cnpjEmpresa;
            _informacoesSubAdquirenciaTEF = informacoesSubAdquirenciaTEF;

            if (string.IsNullOrEmpty(diretorio))
                throw new Exception("Diretório do TEF não foi informado! Entre em contato com o suporte.");

            // Sitef requests carry the company CNPJ in field 565-008, so only that TEF type
            // requires it.
            if (tipoTEF == Enumerados.TipoTEF.Sitef && string.IsNullOrEmpty(cnpjEmpresa))
                throw new Exception("CNPJ da empresa é inválido ou não foi cadastrado! Entre em contato com o suporte.");

            // Ensures the trailing separator. For example, C:\TEF becomes C:\TEF\, which gives
            // C:\TEF\REQ\ and C:\TEF\RESP\.
            if (!_diretorio.Last().Equals('\\'))
                _diretorio += @"\";
            _diretorioRequisicao = string.Format("{0}REQ\\", _diretorio);
            _diretorioResposta = string.Format("{0}RESP\\", _diretorio);
            // The history folder path has no trailing backslash; the history file formats add it
            // themselves.
            _diretorioHistorico = string.Format("{0}Historico_Dia", _diretorio);

            // File names depend on the current time, so they are computed here and computed again
            // before each automatic confirmation.
            CarregarNomeDiretorios();
        }

        /// <summary>
        /// Montar nome dos arquivos
        /// </summary>
        private void CarregarNomeDiretorios()
        {
            _arquivoRequisicao = string.Format("{0}IntPos.001", _diretorioRequisicao);
            // At 14:03:07 the request copy becomes Historico_Dia\140307_req_IntPos.txt. Only the
            // time of day is used, so a later write with the same HHmmss replaces that file.
            _arquivoRequisicaoHistorico = string.Format(@"{0}\{1}_req_IntPos.txt", _diretorioHistorico, DateTime.Now.ToString("HHmmss"));
            _arquivoResposta = string.Format("{0}IntPos.001", _diretorioResposta);
            _arquivoRespostaHistorico = string.Format(@"{0}\{1}_res_IntPos.txt", _diretorioHistorico, DateTime.Now.ToString("HHmmss"));
            _arquivoStatus = string.Format("{0}IntPos.STS", _diretorioResposta);
        }

        /// <summary>
        /// Executa uma venda e confirma automaticamente após a venda
        /// </summary>
        /// <param name="valor"></param>
        /// <param name="numeroDocumento"></param>
        /// <param name="mostrarMensagemOperador"></param>
        /// <param name="numeroParcelasCondicaoPagamento"></param>
        /// <returns></returns>
        public Retorno VendaConfirmada(decimal valor, string numeroDocumento, bool mostrarMensagemOperador = true, int numeroParcelasCondicaoPagamento = 0)
        {
            // Venda throws on any failure, so confirmation is attempted only for a sale that came
            // back with status 0 and passed the installment check.
            Retorno _transacao = Venda(valor, numeroDocumento, mostrarMensagemOperador, numeroParcelasCondicaoPagamento);
            // Refreshes the HHmmss history names. Without this, the CNF request copy would be
            // written under the sale's request history name and replace it.
            CarregarNomeDiretorios();
            // Always passes true for prompting, so a failed confirmation opens the Yes/No retry
            // dialog even when mostrarMensagemOperador is false. The document number is limited to
            // 12 characters, exactly as in the sale request.
            _transacao.TEFConfirmado = ConfirmacaoVenda(_transacao.CodigoFinalizacaoTransacaoCartao, TextoHelper.Substring(numeroDocumento, 0, 12), _transacao.RedeArquirente, _transacao.NSUCartao, _transacao.IDTransacaoCartao, true);

            return _transacao;
        }

        /// <summary>
        /// Executa uma venda
        /// </summary>
        /// <param name="valor"></param>
        /// <param name="numeroDocumento"></param>
        /// <param name="mostrarMensagemOperador"></param>
        /// <param name="numeroParcelasCondicaoPagamento"></param>
        /// <returns></returns>
        public Retorno Venda(decimal valor, string numeroDocumento, bool mostrarMensagemOperador = true, int numeroParcelasCondicaoPagamento = 0)
        {
            // Checked outside the try, so this message reaches the caller directly. Zero and
            // negative amounts are rejected before any file is touched.
            if(valor <= 0)
                throw new Exception("Valor informado para transação de TEF é ínválido! Verifique se o valor é maior que zero.");

            try
            {
                // REQ and RESP are emptied first, so a response left by an earlier exchange cannot
                // be read as the answer to this sale.
                ArquivoHelper.ApagarDiretorio(_diretorioRequisicao);
                ArquivoHelper.ApagarDiretorio(_diretorioResposta);

                StringBuilder _arquivoTrn = new StringBuilder();
                _arquivoTrn.AppendLine("000-000 = CRT");
                // Sitef and Linx get a random number from 0 to 9998 in field 001-000. Other TEF
                // types always send 0.
                if (_tipoTEF == Enumerados.TipoTEF.Sitef || _tipoTEF == Enumerados.TipoTEF.Linx)
                    _arquivoTrn.AppendLine("001-000 = " + TextoHelper.Substring(new Random().Next(9999).ToString(), 0, 10));
                else
                    _arquivoTrn.AppendLine("001-000 = 0");
                // The document number is limited to 12 characters, and the amount is written with
                // two decimal places through FormatHelper.
                _arquivoTrn.AppendLine("002-000 = " + TextoHelper.Substring(numeroDocumento, 0, 12));
                _arquivoTrn.AppendLine("003-000 = " + FormatHelper.ValorDecimalToString(valor, 2, '\0'));
                _arquivoTrn.AppendLine("004-000 = 0");
                // Only Sitef adds the 565 fields. 565-006 and 565-007 are added when sub-acquirer
                // information was given, and 565-008 is always added, carrying the CNPJ digits.
                if (_tipoTEF == Enumerados.TipoTEF.Sitef)
                {
                    if (!string.IsNullOrEmpty(_informacoesSubAdquirenciaTEF))
                    {
                        _arquivoTrn.AppendLine("565-006 = " + _informacoesSubAdquirenciaTEF);
                        _arquivoTrn.AppendLine("565-007 = 1");
                    }
                    _arquivoTrn.AppendLine("565-008 = 1=" + _cnpjEmpresa.SomenteNumeros() + ";2=00000000000000");
                }
                _arquivoTrn.AppendLine("716-000 = Evvavex");
                // Every request built in this class ends with this line.
                _arquivoTrn.AppendLine("999-999 = 0");

                // Gravar arquivo e aguardar resposta
                ArquivoHelper.EscreveArquivo(_arquivoRequisicao, _arquivoTrn);
                // Order matters here. The request is written, its copy is saved, then
                // VerificaArquivoStatusTransacao waits up to 7 seconds for IntPos.STS and throws
                // if it never appears.
                GravaHistoricoRequisicao(_arquivoTrn);
                VerificaArquivoStatusTransacao();

                // Ler retorno TEF
                if (VerificaArquivoRetornoTransacao())
                {
                    // Runs only after the response file exists. The copy to history is taken
                    // before parsing, so a response that fails to parse is still recorded.
                    GravaHistoricoResposta();
                    ArquivoResposta _leitorResposta = new ArquivoResposta(_arquivoResposta, _tipoTEF);
                    RetornoTransacao _retornoTransacao = _leitorResposta.LerArquivo();
                    // Any status other than "0" aborts. The message joins status and operator
                    // text: status 5 with message X gives "5 - X".
                    if (!_retornoTransacao.Status.Equals("0")) throw new Exception(string.Format("{0} - {1}", _retornoTransacao.Status, _retornoTransacao.MensagemOperador));

                    if (mostrarMensagemOperador)
                        MessageBox.Show(_retornoTransacao.MensagemOperador, "Sucesso!", MessageBoxButtons.OK, MessageBoxIcon.None);

                    // MontarImpresao receives the parsed response by ref. FirstVia and SecondVia
                    // from the object it returns are copied into the result below.
                    Entidades.Impressao _impressao = new Impressao().MontarImpresao(ref _retornoTransacao);

                    Retorno _retorno = new Retorno();
                    _retorno.NSUCartao = _retornoTransacao.NSUCartao;
                    _retorno.IDTransacaoCartao = _retornoTransacao.IDTransacaoCartao;
                    _retorno.CodigoFinalizacaoTransacaoCartao = _retornoTransacao.CodigoFinalizacaoTransacaoCartao;
                    _retorno.RedeArquirente = _retornoTransacao.RedeArquirente;
                    _retorno.TipoCartao = _retornoTransacao.TipoCartao;
                    // The brand code is chosen by TEF type. For types other than Sitef and Linx,
                    // CodigoBandeira stays null.
                    if (_tipoTEF == Enumerados.TipoTEF.Sitef) 
                    {
                        _retorno.CodigoBandeira = _retornoTransacao.CodBandeiraCartaoSitef;
                    }else if(_tipoTEF == Enumerados.TipoTEF.Linx) 
                    {
                        _retorno.CodigoBandeira = _retornoTransacao.CodBandeiraCartaoLinx;
                    }
                    
                    _retorno.QuantidadeParcelas = _retornoTransacao.QuantidadeParcelas;
                    // Linx can report 0 installments for an administrator named OUTRA. That case
                    // is treated as a single payment, so 0 becomes 1.
                    if(_retornoTransacao.QuantidadeParcelas == 0 && _tipoTEF == Enumerados.TipoTEF.Linx && _retornoTransacao.NomeCartaoAdministradora.Equals("OUTRA"))
                        _retorno.QuantidadeParcelas = 1;

                    // With a payment condition of 3 and a TEF answer of 2 installments, this
                    // throws. The check runs after approval, and the exception stops
                    // VendaConfirmada before its CNF is sent.
                    if (numeroParcelasCondicaoPagamento > 0 && numeroParcelasCondicaoPagamento != _retorno.QuantidadeParcelas)
                        throw new Exception(string.Format("A quantidade de parcelas adicionada ({0}) está diferente da quantidade configurada na condição de pagamento ({1}).", _retorno.QuantidadeParcelas, numeroParcelasCondicaoPagamento));

                    // The date and time strings are joined with a space and parsed as ddMMyyyy
                    // HHmmss: an 8-digit date, a space, then a 6-digit time.
                    _retorno.DataTransacao = ConversorHelper.Date(string.Format("{0} {1}", _retornoTransacao.DataTransacao, _retornoTransacao.HoraTransacao), "ddMMyyyy HHmmss");
                    _retorno.FirstVia = _impressao.FirstVia;
                    _retorno.SecondVia = _impressao.SecondVia;
                    return _retorno;
                }
                else
                {
                    throw new Exception("TEF não responde. Não foi possível encontrar o arquivo de retorno da transação. Tente novamente.");
                }
            }
            catch (Exception ex)
            {
                // Every failure inside the try, including the status and installment checks above,
                // reaches the caller as a new plain Exception carrying only the original message.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Grava o arquivo de requisição no diretório histórico (Este método não apaga o histórico do dia)
        /// </summary>
        /// <param name="texto"></param>
        private void GravaHistoricoRequisicao(StringBuilder texto)
        {
            DateTime _dataUltimoAcesso = Directory.GetCreationTime(_diretorioHistorico);

            // The history folder is created on first use. An existing file with the same
            // time-stamped name is overwritten.
            if (!Directory.Exists(_diretorioHistorico))
                Directory.CreateDirectory(_diretorioHistorico);
             File.WriteAllText(_arquivoRequisicaoHistorico, texto.ToString());
        }

        /// <summary>
        /// Grava o arquivo de resposta no diretório histórico (Este método não apaga o histórico do dia)
        /// </summary>
        private void GravaHistoricoResposta()
        {
            if (!Directory.Exists(_diretorioHistorico))
                Directory.CreateDirectory(_diretorioHistorico);

            // The response is copied rather than moved, so the parser still finds it in RESP.
            // Overwrite is allowed in case the HHmmss repeats.
            File.Copy(_arquivoResposta, _arquivoRespostaHistorico, true);
        }

        /// <summary>
        /// Confirma a venda no TEF
        /// </summary>
        /// <param name="mostrarMensagemOperador"></param>
        /// <returns></returns>
        public bool ConfirmacaoVenda(string codigoFinalizacaoTransacaoCartao, string numeroDocumento, string redeAdquirente, string NSU, string idTransacaoCartao, bool mostrarMensagemOperador = true)
        {
            // Returns true as soon as the status file appears; no response file is read for a
            // confirmation. Any failure becomes a retry prompt or, when prompting is off, is
            // rethrown.
            try
            {
                // Only the previous response file is removed before the CNF goes out. Unlike
                // Venda, the REQ and RESP folders are not emptied.
                ArquivoHelper.ApagarArquivo(_arquivoResposta);

                StringBuilder _arquivoTrn = new StringBuilder();
                _arquivoTrn.AppendLine("000-000 = CNF");
                // Uses the same 001-000 rule as the sale: random for Sitef and Linx, 0 otherwise.
                if (_tipoTEF == Enumerados.TipoTEF.Sitef || _tipoTEF == Enumerados.TipoTEF.Linx)
                    _arquivoTrn.AppendLine("001-000 = " + TextoHelper.Substring(new Random().Next(9999).ToString(), 0, 10));
                else
                    _arquivoTrn.AppendLine("001-000 = 0");
                _arquivoTrn.AppendLine("002-000 = " + TextoHelper.Substring(numeroDocumento, 0, 12));
                _arquivoTrn.AppendLine("010-000 = " + TextoHelper.Substring(redeAdquirente, 0, 8));
                // The NSU is sent only for Auttar_Getnet and Linx. The identifier is sent only
                // when non-blank and is cut to 9 characters; the finalisation code is cut to 30
                // and the network to 8.
                if (_tipoTEF == Enumerados.TipoTEF.Auttar_Getnet || _tipoTEF == Enumerados.TipoTEF.Linx)
                    _arquivoTrn.AppendLine("012-000 = " + NSU);
                if(!string.IsNullOrWhiteSpace(idTransacaoCartao))
                    _arquivoTrn.AppendLine("013-000 = " + TextoHelper.Substring(idTransacaoCartao, 0, 9));
                _arquivoTrn.AppendLine("027-000 = " + TextoHelper.Substring(codigoFinalizacaoTransacaoCartao, 0, 30));
                if (_tipoTEF == Enumerados.TipoTEF.Sitef)
                {
                    if (!string.IsNullOrEmpty(_informacoesSubAdquirenciaTEF))
                    {
                        _arquivoTrn.AppendLine("565-006 = " + _informacoesSubAdquirenciaTEF);
                        _arquivoTrn.AppendLine("565-007 = 1");
                    }
                    _arquivoTrn.AppendLine("565-008 = 1=" + _cnpjEmpresa.SomenteNumeros() + ";2=00000000000000");
                }
                _arquivoTrn.AppendLine("999-999 = 0");

                // Gravar arquivo e aguardar resposta
                ArquivoHelper.EscreveArquivo(_arquivoRequisicao, _arquivoTrn);
                // The CNF history copy uses the names set by the last CarregarNomeDiretorios call,
                // which is why VendaConfirmada refreshes them first.
                GravaHistoricoRequisicao(_arquivoTrn);
                VerificaArquivoStatusTransacao();

                return true;
            }
            catch (Exception ex)
            {
                // With prompting on, Yes resends the whole CNF through a recursive call, which
                // prompts again if it fails. No tells the operator to check the TEF manager and
                // returns false.
                if (mostrarMensagemOperador)
                {
                    string _mensagem = ex.Message + Environment.NewLine + "Deseja tentar novamente?";
                    DialogResult _msgResultConfirmacao = MessageBox.Show(_mensagem, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (_msgResultConfirmacao == DialogResult.Yes)
                    {
                        // The recursive call omits the last argument, so every retry prompts on
                        // failure.
                        return ConfirmacaoVenda(codigoFinalizacaoTransacaoCartao, numeroDocumento, redeAdquirente, NSU, idTransacaoCartao);
                    }
                    else
                    {
                        string _mensagem1 = "Verifique no gerenciador do TEF se a transação foi confirmada. Caso não esteja confirmada, faça a confirmação pelo gerenciador do TEF ou pelas transações administrativas.";
                        MessageBox.Show(_mensagem1, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return false;
                    }
                }
                else
                {
                    // Without prompting, the message and the original exception's inner exception
                    // are kept, but the caught exception itself is not attached.
                    throw new Exception(ex.Message, ex.InnerException);
                }
            }
        }

        /// <summary>
        /// Executa a função administrativa
        /// </summary>
        /// <param name="mostrarMensagemOperador"></param>
        /// <returns></returns>
        public Entidades.Impressao Administrativa(bool mostrarMensagemOperador = true)
        {
            // Unlike a sale, the ADM request and its response are not copied to history, and the
            // folders are not emptied. Only the previous response file is deleted.
            try
            {
                ArquivoHelper.ApagarArquivo(_arquivoResposta);

                StringBuilder _arquivoTrn = new StringBuilder();
                _arquivoTrn.AppendLine("000-000 = ADM");
                // Field 001-000 is always 0 here, for every TEF type.
                _arquivoTrn.AppendLine("001-000 = 0");
                if (_tipoTEF == Enumerados.TipoTEF.Sitef)
                {
                    if (!string.IsNullOrEmpty(_informacoesSubAdquirenciaTEF))
                    {
                        _arquivoTrn.AppendLine("565-006 = " + _informacoesSubAdquirenciaTEF);
                        _arquivoTrn.AppendLine("565-007 = 1");
                    }
                    _arquivoTrn.AppendLine("565-008 = 1=" + _cnpjEmpresa.SomenteNumeros() + ";2=00000000000000");
                }
                _arquivoTrn.AppendLine("999-999 = 0");

                // Gravar arquivo e aguardar resposta
                ArquivoHelper.EscreveArquivo(_arquivoRequisicao, _arquivoTrn);
                VerificaArquivoStatusTransacao();

                // Stays null when the response carries no receipt, and callers receive that null
                // as the return value.
                Entidades.Impressao _retorno = null;
                // Ler retorno TEF
                if (VerificaArquivoRetornoTransacao())
                {
                    ArquivoResposta _leitorResposta = new ArquivoResposta(_arquivoResposta, _tipoTEF);
                    RetornoTransacao _retornoTransacao = _leitorResposta.LerArquivo();
                    if (!_retornoTransacao.Status.Equals("0")) throw new Exception(string.Format("{0} - {1}", _retornoTransacao.Status, _retornoTransacao.MensagemOperador));

                    if (mostrarMensagemOperador)
                        MessageBox.Show(_retornoTransacao.MensagemOperador, "Sucesso!", MessageBoxButtons.OK, MessageBoxIcon.None);

                    // _imprimir becomes true when the response reports no receipt. For Linx, both
                    // client and merchant sizes must be 0. For other types, ViasComprovante must
                    // be 0, or, when ViasComprovante is absent, TamanhoViaUnica must be 0. A null
                    // size never equals 0, so absent Linx sizes still lead to a receipt.
                    bool _imprimir = false;
                    if (_tipoTEF == Enumerados.TipoTEF.Linx)
                    {
                        if (_retornoTransacao.TamanhoViaCliente == 0 && _retornoTransacao.TamanhoViaEstabelecimento == 0)
                            _imprimir = true;
                    }
                    else
                    {
                        if (_retornoTransacao.ViasComprovante == 0)
                        {
                            _imprimir = true;
                        }
                        else if (_retornoTransacao.ViasComprovante == null)
                        {
                            if (_retornoTransacao.TamanhoViaUnica == 0) _imprimir = true;
                        }
                    }

                    if (!_imprimir)
                    {
                        _retorno = new Impressao().MontarImpresao(ref _retornoTransacao);

                        // RequerConfirmacao is the RetornoTransacao default, so the CNF is sent
                        // unless the parsed response set another status. When there is no receipt,
                        // no confirmation is sent at all.
                        if (_retornoTransacao.StatusConfirmacao == Enumerados.StatusConfirmacao.RequerConfirmacao)
                        {
                            // RESP is emptied so that the status wait below sees only a status
                            // file produced after this CNF was written.
                            ArquivoHelper.ApagarDiretorio(_diretorioResposta);

                            _arquivoTrn = new StringBuilder();
                            _arquivoTrn.AppendLine("000-000 = CNF");
                            _arquivoTrn.AppendLine("001-000 = 0");

                            _arquivoTrn.AppendLine("010-000 = " + TextoHelper.Substring(_retornoTransacao.RedeArquirente, 0, 8));
                            // Values pass through ConversorHelper.String before being cut to 9 and
                            // 30 characters. No document number or NSU is sent in this CNF.
                            if (!string.IsNullOrWhiteSpace(_retornoTransacao.IDTransacaoCartao)) _arquivoTrn.AppendLine("013-000 = " + TextoHelper.Substring(ConversorHelper.String(_retornoTransacao.IDTransacaoCartao), 0, 9));
                            _arquivoTrn.AppendLine("027-000 = " + TextoHelper.Substring(ConversorHelper.String(_retornoTransacao.CodigoFinalizacaoTransacaoCartao), 0, 30));
                            if (_tipoTEF == Enumerados.TipoTEF.Sitef)
                            {
                                if (!string.IsNullOrEmpty(_informacoesSubAdquirenciaTEF))
                                {
                                    _arquivoTrn.AppendLine("565-006 = " + _informacoesSubAdquirenciaTEF);
                                    _arquivoTrn.AppendLine("565-007 = 1");
                                }
                                _arquivoTrn.AppendLine("565-008 = 1=" + _cnpjEmpresa.SomenteNumeros() + ";2=00000000000000");
                            }
                            _arquivoTrn.AppendLine("999-999 = 0");

                            ArquivoHelper.EscreveArquivo(_arquivoRequisicao, _arquivoTrn);
                            // Only the status file is awaited; any response to this CNF is not
                            // read.
                            VerificaArquivoStatusTransacao();
                        }
                    }
                }

                return _retorno;
            }
            catch (Exception ex)
            {
                // As in Venda, callers get a plain Exception carrying only the original message,
                // including status failures and timeouts.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Executa a função de cancelamento
        /// </summary>
        /// <param name="transacao"></param>
        /// <param name="mostrarMensagemOperador"></param>
        /// <returns></returns>
        public Entidades.Impressao Cancelamento(Cancelamento transacao, bool mostrarMensagemOperador = true)
        {
            // Builds a CNC request from the caller's Cancelamento data, then follows the same
            // receipt and confirmation steps as Administrativa. Its request is not copied to
            // history either.
            try
            {
                ArquivoHelper.ApagarArquivo(_arquivoResposta);

                StringBuilder _arquivoTrn = new StringBuilder();
                _arquivoTrn.AppendLine("000-000 = CNC");
                // For Sitef and Linx, field 002-000 is written with an empty value after the
                // random 001-000. Other types send only 001-000 = 0.
                if (_tipoTEF == Enumerados.TipoTEF.Sitef || _tipoTEF == Enumerados.TipoTEF.Linx)
                {
                    _arquivoTrn.AppendLine("001-000 = " + TextoHelper.Substring(new Random().Next(9999).ToString(), 0, 10));
                    _arquivoTrn.AppendLine("002-000 = " + string.Empty);
                }
                else
                {
                    _arquivoTrn.AppendLine("001-000 = 0");
                }
                // The amount uses two decimals as in a sale. The network is cut to 8 characters
                // and the NSU is sent whole.
                _arquivoTrn.AppendLine("003-000 = " + FormatHelper.ValorDecimalToString(transacao.Valor, 2, '\0'));
                _arquivoTrn.AppendLine("004-000 = 0");
                _arquivoTrn.AppendLine("010-000 = " + TextoHelper.Substring(transacao.RedeAdquirente, 0, 8));
                _arquivoTrn.AppendLine("012-000 = " + transacao.NSUCartao);
                // Data (ddmmaaaa) and Hora (HHmmss) pass through SomenteNumeros before being
                // written.
                _arquivoTrn.AppendLine("022-000 = " + transacao.Data.SomenteNumeros());
                _arquivoTrn.AppendLine("023-000 = " + transacao.Hora.SomenteNumeros());
                if (_tipoTEF == Enumerados.TipoTEF.Sitef)
                {
                    if (!string.IsNullOrEmpty(_informacoesSubAdquirenciaTEF))
                    {
                        _arquivoTrn.AppendLine("565-006 = " + _informacoesSubAdquirenciaTEF);
                        _arquivoTrn.AppendLine("565-007 = 1");
                    }
                    _arquivoTrn.AppendLine("565-008 = 1=" + _cnpjEmpresa.SomenteNumeros() + ";2=00000000000000");
                }
                _arquivoTrn.AppendLine("999-999 = 0");

                // Gravar arquivo e aguardar resposta
                ArquivoHelper.EscreveArquivo(_arquivoRequisicao, _arquivoTrn);
                VerificaArquivoStatusTransacao();

                Entidades.Impressao _retorno = null;
                // Ler retorno TEF
                if (VerificaArquivoRetornoTransacao())
                {
                    ArquivoResposta _leitorResposta = new ArquivoResposta(_arquivoResposta, _tipoTEF);
                    RetornoTransacao _retornoTransacao = _leitorResposta.LerArquivo();
                    if (!_retornoTransacao.Status.Equals("0")) throw new Exception(string.Format("{0} - {1}", _retornoTransacao.Status, _retornoTransacao.MensagemOperador));

                    if (mostrarMensagemOperador)
                        MessageBox.Show(_retornoTransacao.MensagemOperador, "Sucesso!", MessageBoxButtons.OK, MessageBoxIcon.None);

                    // Same rule as in Administrativa: _imprimir true means there is no receipt,
                    // and the method then returns null without sending a CNF.
                    bool _imprimir = false;
                    if (_tipoTEF == Enumerados.TipoTEF.Linx)
                    {
                        if (_retornoTransacao.TamanhoViaCliente == 0 && _retornoTransacao.TamanhoViaEstabelecimento == 0)
                            _imprimir = true;
                    }
                    else
                    {
                        if (_retornoTransacao.ViasComprovante == 0)
                        {
                            _imprimir = true;
                        }
                        else if (_retornoTransacao.ViasComprovante == null)
                        {
                            if (_retornoTransacao.TamanhoViaUnica == 0) _imprimir = true;
                        }
                    }
                    if (!_imprimir)
                    {
                        _retorno = new Impressao().MontarImpresao(ref _retornoTransacao);

                        if (_retornoTransacao.StatusConfirmacao == Enumerados.StatusConfirmacao.RequerConfirmacao)
                        {
                            ArquivoHelper.ApagarDiretorio(_diretorioResposta);

                            _arquivoTrn = new StringBuilder();
                            _arquivoTrn.AppendLine("000-000 = CNF");
                            // This CNF repeats the cancellation's 001-000 and 002-000 pattern. The
                            // NSU is added only for Linx, unlike ConfirmacaoVenda, which also
                            // sends it for Auttar_Getnet.
                            if (_tipoTEF == Enumerados.TipoTEF.Sitef || _tipoTEF == Enumerados.TipoTEF.Linx)
                            {
                                _arquivoTrn.AppendLine("001-000 = " + TextoHelper.Substring(new Random().Next(9999).ToString(), 0, 10));
                                _arquivoTrn.AppendLine("002-000 = " + string.Empty);
                            }
                            else
                            {
                                _arquivoTrn.AppendLine("001-000 = 0");
                            }

                            _arquivoTrn.AppendLine("010-000 = " + TextoHelper.Substring(_retornoTransacao.RedeArquirente, 0, 8));
                            if (_tipoTEF == Enumerados.TipoTEF.Linx)
                                _arquivoTrn.AppendLine("012-000 = " + _retornoTransacao.NSUCartao);
                            if (!string.IsNullOrWhiteSpace(_retornoTransacao.IDTransacaoCartao)) _arquivoTrn.AppendLine("013-000 = " + TextoHelper.Substring(ConversorHelper.String(_retornoTransacao.IDTransacaoCartao), 0, 9));
                            _arquivoTrn.AppendLine("027-000 = " + TextoHelper.Substring(ConversorHelper.String(_retornoTransacao.CodigoFinalizacaoTransacaoCartao), 0, 30));
                            if (_tipoTEF == Enumerados.TipoTEF.Sitef)
                            {
                                if (!string.IsNullOrEmpty(_informacoesSubAdquirenciaTEF))
                                {
                                    _arquivoTrn.AppendLine("565-006 = " + _informacoesSubAdquirenciaTEF);
                                    _arquivoTrn.AppendLine("565-007 = 1");
                                }
                                _arquivoTrn.AppendLine("565-008 = 1=" + _cnpjEmpresa.SomenteNumeros() + ";2=00000000000000");
                            }
                            _arquivoTrn.AppendLine("999-999 = 0");

                            ArquivoHelper.EscreveArquivo(_arquivoRequisicao, _arquivoTrn);
                            VerificaArquivoStatusTransacao();
                        }
                    }
                }

                return _retorno;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Blocks the calling thread, checking every 250 ms until RESP\IntPos.001 exists. It has no
        /// timeout of its own and returns true once the file is there.
        /// </summary>
        private bool VerificaArquivoRetornoTransacao()
        {
            bool _concluido = false;
            while (!_concluido)
            {
                if (File.Exists(_arquivoResposta))
                {
                    _concluido = true;
                }
                else
                {
                    Thread.Sleep(250);
                }
            }
            return _concluido;
        }

        /// <summary>
        /// Waits about 7 seconds for IntPos.STS, checking at once and then every 250 ms, roughly 28
        /// checks. Finding the file deletes it, so the next exchange waits for a new one. Timing
        /// out deletes the pending request from REQ before throwing "TEF não responde.".
        /// </summary>
        private void VerificaArquivoStatusTransacao()
        {
            bool _concluido = false;
            DateTime _timeInicial = DateTime.Now;
            // _timeFinal is refreshed at the top of each pass and Thread.Sleep runs as the loop
            // step, so the first check happens without delay.
            for (var _timeFinal = _timeInicial; _timeFinal < _timeInicial.AddSeconds(7); Thread.Sleep(250))
            {
                _timeFinal = DateTime.Now;
                if (File.Exists(_arquivoStatus))
                {
                    _concluido = true;
                    ArquivoHelper.ApagarArquivo(_arquivoStatus);
                    break;
                }
            }
            if (!_concluido)
            {
                ArquivoHelper.ApagarArquivo(_arquivoRequisicao);
                throw new Exception("TEF não responde.");
            }
        }

    }
}
