using System;
using System.Net;

namespace Jalritor.Util.API.Exceptions
{
    /// <summary>
    /// Thrown by Comunicacao when the server answers with an error status; Message carries the
    /// body of the reply (or the unavailable-service message) and StatusCode the status, which is
    /// null when no status goes with the message.
    /// </summary>
    public class RequestException : Exception
    {
        public HttpStatusCode? StatusCode { get; private set; }

        public RequestException(string message) : base(message)
        {
        }

        public RequestException(string message, HttpStatusCode statusCode) : base(message)
        {
            StatusCode = statusCode;
        }
    }
}
