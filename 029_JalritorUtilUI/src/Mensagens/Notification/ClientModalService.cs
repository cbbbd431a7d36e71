/*
 * Turns a message into a bootbox dialog script and registers it against an UpdatePanel through
 * JavaScriptHelper.ExecutaScript. Each public show* method only picks a TipoDeMensagem and
 * forwards to showRegister, which chooses an icon, one of three bootbox dialog kinds (alert,
 * confirm or prompt), button labels and styles, and then assembles the JavaScript text. Confirm
 * and prompt dialogs post back to the panel through __doPostBack when the user accepts, carrying
 * the caller's return value so that server code can tell which dialog answered. The methods return
 * the instance, so calls can be chained after construction.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;

namespace Jalritor.Util.UI.Mensagens.Notification
{
    internal class ClientModalService
    {
        /// <summary>
        /// The panel whose ClientID is the postback target and on which the script is registered.
        /// </summary>
        private UpdatePanel updatePanel;
        private List<AttributeValidation> attributesValidation;
        /// <summary>
        /// Inserted verbatim as the bootbox size option of every dialog this instance shows.
        /// </summary>
        private string classModal;

        internal ClientModalService(UpdatePanel updatePanel, string classModal)
        {
            this.updatePanel = updatePanel;
            this.classModal = classModal;
        }

        /// <summary>
        /// Stores the validation list for later show calls; each show* call reads the field at that
        /// moment, so it must be set before the call to take part.
        /// </summary>
        internal ClientModalService AttributesValidation(List<AttributeValidation> attributesValidation)
        {
            this.attributesValidation = attributesValidation;
            return this;
        }

        /// <summary>
        /// Same as showAviso: the generic entry point shows a warning alert.
        /// </summary>
        internal ClientModalService show(string title, string message, string valueReturn)
        {
            this.showRegister(title, message, valueReturn, updatePanel, TipoDeMensagem.Aviso, attributesValidation);
            return this;
        }

        internal ClientModalService showErro(string title, string message, string valueReturn)
        {
            this.showRegister(title, message, valueReturn, updatePanel, TipoDeMensagem.Erro, attributesValidation);
            return this;
        }

        internal ClientModalService showAviso(string title, string message, string valueReturn)
        {
            this.showRegister(title, message, valueReturn, updatePanel, TipoDeMensagem.Aviso, attributesValidation);
            return this;
        }

        internal ClientModalService showSucesso(string title, string message, string valueReturn)
        {
            this.showRegister(title, message, valueReturn, updatePanel, TipoDeMensagem.Sucesso, attributesValidation);
            return this;
        }

        /// <summary>
        /// Confirm dialog; a null botoes leaves the labels Confirmar and Voltar and the green and
        /// red styles chosen in showRegister.
        /// </summary>
        internal ClientModalService showConfirmacao(string title, string message, string valueReturn, Botoes botoes = null)
        {
            this.showRegister(title, message, valueReturn, updatePanel, TipoDeMensagem.Confirmacao, attributesValidation, 0, 0, "Motivo", botoes);
            return this;
        }

        /// <summary>
        /// Prompt dialog asking for a reason; a length limit of 0 adds no client-side check, and
        /// nomeCampoMotivo names the field in the empty-input message.
        /// </summary>
        internal ClientModalService showConfirmacaoPromptBox(string title, string message, string valueReturn, int numeroMinimoCaracteresMotivo = 0, int numeroMaximoCaracteresMotivo = 0, string nomeCampoMotivo = "Motivo")
        {
            this.showRegister(title, message, valueReturn, updatePanel, TipoDeMensagem.ConfirmacaoPromptBox, attributesValidation, numeroMinimoCaracteresMotivo, numeroMaximoCaracteresMotivo, nomeCampoMotivo);
            return this;
        }

        /// <summary>
        /// Confirm dialog whose default labels are Sim and Não instead of Confirmar and Voltar.
        /// </summary>
        internal ClientModalService showSimNao(string title, string message, string valueReturn, Botoes botoes = null)
        {
            this.showRegister(title, message,  valueReturn, updatePanel, TipoDeMensagem.SimNao, attributesValidation, 0, 0, "Motivo", botoes);
            return this;
        }

        /// <summary>
        /// Optional overrides for the two dialog buttons; a null or empty property keeps the
        /// default for that dialog kind.
        /// </summary>
        internal class Botoes
        {
            public string buttonConfirm { get; set; }
            public string buttonConfirmClassName { get; set; }
            public string buttonCancel { get; set; }
            public string buttonCancelClassName { get; set; }
        }

        /// <summary>
        /// The three bootbox dialog functions that the generated script can call.
        /// </summary>
        enum TypeNotificatorModal
        {
            Alert = 0,
            Confirm = 1,
            Prompt = 2
        }

        /// <summary>
        /// Builds and registers the script. Order matters here: the icon is chosen before the
        /// message is wrapped, and the button defaults are applied only after the caller's
        /// overrides are copied, so an override always wins over a default.
        /// </summary>
        private void showRegister(string title, string message, string valueReturn, UpdatePanel updatePanel, TipoDeMensagem tipoDeMensagem, List<AttributeValidation> attributes, int numeroMinimoCaracteresMotivo = 0, int numeroMaximoCaracteresMotivo = 0, string nomeCampoMotivo = "Motivo", Botoes botoes= null)
        {
            string attributeNames = string.Empty;
            string attributeTypes = string.Empty;
            if (attributes != null)
            {
                if (attributes.Count > 0)
                {
                    for (int i = 0; i < attributes.Count; i++)
                    {
                        if (i > 0)
                        {
                            attributeNames += "|";
                            attributeTypes += "|";
                        }
                        attributeNames += attributes[i].Name;
                        attributeTypes += attributes[i].Type.ToString();
                    }
                }
            }

            string script = string.Empty;
            string icone = string.Empty;
            TypeNotificatorModal typeNotificator = TypeNotificatorModal.Alert;

            // Aviso, Erro and Sucesso become alerts; Confirmacao and SimNao become confirms;
            // ConfirmacaoPromptBox becomes a prompt.
            switch (tipoDeMensagem)
            {
                case TipoDeMensagem.Aviso:
                    icone = "<i class='far exclamation-circle text-orange font-42'></i>";
                    typeNotificator = TypeNotificatorModal.Alert;
                    break;
                case TipoDeMensagem.Erro:
                    icone = "<i class='fa-regular fa-xmark-circle text-danger font-42'></i>";
                    typeNotificator = TypeNotificatorModal.Alert;
                    break;
                case TipoDeMensagem.Sucesso:
                    icone = "<i class='far fa-check-circle text-success font-42'></i>";
                    typeNotificator = TypeNotificatorModal.Alert;
                    break;
                case TipoDeMensagem.Confirmacao:
                    icone = "<i class='far question-circle text-blue font-42'></i>";
                    typeNotificator = TypeNotificatorModal.Confirm;
                    break;
                case TipoDeMensagem.ConfirmacaoPromptBox:
                    icone = "<i class='far question-circle text-blue font-42'></i>";
                    typeNotificator = TypeNotificatorModal.Prompt;
                    break;
                case TipoDeMensagem.SimNao:
                    icone = "<i class='far question-circle text-primary font-42'></i>";
                    typeNotificator = TypeNotificatorModal.Confirm;
                    break;
            }

            // Puts the icon to the left of the text in a two-cell table. The prompt is left out
            // because its message is later prepended to the input form as a paragraph.
            if (!string.IsNullOrEmpty(icone) && tipoDeMensagem != TipoDeMensagem.ConfirmacaoPromptBox)
                message = string.Format("<table><tr><td class='pr-3'>{0}</td><td>{1}</td></tr></table>", icone, message);

            string btnConfirma = string.Empty;
            string btnVoltar = string.Empty;
            string btnConfirmaClassName = string.Empty;
            string btnVoltarClassName = string.Empty;
            // Copies only non-empty overrides, so an empty label still falls back to its default
            // below.
            if (botoes != null)
            {
                if(!string.IsNullOrEmpty(botoes.buttonConfirm))
                    btnConfirma = botoes.buttonConfirm;
                if (!string.IsNullOrEmpty(botoes.buttonCancel))
                    btnVoltar = botoes.buttonCancel;
                if (!string.IsNullOrEmpty(botoes.buttonConfirmClassName))
                    btnConfirmaClassName = botoes.buttonConfirmClassName;
                if (!string.IsNullOrEmpty(botoes.buttonCancelClassName))
                    btnVoltarClassName = botoes.buttonCancelClassName;
            }

            switch (typeNotificator)
            {
                case TypeNotificatorModal.Alert:
                    // The alert only shows the text and its callback is empty, so it never posts
                    // back; backdrop static keeps a click outside the dialog from closing it.
                    script = @" var dialog = bootbox.alert({ title: """ + HttpUtility.JavaScriptStringEncode(title)
                            + @""", message: """ + HttpUtility.JavaScriptStringEncode(message)
                            + @""",  size: """ + classModal
                            + @""",  backdrop: ""static"", locale: ""pt"", callback: function(result){ } });";

                    break;
                case TypeNotificatorModal.Confirm:

                    // Only the label defaults differ between SimNao and Confirmacao; both fall
                    // back to btn-success and btn-danger.
                    if (tipoDeMensagem == TipoDeMensagem.SimNao)
                    {
                        if (btnConfirma == string.Empty)
                            btnConfirma = "Sim";
                        if (btnVoltar == string.Empty)
                            btnVoltar = "Não";
                    }
                    else
                    {
                        if (btnConfirma == string.Empty)
                            btnConfirma = "Confirmar";
                        if (btnVoltar == string.Empty)
                            btnVoltar = "Voltar";
                    }

                    if (btnConfirmaClassName == string.Empty)
                        btnConfirmaClassName = "btn-success";
                    if (btnVoltarClassName == string.Empty)
                        btnVoltarClassName = "btn-danger";

                    // On accept, __doPostBack sends the panel's ClientID as the target and the
                    // encoded valueReturn as the argument; cancelling closes the dialog without a
                    // postback.
                    script = " bootbox.confirm({ "
                        + " title: \"" + HttpUtility.JavaScriptStringEncode(title) + "\", message: \"" + HttpUtility.JavaScriptStringEncode(message) + " " + "\",  size: \"" + classModal + "\",  buttons: {"
                        + "      confirm: {"
                        + "          label: '" + btnConfirma + "',"
                        + "          className: '" + btnConfirmaClassName + "'"
                        + "      },"
                        + "      cancel: {"
                        + "          label: '" + btnVoltar + "',"
                        + "          className: '" + btnVoltarClassName + "'"
                        + "      }"
                        + "  },  locale: \"pt\", callback: function (result) {"
                        + "      if(result) {"
                        + "          __doPostBack('" + updatePanel.ClientID + "','" + HttpUtility.JavaScriptStringEncode(valueReturn) + "');"
                        + "      }"
                        + "  } });";
                    break;
                case TypeNotificatorModal.Prompt:

                    // The prompt has its own defaults: Confirmar and Cancelar, styled btn-primary
                    // and btn-secondary.
                    if (btnConfirma == string.Empty)
                        btnConfirma = "Confirmar";
                    if (btnVoltar == string.Empty)
                        btnVoltar = "Cancelar";
                    if (btnConfirmaClassName == string.Empty)
                        btnConfirmaClassName = "btn-primary";
                    if (btnVoltarClassName == string.Empty)
                        btnVoltarClassName = "btn-secondary";

                    script = " bootbox.prompt({ ";
                    script += " title: \"" + HttpUtility.JavaScriptStringEncode(title) + "\",";
                    script += " size: \"" + classModal + "\", ";


                    script += " buttons: { ";
                    script += "     confirm: { ";
                    script += "         label: '" + btnConfirma + "', ";
                    script += "         className: '" + btnConfirmaClassName + "' ";
                    script += "     }, ";
                    script += "     cancel: { ";
                    script += "         label: '" + btnVoltar + "', ";
                    script += "         className: '" + btnVoltarClassName + "' ";
                    script += "     } ";
                    script += " }, ";

                    script += " locale: \"pt\",";
                    script += " callback: function (result) { ";
                    // bootbox passes null on cancel and the typed text on confirm; null matches
                    // neither branch, so the dialog simply closes.
                    script += "     if(result != null && result != \"\") { ";

                    // The length checks are emitted only for limits above 0. Returning false from
                    // the callback keeps the dialog open, with the input marked in error and a
                    // notify message that names the limit.
                    if (numeroMinimoCaracteresMotivo > 0)
                    {
                        script += " if(result.length < " + numeroMinimoCaracteresMotivo.ToString() + ") {";
                        script += "  $(\".bootbox-input\").addClass(\"has-error\"); ";
                        script += "  notify('', '<ul class=failureNotification><li>Motivo deve ter no mínimo " + numeroMinimoCaracteresMotivo.ToString() + " caracteres.</li></ul>', 'error', '" + updatePanel.ClientID + "', 'Motivo', 'Error');  ";
                        script += "  return false; ";
                        script += " }";
                    }
                    if (numeroMaximoCaracteresMotivo > 0)
                    {
                        script += " if(result.length > " + numeroMaximoCaracteresMotivo.ToString() + ") {";
                        script += "  $(\".bootbox-input\").addClass(\"has-error\"); ";
                        script += "  notify('', '<ul class=failureNotification><li>Motivo deve ter no máximo " + numeroMaximoCaracteresMotivo.ToString() + " caracteres.</li></ul>', 'error', '" + updatePanel.ClientID + "', 'Motivo', 'Error');  ";
                        script += "  return false; ";
                        script += " }";
                    }

                    // A valid reason is appended to the return value after a '#', so valueReturn
                    // "Excluir" and the reason "duplicado" post back "Excluir#duplicado".
                    script += "         __doPostBack('" + updatePanel.ClientID + "','" + HttpUtility.JavaScriptStringEncode(valueReturn) + "#' + result); ";
                    // An empty reason clears the existing notifications, marks the input and
                    // reports nomeCampoMotivo as not given, keeping the dialog open.
                    script += "     } else if (result == \"\") { ";
                    script += "                                  $(function() { RemoveAllNotify();}); ";
                    script += "                                  $(\".bootbox-input\").addClass(\"has-error\"); ";
                    script += "                                  notify('', '<ul class=failureNotification><li>" + nomeCampoMotivo + " não informado.</li></ul>', 'error', '" + updatePanel.ClientID + "', 'Motivo', 'Error');  ";
                    script += "                                  return false; ";
                    script += "                                } ";
                    script += "                                         } ";
                    // The prompt is given no message option, so the text is inserted as a
                    // paragraph at the top of the dialog's form.
                    script += " }).find('.bootbox-form').prepend('<div class=\"bootbox-prompt-message\"><p>" + HttpUtility.JavaScriptStringEncode(message) + "</p></div>');";
                    break;
            }

            // Calls LimparEventoClick first when the page defines it, and then opens the dialog.
            JavaScriptHelper.ExecutaScript("if(typeof LimparEventoClick==='function') { LimparEventoClick();} " + script, updatePanel);
        }
    }
}
