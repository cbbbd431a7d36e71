using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model
{
    internal class ErrorResponse
    {
        /// <summary>
        /// The errors list starts empty, so TrataErro can iterate it even when a body has no such
        /// field.
        /// </summary>
        public ErrorResponse()
        {
            this.errors = new List<Error>();
        }

        public string error { get; set; }
        public string error_description { get; set; }
        public string request_id { get; set; }
        public List<Error> errors { get; set; }
    }
}
