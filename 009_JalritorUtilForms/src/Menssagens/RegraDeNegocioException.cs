/*
 * A business-rule exception that carries a notification severity and an optional modal return
 * value alongside its message. The severity starts as Error and can be changed fluently before
 * throwing.
 */
using Jalritor.Util.Forms.Menssagens;
using System;
using System.Runtime.Serialization;

namespace Jalritor.Util.Forms.Menssagens
{
    public class RegraDeNegocioException : Exception
    {
        public object retornoModal { get; private set; }

        /// <summary>
        /// Changes this instance's type and returns the same object, so the call can sit inside the
        /// throw, as in throw new RegraDeNegocioException("x").asWarning().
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
        /// Defaults to Error, so an exception thrown without an as* call keeps the error severity.
        /// </summary>
        public TypeNotificator type = TypeNotificator.Error;
        public RegraDeNegocioException()
        {
        }

        public RegraDeNegocioException(string message)
            : base(message)
        {
        }

        public RegraDeNegocioException(string message, Exception inner)
            : base(message, inner)
        {
        }

        /// <summary>
        /// Copies type and retornoModal from rnExceptio but does not keep it as InnerException; a
        /// null rnExceptio throws NullReferenceException.
        /// </summary>
        public RegraDeNegocioException(string message, RegraDeNegocioException rnExceptio)
            : base(message)
        {
            type = rnExceptio.type;
            retornoModal = rnExceptio.retornoModal;
        }

        protected RegraDeNegocioException(SerializationInfo info, StreamingContext context)
        {
        }
    }
}
