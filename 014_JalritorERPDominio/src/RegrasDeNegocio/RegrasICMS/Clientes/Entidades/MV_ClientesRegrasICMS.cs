using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes.Entidades
{
    /// <summary>
    /// Classe que mapeará os dados para a grid de edição das regras do ICMS, utilizada para filtrar os cliente da regra de ICMS
    /// </summary>
    public sealed class MV_ClientesRegrasICMS
    {

        #region " Campos "
        /// <summary>
        /// Chave primária e representa o código do Cliente Regra Icms
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Código da Regra icms que pertence este cliente
        /// </summary>
        public int CodRegrasICMS { get; set; }

        /// <summary>
        /// Representa o código do cliente, campo utilizado para o relacionamento das tabelas.
        /// </summary>
        public int CodClientes { get; set; }

        /// <summary>
        /// Descrição destinada a identificar o cliente.
        /// </summary>
        public string Descricao { get; set; }

        /// <summary>
        /// Internal, so only this assembly sets it. When set, Gravar links through this navigation
        /// instead of CodRegrasICMS, which lets a new rule and its customers be saved in one
        /// SaveChanges.
        /// </summary>
        internal TAB_RegrasICMS TAB_RegrasICMS { get; set; }

        #endregion

        public MV_ClientesRegrasICMS()
        {
        }
    }
}
