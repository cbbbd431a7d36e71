/*
 * Fluent builder for dialog messages: the as* methods set the dialog kind, buttons, size class and
 * return value on the instance, and one of the mensagem overloads then sends it. Every overload
 * funnels into the title-and-message overload, which fixes the kind if none was chosen, cleans the
 * text and calls the matching ClientModalService method. State is kept on the instance, so
 * validations taken from exceptions accumulate across calls, and a kind chosen or inferred by one
 * call remains for the next.
 */
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;

namespace Jalritor.Util.UI.Mensagens.Notification
{
    public class Modal
    {
        private List<AttributeValidation> attributesValidation = new List<AttributeValidation>();
        /// <summary>
        /// Null means no kind has been chosen; the last mensagem overload then infers Erro or falls
        /// back to a warning.
        /// </summary>
        private TipoDeMensagem? tipoDeMensagem = null;
        /// <summary>
        /// Passed to bootbox as its size option unless asClassModal replaces it.
        /// </summary>
        private string classModal = "modal-min-sm";
        private string valueReturn = string.Empty;
        private ClientModalService.Botoes botoes = null;

        public Modal asModalAviso()
        {
            tipoDeMensagem = TipoDeMensagem.Aviso;
            return this;
        }

        public Modal asModalSucesso()
        {
            tipoDeMensagem = TipoDeMensagem.Sucesso;
            return this;
        }

        /// <summary>
        /// A call with no arguments binds to this overload rather than the one with defaults, so
        /// botoes stays null and ClientModalService's labels and styles apply.
        /// </summary>
        public Modal asModalConfirmacao()
        {
            tipoDeMensagem = TipoDeMensagem.Confirmacao;
            return this;
        }

        /// <summary>
        /// Empty class names here still get the default styles, since ClientModalService treats an
        /// empty value as unset.
        /// </summary>
        public Modal asModalConfirmacao(string btnConfirma = "Confirmar", string btnVoltar = "Voltar", string btnConfirmaClassName = "", string btnVoltarClassName = "")
        {
            botoes = new ClientModalService.Botoes() { buttonConfirm = btnConfirma, buttonConfirmClassName = btnConfirmaClassName, buttonCancel = btnVoltar, buttonCancelClassName = btnVoltarClassName };
            tipoDeMensagem = TipoDeMensagem.Confirmacao;
            return this;
        }

        public Modal asModalConfirmacaoPromptBox()
        {
            tipoDeMensagem = TipoDeMensagem.ConfirmacaoPromptBox;
            return this;
        }

        public Modal asModalSimNao()
        {
            tipoDeMensagem = TipoDeMensagem.SimNao;
            return this;
        }

        public Modal asModalSimNao(string btnSim = "Sim", string btnNao = "Não", string btnSimClassName = "", string btnNaoClassName = "")
        {
            botoes = new ClientModalService.Botoes() { buttonConfirm = btnSim, buttonConfirmClassName = btnSimClassName, buttonCancel = btnNao, buttonCancelClassName = btnNaoClassName };
            tipoDeMensagem = TipoDeMensagem.SimNao;
            return this;
        }

        /// <summary>
        /// Becomes the postback argument of confirm and prompt dialogs; alerts ignore it.
        /// </summary>
        public Modal asValueReturn(string valueReturn)
        {
            this.valueReturn = valueReturn;
            return this;
        }

        public Modal asClassModal(string classModal)
        {
            this.classModal = classModal;
            return this;
        }


        public void mensagem(Mensagens.Exception.RegraDeNegocioException ex, UpdatePanel updatePanel)
        {
            // A single-space title is used when none is given.
            mensagem(" ", ex, updatePanel);
        }

        /// <summary>
        /// Maps the exception's kind onto a dialog kind: Info shows as Aviso, the same as Warning,
        /// and Default leaves any kind chosen earlier untouched.
        /// </summary>
        public void mensagem(string titulo, Mensagens.Exception.RegraDeNegocioException ex, UpdatePanel updatePanel)
        {
            if(ex.attributesValidation.Count > 0)
                attributesValidation.AddRange(ex.attributesValidation);


            switch (ex.type)
            {
                case TypeNotificator.Error:
                    tipoDeMensagem = TipoDeMensagem.Erro;
                    break;
                case TypeNotificator.Success:
                    tipoDeMensagem = TipoDeMensagem.Sucesso;
                    break;
                case TypeNotificator.Warning:
                    tipoDeMensagem = TipoDeMensagem.Aviso;
                    break;
                case TypeNotificator.Info:
                    tipoDeMensagem = TipoDeMensagem.Aviso;
                    break;
                case TypeNotificator.Default:
                    break;
                default:
                    break;
            }
            mensagem(titulo, ex.Message, updatePanel);
        }

        public void mensagem(System.Exception ex, UpdatePanel updatePanel)
        {
            mensagem(" ", ex, updatePanel);
        }

        /// <summary>
        /// Appends the inner exception's message after a space; messages of deeper inner exceptions
        /// are not included.
        /// </summary>
        public void mensagem(string titulo, System.Exception ex, UpdatePanel updatePanel)
        {
            string message = ex.Message;
            if (ex.InnerException != null)
                message += string.Format(" {0}", ex.InnerException.Message);
            mensagem(titulo, message, updatePanel);
        }

        public void mensagem(string message, UpdatePanel updatePanel)
        {
            mensagem(" ", message, updatePanel);
        }

        /// <summary>
        /// Inference is case-sensitive: only the exact markers "Erro:" or "Atenção:" turn a message
        /// into an error. Any other text with no kind set goes to the default branch, which shows a
        /// warning alert.
        /// </summary>
        public void mensagem(string title, string message, UpdatePanel updatePanel, int numeroMinimoCaracteresMotivo = 0, int numeroMaximoCaracteresMotivo = 0, string nomeCampoMotivo = "Motivo")
        {
            ClientModalService service = new ClientModalService(updatePanel, classModal);

            if (attributesValidation != null)
                if (attributesValidation.Count > 0)
                    service = service.AttributesValidation(attributesValidation);

            if (tipoDeMensagem == null)
            {
                if (message.Contains("Erro:") || message.Contains("Atenção:"))
                    tipoDeMensagem = TipoDeMensagem.Erro;
            }

            // Quotes are removed and line breaks become <br />; "\r\n" is replaced before "\n", so
            // a Windows line break yields one <br /> rather than two.
            message = message.Replace("\"", "").Replace("'", "").Replace("\r\n", "<br />").Replace("\n", "<br />");
            switch (tipoDeMensagem)
            {
                case TipoDeMensagem.Aviso:
                    service.showAviso(title, message, valueReturn);
                    break;
                case TipoDeMensagem.Erro:
                    service.showErro(title, message, valueReturn);
                    break;
                case TipoDeMensagem.Sucesso:
                    service.showSucesso(title, message, valueReturn);
                    break;
                case TipoDeMensagem.Confirmacao:
                    service.showConfirmacao(title, message, valueReturn, botoes);
                    break;
                case TipoDeMensagem.ConfirmacaoPromptBox:
                    service.showConfirmacaoPromptBox(title, message, valueReturn, numeroMinimoCaracteresMotivo, numeroMaximoCaracteresMotivo, nomeCampoMotivo);
                    break;
                case TipoDeMensagem.SimNao:
                    service.showSimNao(title, message, valueReturn, botoes);
                    break;
                default:
                    service.show(title, message, valueReturn);
                    break;
            }
        }
    }
}
