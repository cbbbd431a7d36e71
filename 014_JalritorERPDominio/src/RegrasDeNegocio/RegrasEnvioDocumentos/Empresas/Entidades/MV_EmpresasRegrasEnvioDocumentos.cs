using RR = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Empresas.Entidades
{
    /// <summary>
    /// Model view das regras de envio de documentos - empresas
    /// </summary>
    public class MV_EmpresasRegrasEnvioDocumentos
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
        /// Código da empresa
        /// </summary>
        public int CodEmpresas { get; set; }

        /// <summary>
        /// Descrição da empresa
        /// </summary>
        public string Descricao { get; set; }

        /// <summary>
        /// Instância da tabela da regra de envio de documentos
        /// </summary>
        internal RR.TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
    }
}
