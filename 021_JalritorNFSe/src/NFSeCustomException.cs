/*
 * Defines a serializable exception type that only passes its message, inner exception or
 * serialization data to the base Exception constructors and adds no state of its own.
 */
using System;
using System.Runtime.Serialization;

namespace Jalritor.NFS_e
{
    /// <summary>
    /// Exceção personalizada do Jalritor.NFS-e
    /// </summary>
    [Serializable]
    public class NFSeCustomException : Exception
    {
        public NFSeCustomException()
        {
        }
        public NFSeCustomException(string message)
            : base(message)
        {
        }
        /// <summary>
        /// The caught cause is kept as InnerException, so its stack trace stays with this error.
        /// </summary>
        public NFSeCustomException(string message, Exception inner)
            : base(message, inner)
        {
        }
        /// <summary>
        /// Deserialization calls this constructor to rebuild the exception from stored
        /// SerializationInfo, as the Serializable attribute requires.
        /// </summary>
        protected NFSeCustomException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
