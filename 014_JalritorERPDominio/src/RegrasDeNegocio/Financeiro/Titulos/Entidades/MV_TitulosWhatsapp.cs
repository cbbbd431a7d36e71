/*
 * Bundles a template code, a provider code and named string tags; it holds no logic.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Titulos.Entidades
{
    public class MV_TitulosWhatsapp
    {
        public int CodTemplates { get; set; }
        public int CodProvedor { get; set; }
        public Dictionary<string,string> Tags { get; set; }
    }
}
