/*
 * Sends e-mails about fiscal notes: the issuance notice with its XML and PDF files, bank slips and
 * extra attachments; a cancellation notice; and PDF attachments for automatic routines. Enviar and
 * EnviarCancelamento both load a flattened Nota through PopulaNota and check the note model and an
 * environment value. They then build the subject, HTML body and attachment list through
 * RetornaAssuntoEmail, RetornaTextoEmail and RetornaAnexosEletronicos before passing them to
 * Email.Email. The DataBaseEntities context is used for every query and for saving the send status
 * of the note and its slip titles. Attachment paths are derived from the emission date, and files
 * that do not exist on disk are left out without error.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Email;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.NFS_e;
using Jalritor.NF_e;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Email;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota
{
    using ConversorHelper = Evvavex.Util.ConversorHelper;

    public partial class EmailNota
    {
        /// <summary>
        /// Context used by every query and save in this class; it comes from the caller or is
        /// created in the constructor, and its session user supplies the client code.
        /// </summary>
        private DataBaseEntities db;

        /// <summary>
        /// Path helper for the session user's client code, created once when the object is built.
        /// </summary>
        private Util.UI.PathCliente pathCliente;

        /// <summary>
        /// Passing a context lets the status updates saved by Enviar go through the caller's own
        /// context; with no argument a new one is opened here.
        /// </summary>
        public EmailNota(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;

            // Reads SessionUser.CodigoCliente from whichever context was chosen, so construction
            // depends on that context exposing a session user.
            pathCliente = new PathCliente(this.db.SessionUser.CodigoCliente);
            
        }

        #region Classes
        /// <summary>
        /// Flat view of one note with its company, customer, carrier and environment data;
        /// PopulaNota fills it, and the subject, body and attachment builders read it.
        /// </summary>
        private class Nota
        {
            public DateTime DataEmissao { get; set; }
            /// <summary>
            /// Compared with "55", "59", "65" and "NFS" to choose the subject wording, body
            /// sections, environment check and file locations.
            /// </summary>
            public string Modelo { get; set; }
            public long NumeroNota { get; set; }
            /// <summary>
            /// Access key used as the base name of the NF-e, NFC-e and CF-e files and shown in the
            /// body for models other than NFS.
            /// </summary>
            public string NFeId { get; set; }
            /// <summary>
            /// Service note identifier used in NFS-e file names, in the subject and in the body.
            /// </summary>
            public string NFSeId { get; set; }
            public string Cliente { get; set; }
            public string EmailCliente { get; set; }
            public string Empresa { get; set; }
            public int CodEmpresas { get; set; }
            /// <summary>
            /// Enviar continues only when the relevant value is 1; NFS is checked against
            /// TipoAmbienteNFSE, every other model against TipoAmbienteNFE.
            /// </summary>
            public int TipoAmbienteNFE { get; set; }
            public int TipoAmbienteNFSE { get; set; }
            public string Transportador { get; set; }
            /// <summary>
            /// A non-blank value triggers a second, separate e-mail to the carrier at the end of
            /// Enviar.
            /// </summary>
            public string EmailTransportador { get; set; }
            public string MensagemRastreamento { get; set; }
            public int? CodContratosModelos { get; set; }
            /// <summary>
            /// Compared with one fixed city code to choose between the RPS and NFS-e labels in the
            /// body.
            /// </summary>
            public string CodCidadeIBGE { get; set; }
            public int? CodCartaCorrecao { get; set; }
            public string CNPJEmpresa { get; set; }
            public string Serie { get; set; }
            public string CPFCNPJCliente { get; set; }
            public NF_e.Entidade.NFe Object { get; set; }
            /// <summary>
            /// Enviar sets this to 1 after a send that included the customer; EnviarCancelamento
            /// writes to the customer only when it is 1.
            /// </summary>
            public int? EmailEnviado { get; set; }
            public decimal ValorContabil { get; set; }
            /// <summary>
            /// Lets Enviar go on even when the caller passed enviarEmail false or the customer has
            /// no address; the copy address then carries the message.
            /// </summary>
            public bool SempreEnviarEmail { get; set; }
            /// <summary>
            /// When true, Enviar returns without sending anything, whatever the other flags say.
            /// </summary>
            public bool NaturezaNaoEnviaEmail { get; set; }
        }

        /// <summary>
        /// One slip title of the note with the payment intermediary of its bank; the bank comes
        /// from a left join, so the intermediary is null when no bank matches.
        /// </summary>
        private class Boletos
        {
            /// <summary>
            /// For PulsarPay slips this value becomes a link target in the body; for other slips it
            /// is mapped through the server to a local PDF to attach.
            /// </summary>
            public string ArquivoBoletoPDF { get; set; }
            public string Numero { get; set; }
            public int? Sequencia { get; set; }
            public TipoDeIntermediadorPagamento? IntermediadorPagamento { get; set; }
        }
        /// <summary>
        /// Projection for the note's attachment description; inside this class its name hides
        /// Util.UI.Email.AnexoEmail, which is why that type is written fully qualified everywhere.
        /// </summary>
        private class AnexoEmail
        {
            public string ArquivoAnexoEmailDescricao { get; set; }
        }
        #endregion

        #region Internos

        /// <summary>
        /// Sends the issuance e-mail to the customer and the configured copy address, records the
        /// outcome on the note and its slip titles, then optionally e-mails the carrier.
        /// OutrosAnexos maps tag keys to attachment objects, and TextoAdicionalEmail is appended to
        /// the body after the attachment list.
        /// </summary>
        public void Enviar(int CodNota, bool enviarEmail, string TextoAdicionalEmail = "", Dictionary<string, object> OutrosAnexos = null)
        {
            Nota nota = PopulaNota(CodNota);

            // A null result from PopulaNota means the code does not match a note, and it is
            // reported as a business error.
            if (nota == null)
                throw new RegraDeNegocioException("Nota não localizada para fazer o envio do e-mail.");

            // With enviarEmail false the method still continues when SempreEnviarEmail is set; the
            // customer is then left out of the recipients further down and only the copy address
            // receives the message.
            if (!enviarEmail && !nota.SempreEnviarEmail)
                return;

            // Because & binds tighter than ||, this reads as (no customer address and not
            // always-send) or the operation nature blocks e-mail, so the nature flag alone stops
            // the send even when an address exists.
            if (string.IsNullOrEmpty(nota.EmailCliente) & nota.SempreEnviarEmail == false || nota.NaturezaNaoEnviaEmail == true)
                return;

            
            // CF-e ("59") and any unlisted model are checked against the NF-e environment, and NFS
            // against the NFS-e one; anything other than 1 ends the method silently.
            if (nota.Modelo.Equals("59"))
            {
                if (nota.TipoAmbienteNFE != 1)
                    return;
            }
            else if (nota.Modelo.Equals("NFS"))
            {
                if (nota.TipoAmbienteNFSE != 1)
                    return;
            }
            else
            {
                if (nota.TipoAmbienteNFE != 1)
                    return;
            }
            string assuntoEmail = RetornaAssuntoEmail(nota.Modelo, nota);
            string textoEmail = RetornaTextoEmail(nota.Modelo, nota);
            // Electronic files of the note; this list later also receives the DanfeNFCe and CFe
            // extras and is the set the carrier gets.
            List<Util.UI.Email.AnexoEmail> anexos = RetornaAnexosEletronicos(nota.Modelo, nota);

            // Customer attachment set: it starts as a copy of the electronic files, then gains the
            // slip PDFs and every extra attachment, while anexos stays limited to what the carrier
            // receives.
            List<Util.UI.Email.AnexoEmail> anexosRar = new List<Util.UI.Email.AnexoEmail>();
            anexosRar.AddRange(anexos);
            // Becomes true once a slip PDF is attached; together with textoBoleto it decides
            // whether the slip titles are flagged as e-mailed.
            bool enviaArquivoCompactado = false;
            string textoBoleto = string.Empty;
            #region Boletos
            // Reads only titles of this note with Boleto == 2, joining each to its bank to learn
            // the payment intermediary.
            List<Boletos> listBoletos = (from tit in db.TAB_FinanceiroTitulos
                                                         from bco in db.TAB_Bancos.Where(x => tit.CodBancos == x.Cod).DefaultIfEmpty()
                                                         where tit.CodNotas == CodNota && tit.Boleto == 2
                                                         select new Boletos
                                                         {
                                                             ArquivoBoletoPDF = tit.ArquivoBoletoPDF,
                                                             Numero = tit.Numero,
                                                             Sequencia = tit.Sequencia,
                                                             IntermediadorPagamento = bco.IntermediadorPagamento
                                                         }).ToList();

            if (listBoletos.Count > 0)
            {
                // Set to true as soon as any slip has a blank stored path; the loop stops there
                // and the whole slip section is dropped after the loop.
                bool temArquivo = false;
                List<Util.UI.Email.AnexoEmail> anexosBoleto = new List<Util.UI.Email.AnexoEmail>();
                foreach (var boletos in listBoletos)
                {
                    if (string.IsNullOrWhiteSpace(boletos.ArquivoBoletoPDF))
                    {
                        temArquivo = true;
                        break;
                    }
                    // PulsarPay slips are not attached; each one becomes a list item with a bold
                    // link labelled number-sequence and a styled "Visualizar Boleto" button, both
                    // pointing at the stored address.
                    if (EnumHelper.RetornaEnum<TipoDeIntermediadorPagamento>(ConversorHelper.Int(boletos.IntermediadorPagamento)) == TipoDeIntermediadorPagamento.PulsarPay)
                    {
                        // The opening list tag is written only once, before the first PulsarPay
                        // item; the closing tag is added after the loop.
                        if (string.IsNullOrEmpty(textoBoleto))
                        {
                            textoBoleto = @"<ul style=""margin-top:0!important;"">";
                        }
                        var style = string.Format("border-radius: 3px; -moz-border-radius: 3px; -webkit-border-radius: 3px; padding: 8px 15px; border: 1px solid #1a4e1f; background: #246b2a; color: #ffffff; text-decoration: none; display: inline-block; margin-bottom: 3px; margin-left: 10px;");

                        textoBoleto += string.Format(@" <li> <b>Boleto:</b> <a href='{0}' style='font-weight: bold;' target=""_blank"">{1}-{2}</ a > ", boletos.ArquivoBoletoPDF, boletos.Numero, boletos.Sequencia);
                        textoBoleto += string.Format(@" <a href='{0}' style='{1}' target=""_blank"">{2}</a></li>", boletos.ArquivoBoletoPDF, style, "Visualizar Boleto");
                    }
                    else
                    {
                        // Any other slip is looked up on the server's disk through
                        // HttpContext.Current, so this branch relies on running inside a web
                        // request.
                        string nomeArquivo = HttpContext.Current.Server.MapPath(boletos.ArquivoBoletoPDF);
                        if (System.IO.File.Exists(nomeArquivo))
                        {
                            // Two titles pointing at the same mapped file attach it only once.
                            if (anexosBoleto.Where(x => x.Anexo.Equals(nomeArquivo)).Count() == 0)
                            {
                                anexosBoleto.Add(new Util.UI.Email.AnexoEmail(nomeArquivo));
                                enviaArquivoCompactado = true;
                            }
                        }
                    }
                }
                if (!string.IsNullOrEmpty(textoBoleto))
                    textoBoleto += @"</ul>";
                // A single slip without a stored path cancels every slip: links, attachments and
                // the list are cleared, so neither the body nor the status update below mention
                // slips.
                if (temArquivo)
                {
                    textoBoleto = string.Empty;
                    listBoletos.Clear();
                    anexosBoleto.Clear();
                    enviaArquivoCompactado = false;

                }
                else
                {
                    // Slip PDFs go only to the customer set, never to the carrier list.
                    anexosRar.AddRange(anexosBoleto);
                }
                // With links, the body gets a "Boletos" heading followed by the list; with only
                // attached PDFs, it gets the "Boletos (pdf)" heading alone.
                if(listBoletos.Count > 0 && !string.IsNullOrEmpty(textoBoleto))
                {
                    textoEmail += @"<br/><B> - Boletos</B>";
                    textoEmail += textoBoleto;

                }
                else if(listBoletos.Count>0)
                    textoEmail += @"<br/><B> - Boletos (pdf)</B>";
            }

            #endregion




            #region Outros Anexos

            // A null dictionary is replaced by an empty one, so each key check below simply finds
            // nothing.
            if (OutrosAnexos == null)
                OutrosAnexos = new Dictionary<string, object>();

            // DanfeNFCe and CFe are added to both lists, so the carrier receives them too; every
            // other tag below reaches only the customer.
            if (OutrosAnexos.Where(x => x.Key == "DanfeNFCe").Count() > 0)
            {
                var cupom = RetornaAnexo(OutrosAnexos, "DanfeNFCe");
                anexos.AddRange(cupom);
                anexosRar.AddRange(cupom);
            }

            if (OutrosAnexos.Where(x => x.Key == "CFe").Count() > 0)
            {
                var cFe = RetornaAnexo(OutrosAnexos, "CFe");
                anexos.AddRange(cFe);
                anexosRar.AddRange(cFe);
            }
            // Key checks mix exact match and substring, but RetornaAnexo always collects each
            // value whose key contains the tag, so keys such as Romaneio1 and Romaneio2 are all
            // attached under one heading.
            if (OutrosAnexos.Where(x => x.Key.Contains("Romaneio")).Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "Romaneio"));
                textoEmail += @"<br><B> - Romaneios (PDF)</B>";
            }

            if (OutrosAnexos.Where(x => x.Key == "OrdemEntrega").Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "OrdemEntrega"));
                textoEmail += @"<br><B> - Ordem de Entrega (PDF)</B>";
            }
            // RegraICMS files are attached without adding a line to the body's attachment list.
            if (OutrosAnexos.Where(x => x.Key.Contains("RegraICMS")).Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "RegraICMS"));
            }
            if (OutrosAnexos.Where(x => x.Key.Contains("CartaCorrecao")).Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "CartaCorrecao"));
                textoEmail += @"<br><B> - Carta Correção (PDF e XML)</B>";
            }
            if (OutrosAnexos.Where(x => x.Key == "DocumentoAuxiliar").Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "DocumentoAuxiliar"));
                textoEmail += @"<br><B> - Documento Auxiliar (PDF)</B>";
            }
            if (OutrosAnexos.Where(x => x.Key.Contains("RelatorioPersonalizado")).Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "RelatorioPersonalizado"));
                textoEmail += @"<br><B> - Relatório Personalizado (PDF)</B>";
            }
            if (OutrosAnexos.Where(x => x.Key == "OS").Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "OS"));
                textoEmail += @"<br><B> - Ordem de Serviço (PDF)</B>";
            }
            if (OutrosAnexos.Where(x => x.Key == "Recibo").Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "Recibo"));
                textoEmail += @"<br><B> - Recibo (PDF)</B>";
            }
            // The note code is passed so the description stored on the note can be used as the
            // attachment's display name.
            if (OutrosAnexos.Where(x => x.Key == "AnexoEmail").Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "AnexoEmail", CodNota));
            }


            //Adição do arquivo de regra de emissão de documentos quando existir.
            if (OutrosAnexos.Where(x => x.Key.Contains("ArquivoRegrasEnvioDocumentos")).Count() > 0)
            {
                anexosRar.AddRange(RetornaAnexo(OutrosAnexos, "ArquivoRegrasEnvioDocumentos"));
            }
            #endregion

            // Extra caller text follows the attachment headings and any slip list.
            if(!string.IsNullOrWhiteSpace(TextoAdicionalEmail))
                textoEmail += TextoAdicionalEmail;

            string confirmarLeituraEmail = string.Empty;
            // The read-confirmation link is built only when an external system address is
            // configured; otherwise an empty string is passed to the sender.
            string enderecoPortalNFECFe = db.ConfGeral.EnderecoExternoSistema;
            if (!string.IsNullOrEmpty(enderecoPortalNFECFe))
            {
                confirmarLeituraEmail += "<br><font face='Verdana' size='3' color='#0066FF'><b>";
                // The Nota parameter is the code padded to eight digits followed by the digits of
                // its Calculo_DV10 result; for CodNota 123 it starts with 00000123 and then that
                // check value.
                confirmarLeituraEmail += "<a href='" + enderecoPortalNFECFe + "/CD_ConfirmacaoEmail.aspx?Nota=" + ConversorHelper.Int(CodNota).ToString("00000000") + TextoHelper.SomenteNumeros(BancoHelper.Calculo_DV10(ConversorHelper.Int(CodNota).ToString("00000000")).ToString()) + "' target='_blank'>Por gentileza, confirme o recebimento do email clicando Aqui</a></b></font>";
            }

            // Settings come from the default e-mail configuration of the note's company;
            // EmailCopia and the sender are read from it.
            Email.Email email = new Email.Email(db, Email.Email.OrigemConfiguracao.EmailPadrao, nota.CodEmpresas);

            // Nothing is sent or recorded when there is neither a customer address nor a copy
            // address.
            if (!string.IsNullOrEmpty(nota.EmailCliente) || !string.IsNullOrWhiteSpace(email.ConfiguracaoEmail.EmailCopia))
            {
                // Tracked note entity that receives either the sent flag or the error message
                // before the single save below.
                TAB_Notas tabnota = this.db.TAB_Notas.Find(CodNota);

                try
                {
                    List<DestinatarioEmail> destinatariosNota = new List<DestinatarioEmail>();

                    // The customer is added only when the caller asked to send; a note sent only
                    // because of SempreEnviarEmail goes to the copy address alone.
                    if (!string.IsNullOrEmpty(nota.EmailCliente) & enviarEmail)
                        destinatariosNota.Add(new DestinatarioEmail(nota.EmailCliente));

                    if (!string.IsNullOrWhiteSpace(email.ConfiguracaoEmail.EmailCopia))
                        destinatariosNota.Add(new DestinatarioEmail(email.ConfiguracaoEmail.EmailCopia, TipoDestinatario.CopiaPara));

                    // The customer set is sent with the confirmation link as its own argument.
                    email.EnviarEmail(assuntoEmail, destinatariosNota, string.Empty, textoEmail, confirmarLeituraEmail, anexosRar);
                    // Status flags are written only for a send that included the customer.
                    if (!string.IsNullOrEmpty(nota.EmailCliente) && enviarEmail)
                    {
                        tabnota.EmailEnviado = 1;
                        // Titles are flagged only when the e-mail carried slip content, either
                        // PulsarPay links or attached PDFs.
                        if (listBoletos.Count > 0 && (!string.IsNullOrEmpty(textoBoleto) || enviaArquivoCompactado))
                        {
                            // Titles are re-read by key and loaded one by one through Find, so
                            // each one is tracked by the context before it is marked modified.
                            List<int> codFinanceiro = (this.db.TAB_FinanceiroTitulos.Where(x => x.CodNotas == tabnota.Cod && x.Boleto == 2)).Select(x => x.Cod).ToList();
                            foreach (int item in codFinanceiro)
                            {
                                TAB_FinanceiroTitulos tit = db.TAB_FinanceiroTitulos.Find(item);
                                tit.EmailEnviado = true;
                                tit.MensagemErroEnvioEmail = string.Empty;
                                db.Entry(tit).State = EntityState.Modified;
                            }

                        }
                    }
                }
                catch (RegraDeNegocioException ex)
                {
                    // Only RegraDeNegocioException is handled: its message is stored on the note
                    // and, when slips were included, on each title, which is marked as not sent.
                    // Any other exception leaves the method without saving.
                    tabnota.MensagemErroEnvioEmail = ex.Message;
                    if (listBoletos.Count > 0 && (!string.IsNullOrEmpty(textoBoleto) || enviaArquivoCompactado))
                    {
                        List<int> codFinanceiro = (this.db.TAB_FinanceiroTitulos.Where(x => x.CodNotas == tabnota.Cod && x.Boleto == 2)).Select(x => x.Cod).ToList();
                        foreach (int item in codFinanceiro)
                        {
                            TAB_FinanceiroTitulos tit = db.TAB_FinanceiroTitulos.Find(item);
                            tit.EmailEnviado = false;
                            tit.MensagemErroEnvioEmail = ex.Message;
                            db.Entry(tit).State = EntityState.Modified;
                        }

                    }
                }

                // Saved in both the success path and the handled-failure path.
                this.db.Entry(tabnota).State = EntityState.Modified;
                this.db.SaveChanges();
            }

            // The carrier e-mail needs both an address and the global EnviarEmailNfTransportador
            // flag equal to 1; it runs even when the customer block above was skipped.
            if (!string.IsNullOrWhiteSpace(nota.EmailTransportador) && this.db.ConfGeral.EnviarEmailNfTransportador == 1)
            {
                // The body is rebuilt in the third-party form, which names the customer and leaves
                // out the access key, recipient data and customer-facing introduction.
                textoEmail = RetornaTextoEmail(nota.Modelo, nota, false, true);
                try
                {
                    // The carrier gets anexos without the slips or other extras, and a
                    // RegraDeNegocioException here is discarded, so the status already saved for
                    // the customer stays as it is.
                    email.EnviarEmail(assuntoEmail, new DestinatarioEmail(nota.EmailTransportador), string.Empty, textoEmail, anexos);
                }
                catch (RegraDeNegocioException)
                {

                }
            }
        }

        /// <summary>
        /// Wraps every value whose key contains tipoDocumento as an attachment with an empty
        /// display name, except for AnexoEmail, which uses the description stored on note codNota.
        /// No matching key returns an empty list.
        /// </summary>
        private List<Util.UI.Email.AnexoEmail> RetornaAnexo(Dictionary<string, object> anexos, string tipoDocumento, int codNota = 0)
        {
            List<Util.UI.Email.AnexoEmail> anexosSaida = new List<Util.UI.Email.AnexoEmail>();

            List<object> outrosAnexos = anexos.Where(x => x.Key.Contains(tipoDocumento)).Select(x => x.Value).ToList();

            foreach (var anexo in outrosAnexos)
            {
                if (tipoDocumento == "AnexoEmail")
                {
                    // This query runs once for each matching value and reads the description of
                    // the note given by codNota.
                    var anexoEmailDescricao = db.TAB_Notas.Where(nt => nt.Cod == codNota).Select(nt => new AnexoEmail
                    {
                        ArquivoAnexoEmailDescricao = nt.ArquivoAnexoEmailDescricao
                    }).FirstOrDefault();

                    anexosSaida.Add(new Util.UI.Email.AnexoEmail(anexo, anexoEmailDescricao.ArquivoAnexoEmailDescricao));
                }
                else
                    anexosSaida.Add(new Util.UI.Email.AnexoEmail(anexo, ""));
            }


            return anexosSaida;
        }

        /// <summary>
        /// Subject for issuance or cancellation; for model "55", number 1520 and issuer X it gives
        /// "Aviso de Emissão de Nota Fiscal: 1520 - X".
        /// </summary>
        private string RetornaAssuntoEmail(string modelo, Nota nota, bool cancelamento = false)
        {
            string assunto = string.Empty;

            if (!cancelamento)
                assunto = "Aviso de Emissão de Nota Fiscal";
            else
                assunto = "Aviso de Cancelamento de Nota Fiscal";

            // NFC-e subjects become "... de Consumidor: number - issuer".
            if (modelo.Equals("65"))
                assunto += " de Consumidor";

            // NFS subjects carry both identifiers, such as "Aviso de Emissão de Nota Fiscal de
            // Serviço: Nota: 77 RPS: 12 de X".
            if (modelo.Equals("NFS"))
            {
                assunto += " de Serviço";
                assunto = string.Format("{0}: Nota: {1} RPS: {2} de {3}", assunto, nota.NFSeId, nota.NumeroNota, nota.Empresa);
            }
            else
                assunto = string.Format("{0}: {1} - {2}", assunto, nota.NumeroNota, nota.Empresa);

            return assunto;
        }

        /// <summary>
        /// Returns the cancellation text when cancelamento is set; otherwise builds the issuance
        /// HTML body. outrosDestinatarios switches to the third-party wording used for the carrier.
        /// </summary>
        private string RetornaTextoEmail(string modelo, Nota nota, bool cancelamento = false, bool outrosDestinatarios = false)
        {
            if (cancelamento)
            {
                return RetornaTextoEmailCancelamento(modelo, nota);
            }
            else
            {
                // This Email instance is used only to read the company's closing message at the
                // end of the body.
                Email.Email email = new Email.Email(db, Email.Email.OrigemConfiguracao.EmailPadrao, nota.CodEmpresas);

                string textoEmail = string.Empty;

                // Greeting by current server hour: 5 to 11 gives Bom dia, 12 to 17 Boa tarde, and
                // 0 to 4 or 18 to 23 keep Boa Noite; at 04h the text stays Boa Noite.
                textoEmail = "<B>Boa Noite</B> ";
                int hora = ConversorHelper.Int(DateTime.Now.ToString("HH"));
                if (hora > 4 && hora < 12)
                    textoEmail = "<B>Bom dia</B> ";
                if (hora >= 12 && hora < 18)
                    textoEmail = "<B>Boa tarde</B> ";

                // Qualifier for the introduction sentence; it stays empty for "55" and "59".
                string tipoNota = string.Empty;
                
                if (modelo.Equals("65"))
                    tipoNota = "de consumidor";
                else if(modelo.Equals("NFS"))
                    tipoNota = "de serviço";
                
                if (outrosDestinatarios)
                    textoEmail += string.Format("<br> Você está recebendo os arquivos referente ao cliente {0}", nota.Cliente);
                else
                {
                    textoEmail += @"<br/>";
                    textoEmail += string.Format(@"<br/> Você está recebendo os arquivos em anexo sobre a nota fiscal {0} emitida por: ", tipoNota);
                    textoEmail += @"<br/>";                    
                }

                textoEmail += string.Format(@"<br/> Emitente:        <B>{0}</B>", nota.Empresa);

                // The issuer's CPF/CNPJ line is omitted for service notes.
                if (!modelo.Equals("NFS"))
                    textoEmail += string.Format(@"<br/> CPF/CNPJ:        <B>{0}</B>", FormatHelper.CPF_CNPJ(nota.CNPJEmpresa));

                if (modelo.Equals("NFS"))
                {
                    // Only for this one city code is the second number labelled RPS; other cities
                    // label it NFS-e.
                    if (nota.CodCidadeIBGE == ConversorHelper.String(4309407))
                        textoEmail += string.Format(@"<br> Nota Fiscal Número de Serviço:{0}, RPS:{1}", nota.NFSeId, nota.NumeroNota);
                    else
                        textoEmail += string.Format(@"<br> Nota Fiscal Número de Serviço:{0}, NFS-e:{1}", nota.NFSeId, nota.NumeroNota);
                }
                else
                {
                    // tipoNota is reused as the line label; for "59" it stays empty, so those
                    // lines start with just "Número" and "Série".
                    if (modelo.Equals("55"))
                        tipoNota = "NFe";
                    else if (modelo.Equals("65"))
                        tipoNota = "NFCe";
                    textoEmail += string.Format(@"<br/> {0} Número:      <B>{1}</B>", tipoNota, nota.NumeroNota);
                    textoEmail += string.Format(@"<br/> {0} Série:       <B>{1}</B>", tipoNota, nota.Serie);
                }

                textoEmail += string.Format(@"<br/> Data de Emissão: <B>{0}</B>", nota.DataEmissao.ToString("dd/MM/yyyy"));

                // Access key and recipient lines appear only in the customer version; the
                // recipient block is added only for "55".
                if (!outrosDestinatarios)
                {
                    if (!modelo.Equals("NFS"))
                    {
                        textoEmail += string.Format(@" <br/> Chave de Acesso: <B>{0}</B>", nota.NFeId);
                        textoEmail += @"<br/>";
                        if (modelo.Equals("55"))
                        {
                            textoEmail += string.Format(@"<br/> Destinatário:    <B>{0}</B>", nota.Cliente);
                            textoEmail += string.Format(@"<br/> CPF/CNPJ:        <B>{0}</B>", nota.CPFCNPJCliente);
                        }
                    }
                }
                // The total uses ValorContabil formatted by FormatHelper.Valor with an R$ prefix.
                textoEmail += string.Format(@"<br/> Valor total:         <B>R$ {0}</B>", FormatHelper.Valor(nota.ValorContabil));
                if (!string.IsNullOrEmpty(nota.MensagemRastreamento))
                    textoEmail += string.Format(@"<br> <B> Rastreamento: </B> [{0}]", nota.MensagemRastreamento);


                textoEmail += @"<br/>";
                textoEmail += @"<br/> Arquivos em anexo:";
                // The attachment headings depend only on the model, not on whether the files were
                // found on disk; "59" lists none here.
                if (modelo.Equals("NFS"))
                    textoEmail += @"<br/><B> - Danfse (pdf)</B>";
                if (modelo.Equals("55"))
                    textoEmail += @"<br/><B> - Danfe (pdf)</B>";
                if (modelo.Equals("65"))
                    textoEmail += @"<br/><B> - Danfe NFC-e (pdf)</B>";
                if (modelo.Equals("NFS") || modelo.Equals("55") || modelo.Equals("65"))
                    textoEmail += @"<br/><B> - Arquivo de Distribuição (xml)</B>";

                // The configured closing message is appended after a blank line whenever it is not
                // the empty string.
                if (email.ConfiguracaoEmail.EmailMensagem != string.Empty)
                {
                    textoEmail += @"<br/><br/>";                    
                    textoEmail += email.ConfiguracaoEmail.EmailMensagem;
                }

                return textoEmail;
            }
        }

        /// <summary>
        /// Plain cancellation text: "55" and "65" greet the customer name, "NFS" greets the
        /// customer e-mail address, and any other model returns an empty string.
        /// </summary>
        private string RetornaTextoEmailCancelamento(string modelo, Nota nota)
        {
            string textoEmail = string.Empty;

            // The NFC-e variant inserts "de consumidor" into the sentence; both models then list
            // the number and emission date.
            if (modelo.Equals("55") || modelo.Equals("65"))
            {
                textoEmail = "Olá " + nota.Cliente;
                textoEmail += @"<br> Este é um aviso de CANCELAMENTO da nota fiscal";
                if (modelo.Equals("65"))
                    textoEmail += @" de consumidor ";
                textoEmail += @" emitida por ";
                textoEmail += nota.Empresa;
                textoEmail += @"<br> Dados da Nota Fiscal: ";
                textoEmail = textoEmail + @"<br> Nota Fiscal Número: " + nota.NumeroNota.ToString();
                textoEmail = textoEmail + @"<br> Data de Emissão: " + nota.DataEmissao.ToString("dd/MM/yyyy");
            }
            else if (modelo.Equals("NFS"))
            {
                textoEmail = "Olá " + nota.EmailCliente;
                textoEmail += @"<br> Este é um aviso de CANCELAMENTO da nota fiscal de serviço emitida por ";
                textoEmail += nota.Empresa;
                textoEmail += @"<br> Dados da Nota Fiscal: ";
                textoEmail = textoEmail + @"<br> Nota Fiscal Número: " + nota.NumeroNota.ToString();
                textoEmail = textoEmail + @"<br> Data de Emissão: " + nota.DataEmissao.ToString("dd/MM/yyyy");
            }

            return textoEmail;
        }

        /// <summary>
        /// Builds the XML and PDF attachments of a note from folders derived from its emission
        /// date; cancelamento switches to the cancellation folders, and models without a case
        /// return an empty list.
        /// </summary>
        private List<Util.UI.Email.AnexoEmail> RetornaAnexosEletronicos(string modelo, Nota nota, bool cancelamento = false)
        {
            List<Util.UI.Email.AnexoEmail> anexos = new List<Util.UI.Email.AnexoEmail>();
            string arquivo_pdf = string.Empty;
            string arquivo_xml = string.Empty;
            Patch_Arquivos pathNFe = null;

            PathCliente pathCliente = new PathCliente(this.db.SessionUser.CodigoCliente);

            switch (modelo)
            {
                case "55":
                    if (!cancelamento)
                    {
                        pathNFe = new Patch_Arquivos(nota.DataEmissao, "");
                        // The NF-e XML name is the access key plus the description of the
                        // Autorizado prefix in the distribution folder; the DANFE PDF is named by
                        // the access key alone.
                        arquivo_xml = string.Format(@"{0}{1}.xml", nota.NFeId, EnumHelper.RetornaDescricaoDoEnumerado(Tipo_Prefixo_Arquivo_NFE.Autorizado, true));
                        arquivo_xml = string.Format(@"{0}\{1}", pathNFe.NFe_Distribuicao, arquivo_xml);
                        arquivo_pdf = string.Format(@"{0}\{1}.pdf", pathNFe.NFeDanfe_Patch, nota.NFeId);
                    }
                    else
                    {
                        pathNFe = new Patch_Arquivos(nota.DataEmissao, "");
                        // Cancelled NF-e sends only the cancellation XML; no PDF is attached.
                        arquivo_xml = string.Format(@"{0}{1}.xml", nota.NFeId, EnumHelper.RetornaDescricaoDoEnumerado(Tipo_Prefixo_Arquivo_NFE.Cancelamento, true));
                        arquivo_xml = string.Format(@"{0}\{1}", pathNFe.NFe_DistribuicaoCanceladas, arquivo_xml);
                    }
                    break;
                case "59":
                    if (!cancelamento)
                    {
                        pathNFe = new Patch_Arquivos(nota.DataEmissao, "");
                        // The CF-e name is "CFe" + access key + the dist_ prefix description, in
                        // the issued or cancelled CF-e folder; no PDF is attached in either case.
                        arquivo_xml = string.Format(@"{0}{1}{2}.xml", "CFe", nota.NFeId, EnumHelper.RetornaDescricaoDoEnumerado(Tipo_Prefixo_Arquivo_NFE.dist_, true));
                        arquivo_xml = string.Format(@"{0}\{1}", pathNFe.CFe_Distribuicao, arquivo_xml);
                    }
                    else
                    {
                        pathNFe = new Patch_Arquivos(nota.DataEmissao, "");
                        arquivo_xml = string.Format(@"{0}{1}{2}.xml", "CFe", nota.NFeId, EnumHelper.RetornaDescricaoDoEnumerado(Tipo_Prefixo_Arquivo_NFE.dist_, true));
                        arquivo_xml = string.Format(@"{0}\{1}", pathNFe.CFe_DistribuicaoCanceladas, arquivo_xml);

                    }
                    break;
                case "65":
                    if (!cancelamento)
                    {
                        pathNFe = new Patch_Arquivos(nota.DataEmissao, "");
                        // NFC-e attaches only its XML; its DANFE arrives through the DanfeNFCe
                        // extra in Enviar.
                        arquivo_xml = string.Format(@"{0}{1}.xml", nota.NFeId, EnumHelper.RetornaDescricaoDoEnumerado(Tipo_Prefixo_Arquivo_NFE.Autorizado, true));
                        arquivo_xml = string.Format(@"{0}\{1}", pathNFe.NFCe_Distribuicao, arquivo_xml);
                    }
                    else
                    {
                        pathNFe = new Patch_Arquivos(nota.DataEmissao, "");
                        arquivo_xml = string.Format(@"{0}{1}.xml", nota.NFeId, EnumHelper.RetornaDescricaoDoEnumerado(Tipo_Prefixo_Arquivo_NFE.Cancelamento, true));
                        arquivo_xml = string.Format(@"{0}\{1}", pathNFe.NFCe_DistribuicaoCanceladas, arquivo_xml);
                    }
                    break;
                case "NFS":
                    if (!cancelamento)
                    {
                        Path_Arquivos pathNfse = new Path_Arquivos(nota.DataEmissao, "");
                        // The NFS-e folders are joined without a separator, and the
                        // company-suffixed XML is tried first, falling back to nfse_{id}.xml.
                        arquivo_xml = string.Format(@"{0}nfse_{1}_{2}.xml", pathNfse.NFSe_Distribuicao, nota.NFSeId, nota.CodEmpresas);
                        if (!System.IO.File.Exists(arquivo_xml))
                            arquivo_xml = string.Format(@"{0}nfse_{1}.xml", pathNfse.NFSe_Distribuicao, nota.NFSeId);
                        // PDF search order: with NFSeId 77, NumeroNota 12 and company 3, it tries
                        // nfse_77_3, then rps_12_3, then nfse_77, then rps_12; if none exists the
                        // path fails the check below and no PDF is attached.
                        arquivo_pdf = string.Format(@"{0}nfse_{1}_{2}.pdf", pathNfse.NFSe_Danfe, nota.NFSeId, nota.CodEmpresas);
                        string arquivo_pdf_rps = string.Format(@"{0}rps_{1}_{2}.pdf", pathNfse.NFSe_Danfe, nota.NumeroNota, nota.CodEmpresas);
                        if (!System.IO.File.Exists(arquivo_pdf) && System.IO.File.Exists(arquivo_pdf_rps))
                        {
                            arquivo_pdf = arquivo_pdf_rps;
                        }
                        else if(!System.IO.File.Exists(arquivo_pdf))
                        {
                            arquivo_pdf = string.Format(@"{0}nfse_{1}.pdf", pathNfse.NFSe_Danfe, nota.NFSeId);
                            arquivo_pdf_rps = string.Format(@"{0}rps_{1}.pdf", pathNfse.NFSe_Danfe, nota.NumeroNota);
                            if (!System.IO.File.Exists(arquivo_pdf) && System.IO.File.Exists(arquivo_pdf_rps))
                                arquivo_pdf = arquivo_pdf_rps;
                      }
                    }
                    else
                    {
                        Path_Arquivos pathNfse = new Path_Arquivos(nota.DataEmissao, "");
                        // Cancellation uses the same suffixed-then-plain XML lookup in the NFS-e
                        // cancellation folder.
                        arquivo_xml = string.Format(@"{0}nfse_{1}_{2}.xml", pathNfse.NFSe_Cancelamento, nota.NFSeId, nota.CodEmpresas);
                        if (!System.IO.File.Exists(arquivo_xml))
                            arquivo_xml = string.Format(@"{0}nfse_{1}.xml", pathNfse.NFSe_Cancelamento, nota.NFSeId);
                    }
                    break;
                default:
                    break;
            }

            // The final existence checks decide what is attached; the empty path left by models
            // without a PDF never matches a file.
            if (System.IO.File.Exists(arquivo_pdf))
                anexos.Add(new Util.UI.Email.AnexoEmail(arquivo_pdf));

            if (System.IO.File.Exists(arquivo_xml))
                anexos.Add(new Util.UI.Email.AnexoEmail(arquivo_xml));

            return anexos;
        }

        #endregion

        #region Cancelamento

        /// <summary>
        /// Sends the cancellation notice to the customer, if the issuance e-mail had reached them,
        /// and to the copy address. Nothing is recorded in the database, and errors from the sender
        /// are not caught here.
        /// </summary>
        public void EnviarCancelamento(int CodNota = 0, bool EnviarEmail = true, string TextoAdicionalEmail = "")
        {
            
            // With EnviarEmail false the method returns before the note is even loaded.
            if (!EnviarEmail)
                return;

            Nota nota = PopulaNota(CodNota);

            if (nota == null)
                throw new RegraDeNegocioException("Nota não localizada para fazer o envio do e-mail.");

            // The environment is checked only for "NFS", "55" and "65"; a "59" note goes on
            // without an environment check.
            if (nota.Modelo.Equals("NFS") && nota.TipoAmbienteNFSE != 1)
                return;
            if ((nota.Modelo.Equals("55") || nota.Modelo.Equals("65")) && nota.TipoAmbienteNFE != 1)
                return;

            string assuntoEmail = RetornaAssuntoEmail(nota.Modelo, nota, true);
            string textoEmail = RetornaTextoEmail(nota.Modelo, nota, true);

            if (!string.IsNullOrEmpty(TextoAdicionalEmail))
                textoEmail += TextoAdicionalEmail;

            List<Util.UI.Email.AnexoEmail> anexos = RetornaAnexosEletronicos(nota.Modelo, nota, true);
            Email.Email email = new Email.Email(db, Email.Email.OrigemConfiguracao.EmailPadrao, nota.CodEmpresas);

            
            // The customer receives the cancellation only if EmailEnviado is 1, that is, after a
            // recorded issuance send to them; the copy address is included independently.
            if (nota.EmailEnviado == 1 || !string.IsNullOrWhiteSpace(email.ConfiguracaoEmail.EmailCopia))
            {
                List<DestinatarioEmail> destinatariosNota = new List<DestinatarioEmail>();

                if (nota.EmailEnviado == 1 && !string.IsNullOrEmpty(nota.EmailCliente))
                    destinatariosNota.Add(new DestinatarioEmail(nota.EmailCliente));

                if (!string.IsNullOrWhiteSpace(email.ConfiguracaoEmail.EmailCopia))
                    destinatariosNota.Add(new DestinatarioEmail(email.ConfiguracaoEmail.EmailCopia, TipoDestinatario.CopiaPara));

                // Attachments are the cancellation files only; there is no slip, extra attachment
                // or confirmation link.
                email.EnviarEmail(assuntoEmail, destinatariosNota, string.Empty, textoEmail, anexos);
            }


        }
        #endregion

        /// <summary>
        /// Returns only the PDF of a note for automatic routines: the DANFE for "55" and the NFS-e
        /// or RPS PDF for "NFS", found with the same fallback order as RetornaAnexosEletronicos;
        /// other models give an empty list.
        /// </summary>
        public List<Util.UI.Email.AnexoEmail> RetornaAnexosEletronicosRotinasAutomaticas(int codNota = 0)
        {
            Nota nota = PopulaNota(codNota);
            string modelo = nota.Modelo;
            List<Util.UI.Email.AnexoEmail> anexos = new List<Util.UI.Email.AnexoEmail>();
            string arquivo_pdf = string.Empty;
            Patch_Arquivos pathNFe = null;

            PathCliente pathCliente = new PathCliente(this.db.SessionUser.CodigoCliente);

            switch (modelo)
            {
                case "55":
                    pathNFe = new Patch_Arquivos(nota.DataEmissao, "");
                    // Same DANFE path as the issuance attachment of model "55".
                    arquivo_pdf = string.Format(@"{0}\{1}.pdf", pathNFe.NFeDanfe_Patch, nota.NFeId);
                    break;
                case "NFS":
                    Path_Arquivos pathNfse = new Path_Arquivos(nota.DataEmissao, "");
                    arquivo_pdf = string.Format(@"{0}nfse_{1}_{2}.pdf", pathNfse.NFSe_Danfe, nota.NFSeId, nota.CodEmpresas);
                    string arquivo_pdf_rps = string.Format(@"{0}rps_{1}_{2}.pdf", pathNfse.NFSe_Danfe, nota.NumeroNota , nota.CodEmpresas);
                    // The company-suffixed RPS PDF is used when the suffixed NFS-e PDF is not on
                    // disk; only when neither exists are the unsuffixed names tried.
                    if (!System.IO.File.Exists(arquivo_pdf) && System.IO.File.Exists(arquivo_pdf_rps))
                        arquivo_pdf = arquivo_pdf_rps;
                    else if (!System.IO.File.Exists(arquivo_pdf))
                    {
                        arquivo_pdf = string.Format(@"{0}nfse_{1}.pdf", pathNfse.NFSe_Danfe, nota.NFSeId);
                        arquivo_pdf_rps = string.Format(@"{0}rps_{1}.pdf", pathNfse.NFSe_Danfe, nota.NumeroNota);
                        if (!System.IO.File.Exists(arquivo_pdf) && System.IO.File.Exists(arquivo_pdf_rps))
                            arquivo_pdf = arquivo_pdf_rps;
                    }
                    break;
                default:
                    break;
            }

            // The chosen path is attached only if the file exists, so the list holds at most one
            // PDF.
            if (System.IO.File.Exists(arquivo_pdf))
                anexos.Add(new Util.UI.Email.AnexoEmail(arquivo_pdf));

            return anexos;
        }
    }
}
