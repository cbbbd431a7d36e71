using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCobranca.Entidades
{
    /// <summary>
    /// A collection note on a title: what was done to collect it, when and by whom.
    /// </summary>
    public class MV_TitulosCobranca
    {
        public int Cod { get; set; }
        public int CodFinanceiroTitulos { get; set; }
        public DateTime Data { get; set; }
        public string Texto { get; set; }
        public int CodUsuariosCriacao { get; set; }
        public bool Editar { get; set; }
    }
}
