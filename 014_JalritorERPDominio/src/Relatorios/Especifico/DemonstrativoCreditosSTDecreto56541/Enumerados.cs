using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Especifico.DemonstrativoCreditosSTDecreto56541
{
    /// <summary>
    /// Enums of the ST credits statement (Decree 56,541), referenced as Enumerados.Name.
    /// </summary>
    public class Enumerados
    {
        /// <summary>
        /// The statement's layout: per product with its purchase notes, or the flat list of notes
        /// for the e-CAC file.
        /// </summary>
        public enum LayoutDemonstrativoCreditosSTDecreto56541
        {
            [Description("Padrão")]
            Padrao = 0,

            [Description("e-CAC")]
            ECac = 1
        }
    }
}
