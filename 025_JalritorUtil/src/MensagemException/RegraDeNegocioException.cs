/*
 * Abstract base exception for business-rule messages that carries a notification type. The type
 * stays Error unless one of the chainable as* methods sets another; those methods return the same
 * instance.
 */
using System;
using System.Web;

namespace Jalritor.Util.MensagemException
{
    [Serializable]
    public abstract class RegraDeNegocioException : Exception
    {
        public RegraDeNegocioException() { }
        public RegraDeNegocioException(string message) : base(message) { }
        public RegraDeNegocioException(string message, Exception inner) : base(message, inner) { }
        /// <summary>
        /// Copies only the type from the given exception; its message is replaced, and it is not
        /// kept as the inner exception.
        /// </summary>
        public RegraDeNegocioException(string message, RegraDeNegocioException rnExceptio) : base(message)
        {
            this.type = rnExceptio.type;
        }
        /// <summary>
        /// Reads nothing from the serialization info, so a deserialized instance keeps type Error
        /// and the defaults of the base Exception.
        /// </summary>
        protected RegraDeNegocioException(
          System.Runtime.Serialization.SerializationInfo info,
          System.Runtime.Serialization.StreamingContext context)
        { }

        public TypeNotificator type = TypeNotificator.Error;

        public RegraDeNegocioException asError()
        {
            this.type = TypeNotificator.Error;
            return this;
        }

        public RegraDeNegocioException asSuccess()
        {
            this.type = TypeNotificator.Success;
            return this;
        }

        public RegraDeNegocioException asWarning()
        {
            this.type = TypeNotificator.Warning;
            return this;
        }

        public RegraDeNegocioException asInfo()
        {
            this.type = TypeNotificator.Info;
            return this;
        }
    }
}
