// Members of TAB_Telefones that the APIs' customer phones (the table a phone belongs to, by name) read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Telefones
    {
        public string Tabela { get; set; }
        public string Descricao { get; set; }
        /// <summary>
        /// A label of the number (whose phone it is).
        /// </summary>
        public string DescricaoTelefone { get; set; }
    }
}
