/*
 * Builds and shows a Windows Forms message box through a fluent chain: the as… methods set the
 * notification kind or the button set on the instance and return it, and a notification overload
 * then shows the box and returns the DialogResult the user picked. Kind and buttons are instance
 * state, so they carry over to later calls on the same object.
 */
using System.Windows.Forms;

namespace Jalritor.Util.Forms.Menssagens
{
    public class Notificator
    {
        /// <summary>
        /// Null means no kind has been chosen yet, and notification(title, message) then infers one
        /// from the message text. Once it is set, by a call or by inference, it stays set for later
        /// calls on this instance.
        /// </summary>
        private TypeNotificator? type = null;
        /// <summary>
        /// A single OK button is used until an asButton… call changes it.
        /// </summary>
        private MessageBoxButtons buttons = MessageBoxButtons.OK;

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
        public Notificator asButtonAbortRetryIgnore()
        {
            buttons = MessageBoxButtons.AbortRetryIgnore;
            return this;
        }

        public Notificator asButtonOK()
        {
            buttons = MessageBoxButtons.OK;
            return this;
        }
        public Notificator asButtonOKCancel()
        {
            buttons = MessageBoxButtons.OKCancel;
            return this;
        }
        public Notificator asButtonRetryCancel()
        {
            buttons = MessageBoxButtons.RetryCancel;
            return this;
        }
        public Notificator asButtonYesNo()
        {
            buttons = MessageBoxButtons.YesNo;
            return this;
        }
        public Notificator asButtonYesNoCancel()
        {
            buttons = MessageBoxButtons.YesNoCancel;
            return this;
        }

        /// <summary>
        /// The exception's kind overrides any earlier as… choice, and its Message is shown with the
        /// default title for that kind.
        /// </summary>
        public DialogResult notification(RegraDeNegocioException ex)
        {
            type = ex.type;
            return notification(string.Empty, ex.Message);
        }
        public DialogResult notification(string titulo, RegraDeNegocioException ex)
        {
            type = ex.type;
            return notification(titulo, ex.Message);
        }

        public DialogResult notification(string message)
        {
            return notification(string.Empty, message);
        }
        public DialogResult notification(string title, string message)
        {
            // With no kind set, "Erro: falha" is shown as Error, while "Salvo" is shown as
            // Success.
            if (type == null)
            {
                if (message.Contains("Erro:") || message.Contains("Atenção:"))
                    type = TypeNotificator.Error;
                else
                    type = TypeNotificator.Success;
            }
            message = Evvavex.Util.TextoHelper.RetirarTagHtml(message);
            // Each kind picks its icon and, when title is null or empty, a default caption.
            // Success shows no icon.
            switch (type)
            {
                case TypeNotificator.Error:
                    if (string.IsNullOrEmpty(title)) title = "Erro!";
                    return MessageBox.Show(message, title, buttons, MessageBoxIcon.Error);
                case TypeNotificator.Info:
                    if (string.IsNullOrEmpty(title)) title = "Informação!";
                    return MessageBox.Show(message, title, buttons, MessageBoxIcon.Information);
                case TypeNotificator.Success:
                    if (string.IsNullOrEmpty(title)) title = "Sucesso!";
                    return MessageBox.Show(message, title, buttons, MessageBoxIcon.None);
                case TypeNotificator.Warning:
                    if (string.IsNullOrEmpty(title)) title = "Atenção!";
                    return MessageBox.Show(message, title, buttons, MessageBoxIcon.Warning);
                // Any other value shows an error icon and keeps the title as passed in, which may
                // be empty.
                default:
                    return MessageBox.Show(message, title, buttons, MessageBoxIcon.Error);
            }
        }
    }
}
