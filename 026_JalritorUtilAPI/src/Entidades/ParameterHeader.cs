/*
 * Carries one name and value pair as two settable strings.
 */
using System.Net.Http.Headers;

namespace Jalritor.Util.API.Entidades
{
    public class ParameterHeader
    {
        public string Name { get; set; }
        public string Value { get; set; }
    }
}
