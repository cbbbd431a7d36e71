using System;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Marks a map: EntidadeRaiz = false for the tables that are only reached through another
    /// entity (items, movements, details).
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class TipoMapeamentoAttribute : Attribute
    {
        public bool EntidadeRaiz { get; set; } = true;
    }
}
