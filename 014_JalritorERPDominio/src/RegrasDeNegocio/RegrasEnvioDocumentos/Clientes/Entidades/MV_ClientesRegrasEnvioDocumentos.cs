using RR = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Clientes.Entidades
{
    /// <summary>
    /// Model view das regras de envio de documentos - clientes
    /// </summary>
    public class MV_ClientesRegrasEnvioDocumentos
    {
        /// <summary>
        /// Código da regra de envio de documentos
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Código da regra de envio de documentos
        /// </summary>
        public int CodRegrasEnvioDocumentos { get; set; }

        /// <summary>
        /// Código do cliente
        /// </summary>
        public int CodClientes { get; set; }

        /// <summary>
        /// Descrição do cliente
        /// </summary>
        public string Descricao { get; set; }

        /// <summary>
        /// Instância da tabela da regra de envio de documentos
        /// </summary>
        internal RR.TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
    }
}
