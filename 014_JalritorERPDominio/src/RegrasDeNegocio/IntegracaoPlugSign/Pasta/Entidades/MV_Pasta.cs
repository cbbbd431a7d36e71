/*
 * Carries a folder's optional Id, its description text and its TipoPasta kind.
 */
using Jalritor.Integracoes.PlugSign;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Pasta.Entidades
{
    public class MV_Pasta
    {
        public Nullable<int> Id { get; set; }
        public string Descricao { get; set; }
        public TipoPasta TipoPasta { get; set; }
    }
}
