/*
 * Business-rule exception that carries, besides its message, how the UI should present it: a
 * notification kind set by the chaining as* methods, an optional modal request, and the field
 * validations that Modal and Notificator read to mark inputs on the page. The constructors fill
 * the validation list and take the panel number from its first entry. The copying constructor lets
 * a caller rethrow with a new message while keeping the original's validations and presentation
 * settings.
 */
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace Jalritor.Util.UI.Mensagens.Exception
{
    /// <summary>
    /// The business-rule exception of the web UI. It derives from Jalritor.Util's base of the same
    /// name, whose notification type it shares, so code that catches that base catches it too.
    /// </summary>
    [Serializable()]
    public class RegraDeNegocioException : Jalritor.Util.MensagemException.RegraDeNegocioException
    {
        public AbreModal abreModal { get; private set; }
        public string tituloModal { get; private set; }
        public object retornoModal { get; private set; }

        /// <summary>
        /// Panel number of the first validation; it stays at its default value when no validation
        /// is given or the list is empty, because FirstOrDefault then yields the default.
        /// </summary>
        public int painel { get; private set; }

        public object objetoGenerico { get; private set; }
        /// <summary>
        /// Internal so that Modal and Notificator can append these entries to their own lists; it
        /// starts empty, so those readers can test Count directly.
        /// </summary>
        internal List<AttributeValidation> attributesValidation = new List<AttributeValidation>();

        /// <summary>
        /// Each as* method sets the inherited type and returns this, so it can be chained before a
        /// throw, as in throw new RegraDeNegocioException(msg).asWarning().
        /// </summary>
        public RegraDeNegocioException asError()
        {
            type = TypeNotificator.Error;
            return this;
        }

        public RegraDeNegocioException asSuccess()
        {
            type = TypeNotificator.Success;
            return this;
        }

        public RegraDeNegocioException asWarning()
        {
            type = TypeNotificator.Warning;
            return this;
        }

        public RegraDeNegocioException asInfo()
        {
            type = TypeNotificator.Info;
            return this;
        }

        /// <summary>
        /// Records a modal request with a title defaulting to "Confirmação!" and an optional value
        /// to return, and returns the same instance like the other as* methods.
        /// </summary>
        public RegraDeNegocioException asAbreModal(AbreModal abreModal, string titulo = "Confirmação!", object retorno = null)
        {   
            this.abreModal = abreModal;
            this.tituloModal = titulo;
            this.retornoModal = retorno;
            return this;
        }



        public RegraDeNegocioException() { }
        public RegraDeNegocioException(string message) : base(message) { }
        public RegraDeNegocioException(string message, System.Exception inner) : base(message, inner) { }
        /// <summary>
        /// Shares the other exception's validation list rather than copying it, so later changes to
        /// either list are seen through both exceptions.
        /// </summary>
        public RegraDeNegocioException(string message, RegraDeNegocioException rnExceptio) : base(message)
        {
            this.attributesValidation = rnExceptio.attributesValidation;
            painel = rnExceptio.attributesValidation.Select(exps => exps.Painel).FirstOrDefault();
            this.type = rnExceptio.type;
            this.abreModal = rnExceptio.abreModal;
            this.retornoModal = rnExceptio.retornoModal;
        }

        public RegraDeNegocioException(string message, AttributeValidation attributeValidation) : base(message)
        {
            attributesValidation = new List<AttributeValidation>();
            attributesValidation.Add(attributeValidation);
            painel = attributeValidation.Painel;
        }

        public RegraDeNegocioException(string message, List<AttributeValidation> attributesValidation) : base(message)
        {
            this.attributesValidation = attributesValidation;
            painel = attributesValidation.Select(attr => attr.Painel).FirstOrDefault();
        }

        /// <summary>
        /// Same as the single-validation constructor, but also keeps an arbitrary object that the
        /// caller reads back through objetoGenerico.
        /// </summary>
        public RegraDeNegocioException(string message, AttributeValidation attributeValidation, object o) : base(message)
        {
            attributesValidation = new List<AttributeValidation>();
            attributesValidation.Add(attributeValidation);
            painel = attributeValidation.Painel;
            objetoGenerico = o;
        }

        // Constructor needed for serialization 
        // when exception propagates from a remoting server to the client.
        protected RegraDeNegocioException(SerializationInfo info,
            StreamingContext context)
        { }
    }
}
