/*
 * Turns a data URI string into a content type and raw bytes, and back again. Parse splits the URI
 * and base64-decodes its payload. ToString rebuilds a URI in the same shape, so the output of
 * ToString can be passed to Parse.
 */
using System;
using System.Linq;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    internal class Base64Image
    {
        public string ContentType { get; set; }
        public byte[] FileContents { get; set; }

        /// <summary>
        /// Expects a string such as "data:image/png;base64,AAAA". The text before the first ';'
        /// gives "data:image/png", and its last ':' part gives "image/png". Adding 7, the length of
        /// "base64,", to that marker's index gives the start of the payload. Input with no ';'
        /// makes Substring throw.
        /// </summary>
        internal static Base64Image Parse(string base64Content)
        {
            // An empty string is rejected with the same ArgumentNullException as null.
            if (string.IsNullOrEmpty(base64Content))
            {
                throw new ArgumentNullException("base64Content");
            }
                
            var dataLabelIndex = base64Content.IndexOf(";", StringComparison.OrdinalIgnoreCase);
            var dataLabel = base64Content.Substring(0, dataLabelIndex);
            var contentType = dataLabel.Split(':').Last();
            var startOfBase64Data = base64Content.IndexOf("base64,", StringComparison.OrdinalIgnoreCase) + 7;
            var fileContentsBase64 = base64Content.Substring(startOfBase64Data);
            var fileBytes = Convert.FromBase64String(fileContentsBase64);
            return new Base64Image
            {
                ContentType = contentType,
                FileContents = fileBytes
            };
        }

        public override string ToString()
        {
            // Re-encodes FileContents, so FileContents must be set before this is called.
            string baseString = $"data:{ContentType};base64,{Convert.ToBase64String(FileContents)}";
            return baseString;
        }
    }
}
