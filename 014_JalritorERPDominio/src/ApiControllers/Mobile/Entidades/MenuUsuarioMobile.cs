/*
 * Holds one menu code with an error text, and a result that splits menu codes into valid and
 * invalid lists, both null until assigned.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class MenuUsuarioMobile
    {
        public int CodMenu { get; set; }
        public string Erro { get; set; }
    }

    public class MenuUsuarioMobileRetorno
    {
        public List<int> Validos { get; set; }
        public List<int> Invalidos { get; set; }
    }
}
