/*
 * Attribute that attaches Icone and CommandName strings to the element it decorates.
 */
using System;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex
{
    internal class ParametrosStatus : Attribute
    {
        public string Icone { get; set; }
        public string CommandName { get; set; }
    }
}
