/*
 * Fluent builder for toast-style notifications: the as* methods set the kind, the fixed style and
 * extra field validations. The notification overloads end in the title-and-message overload, which
 * infers a kind when none is set, strips the marker words and calls the matching
 * ClientNotificationService method. Kind and validations live on the instance, so they carry over
 * to any later call on it. RemoveNotificacoesFixas registers a separate script that calls the
 * client's RemoveNotifyFixed.
 */
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;

namespace Jalritor.Util.UI.Mensagens.Notification
{
    public class Notificator
    {
        /// <summary>
        /// Null until an as* method or an exception sets it; the final overload then infers it from
        /// the text.
        /// </summary>
        private TypeNotificator? type = null;
        private List<AttributeValidation> attributesValidation = new List<AttributeValidation>();
        private string classe = "";

        public Notificator asError()
        {
            type = TypeNotificator.Error;
            return this;
        }

        public Notificator asSuccess()
        {
            type = TypeNotificator.Success;
            return this;
        }

        public Notificator asWarning()
        {
            type = TypeNotificator.Warning;
            return this;
        }

        public Notificator asInfo()
        {
            type = TypeNotificator.Info;
            return this;
        }

        public Notificator asDefault()
        {
            type = TypeNotificator.Default;
            return this;
        }

        /// <summary>
        /// Sends the class "fixed" as the last argument of the client notify call.
        /// </summary>
        public Notificator asFixed()
        {
            classe = "fixed";
            return this;
        }

        /// <summary>
        /// Appends to the validations already held, including those added from earlier exceptions.
        /// </summary>
        public Notificator asAttributeValidation(AttributeValidation attributesValidation)
        {
            if (this.attributesValidation == null)
                this.attributesValidation = new List<AttributeValidation>();

            this.attributesValidation.Add(attributesValidation);
            return this;
        }

        public Notificator asAttributeValidation(List<AttributeValidation> attributesValidation)
        {
            if (this.attributesValidation == null)
                this.attributesValidation = new List<AttributeValidation>();

            this.attributesValidation.AddRange(attributesValidation);
            return this;
        }

        public void notification(RegraDeNegocioException ex, UpdatePanel updatePanel)
        {
            notification(string.Empty, ex, updatePanel);
        }

        /// <summary>
        /// Always takes the exception's kind, replacing any kind set earlier through the as*
        /// methods.
        /// </summary>
        public void notification(string titulo, RegraDeNegocioException ex, UpdatePanel updatePanel)
        {
            if (ex.attributesValidation.Count > 0)
                attributesValidation.AddRange(ex.attributesValidation);

            type = ex.type;
            notification(titulo, ex.Message, updatePanel);
        }

        public void notification(System.Exception ex, UpdatePanel updatePanel)
        {
            notification(string.Empty, ex, updatePanel);
        }

        public void notification(string titulo, System.Exception ex, UpdatePanel updatePanel)
        {
            string message = ex.Message;
            if (ex.InnerException != null)
                message += string.Format(" {0}", ex.InnerException.Message);
            notification(titulo, message, updatePanel);
        }

        public void notification(string message, UpdatePanel updatePanel)
        {
            notification(string.Empty, message, updatePanel);
        }

        /// <summary>
        /// With no kind set, the lowercased text is checked for "erro:" first and then "atenção:",
        /// and otherwise the kind is Success; so "Erro: CPF inválido" becomes an error.
        /// </summary>
        public void notification(string title, string message, UpdatePanel updatePanel)
        {
             
            ClientNotificationService service = new ClientNotificationService(updatePanel);

            if (attributesValidation != null)
                if (attributesValidation.Count > 0)
                    service = service.AttributesValidation(attributesValidation);
            if (type == null)
            {
                if (message.ToLower().Contains("erro:"))
                {
                    type = TypeNotificator.Error;
                }
                else if (message.ToLower().Contains("atenção:"))
                {
                    type = TypeNotificator.Warning;
                }
                else
                    type = TypeNotificator.Success;
            }
            // The marker words are removed case-sensitively after inference, so "Erro: CPF
            // inválido" is shown as " CPF inválido", while "ERRO: x" is flagged as an error but
            // keeps its marker.
            message = message.Replace("\"", "").Replace("'", "").Replace("\r\n", "<br />").Replace("\n", "<br />")
                    .Replace("Erro:", "").Replace("Atenção:", "");

            switch (type)
            {
                case TypeNotificator.Error:
                    service.notifyError(title, message, classe);
                    break;
                case TypeNotificator.Success:
                    service.notifySuccess(title, message, classe);
                    break;
                case TypeNotificator.Warning:
                    service.notifyWarning(title, message, classe);
                    break;
                case TypeNotificator.Info:
                    service.notifyInfo(title, message, classe);
                    break;
                default:
                    service.notify(title, message, classe);
                    break;
            }
        }

        /// <summary>
        /// Does not depend on the instance state; it is registered through the JavaScriptHelper
        /// overload that takes two flags instead of a panel.
        /// </summary>
        public void RemoveNotificacoesFixas()
        {
            string script = "$(function() { RemoveNotifyFixed();});";
            JavaScriptHelper.ExecutaScript(script, false, true);
        }
    }
}
