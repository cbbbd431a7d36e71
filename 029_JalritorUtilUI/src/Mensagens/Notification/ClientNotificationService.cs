/*
 * Builds a call to the page's client-side notify function and registers it on an UpdatePanel
 * through JavaScriptHelper.ExecutaScript. The notify* methods differ only in the TypeNotificator
 * they pass to notifyRegister, and any validation list set beforehand through AttributesValidation
 * goes along with every later call.
 */
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;

namespace Jalritor.Util.UI.Mensagens.Notification
{
    internal class ClientNotificationService
    {
        private UpdatePanel updatePanel;
        private List<AttributeValidation> attributesValidation;

        internal ClientNotificationService(UpdatePanel updatePanel)
        {
            this.updatePanel = updatePanel;
        }

        internal ClientNotificationService AttributesValidation(List<AttributeValidation> attributesValidation)
        {
            this.attributesValidation = attributesValidation;
            return this;
        }

        /// <summary>
        /// classe is passed through to the client unchanged, for example "fixed" from
        /// Notificator.asFixed.
        /// </summary>
        internal ClientNotificationService notify(string title, string message, string classe = "")
        {
            notifyRegister(title, message, updatePanel, TypeNotificator.Default, attributesValidation, classe);
            return this;
        }

        internal ClientNotificationService notifyError(string title, string message, string classe = "")
        {
            notifyRegister(title, message, updatePanel, TypeNotificator.Error, attributesValidation, classe);
            return this;
        }

        internal ClientNotificationService notifyInfo(string title, string message, string classe = "")
        {
            notifyRegister(title, message, updatePanel, TypeNotificator.Info, attributesValidation, classe);
            return this;
        }

        internal ClientNotificationService notifySuccess(string title, string message, string classe = "")
        {
            notifyRegister(title, message, updatePanel, TypeNotificator.Success, attributesValidation, classe);
            return this;
        }

        internal ClientNotificationService notifyWarning(string title, string message, string classe = "")
        {
            notifyRegister(title, message, updatePanel, TypeNotificator.Warning, attributesValidation, classe);
            return this;
        }

        /// <summary>
        /// Joins the validations with '|' in matching order, so names Nome and Cpf give "Nome|Cpf"
        /// and their types line up position by position; with no validations, both arguments are
        /// empty strings.
        /// </summary>
        private void notifyRegister(string title, string message, UpdatePanel updatePanel, TypeNotificator type, List<AttributeValidation> attributes, string classe = "")
        {
            string attributeNames = string.Empty;
            string attributeTypes = string.Empty;
            if (attributes != null)
            {
                if (attributes.Count > 0)
                {
                    for(int i = 0; i < attributes.Count; i++)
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
            // The notify kind sent to the client is the text that
            // EnumHelper.RetornaDescricaoDoEnumerado returns for the type.
            string typeAsString = EnumHelper.RetornaDescricaoDoEnumerado(type, true);
            // The argument order is title, message, kind, panel ClientID, field names, field types
            // and CSS class. Wrapping the call in $(function) runs it once the document is ready.
            // Title and message are JavaScript-escaped, and the other strings are inserted as they
            // are.
            string script = "$(function() { notify('" + HttpUtility.JavaScriptStringEncode(title) + "', '" + HttpUtility.JavaScriptStringEncode(message) + "', '" + typeAsString + "', '" + updatePanel.ClientID + "', '" + attributeNames + "', '" + attributeTypes + "', '" + classe + "');});";

            JavaScriptHelper.ExecutaScript(script, updatePanel);
        }
    }
}
