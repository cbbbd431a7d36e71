// Member of agrotoxico_TAB_ReceitaAgronomica that the e-signature documents (RegrasDeNegocio/IntegracaoPlugSign)
// match with the invoice items' Receituario, written from those users; the map leaves it to EF's conventions
// (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public partial class agrotoxico_TAB_ReceitaAgronomica
    {
        public string NumeroReceita { get; set; }
    }
}
