/*
 * Carries one matrix between the query and save code: its key (zero or less means a new row on
 * save), the owning activity group and a description.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using System.CodeDom;
using System.ComponentModel.DataAnnotations;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Entidades
{
    public class MV_Matriz
    {
        public int Cod { get; set; }

        public int CodAtividadesGrupos { get; set; }

        public string Descricao { get; set; }
    }
}
