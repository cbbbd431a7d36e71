/*
 * Holds one client link of a TAB_RegrasEnvioDocumentos rule: its Cod, the rule and client codes,
 * and a Descricao.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Clientes.Entidades
{
    public class MV_ClientesRegrasEnvioDocumentos
    {
        public int Cod { get; set; }
        public int CodRegrasEnvioDocumentos { get; set; }
        public int CodClientes { get; set; }
        public string Descricao { get; set; }

        /// <summary>
        /// Internal slot for the parent rule entity, settable only within this assembly, with the
        /// same shape as in MV_ArquivosRegrasEnvioDocumentos.
        /// </summary>
        internal TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
    }
}
