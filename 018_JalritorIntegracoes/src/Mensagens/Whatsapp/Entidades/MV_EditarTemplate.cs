/*
 * Shapes the JSON for editing a template: a category plus its components, with the body and header
 * component types and their example values.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Entidades
{
    public class MV_EditarTemplate
    {
        public string category { get; set; }
        /// <summary>
        /// Typed as object so that ComponenteCorpo and ComponenteCabecalho instances can share one
        /// list.
        /// </summary>
        public List<object> components { get; set; }
    }
    public class ComponenteCorpo
    {
        public string type { get; set; }
        public string text { get; set; }
        public ExampleCorpo example { get; set; }
    }
    public class ComponenteCabecalho
    {
        public string type { get; set; }
        public string format { get; set; }
        public ExampleCabecalho example { get; set; }
    }

    public class ExampleCorpo
    {
        public List<string[]> body_text { get; set; }
    }
    public class ExampleCabecalho
    {
        public List<string> header_handle { get; set; }
    }
}
