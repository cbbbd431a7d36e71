using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes.Entidades;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes
{
    /// <summary>
    /// Classe responsável por gravar os clientes que vão ser utilizadas na regra de ICMS
    /// </summary>
    public sealed class GravarRegrasICMSClientes
    {
        #region " Atributos "

        private readonly DataBaseEntities _db;

        #endregion

        #region " Construtores "

        /// <summary>
        /// Construtor da classe que grava os clientes que vão ser utilizadas na regra de ICMS
        /// </summary>
        /// <param name="db">Objeto responsável pela conexão com o banco de dados</param>
        public GravarRegrasICMSClientes(DataBaseEntities db)
        {
            // With no context supplied, the class opens its own, and the new link is added to that
            // context only.
            _db = db ?? new DataBaseEntities();
        }

        #endregion

        #region " Métodos Públicos "

        /// <summary>
        /// Método que executa a gravação dos clientes que vão ser utilizadas na regra de ICMS
        /// </summary>
        /// <param name="mvRegrasICMSClientes">Entide contendo os dados dos clientes da regra de ICMS</param>
        /// <param name="persisteEntidade">Indica se é para persistir a entidade no banco de dados</param>
        public TAB_RegrasICMSClientes Gravar(MV_ClientesRegrasICMS mvRegrasICMSClientes, bool persisteEntidade = true)
        {
            // Each call adds a new link row and never updates an existing one. If the rule has no
            // code yet, the link is attached through the TAB_RegrasICMS navigation, and Entity
            // Framework sets the key when both are saved.
            TAB_RegrasICMSClientes tabRegrasICMSClientes = new TAB_RegrasICMSClientes();
            TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Gravar;

            //Verifica se é uma nova entidade por causa do cabeçalho, para evitar que eles tenham relacionamentos duplicados no banco de dados
            if (mvRegrasICMSClientes.TAB_RegrasICMS != null)
                tabRegrasICMSClientes.TAB_RegrasICMS = mvRegrasICMSClientes.TAB_RegrasICMS;
            else
                tabRegrasICMSClientes.CodRegrasICMS = mvRegrasICMSClientes.CodRegrasICMS;

            tabRegrasICMSClientes.CodClientes = mvRegrasICMSClientes.CodClientes;

            //Realiza a validação das informações
            tabRegrasICMSClientes.Validar(tipoDeValidacao, _db);

            //Adiciona ao contexto do Entity Framework
            _db.TAB_RegrasICMSClientes.Add(tabRegrasICMSClientes);

            // With false, the insert stays pending. Any key the database generates appears on the
            // returned entity only after SaveChanges runs.
            if (persisteEntidade)
                _db.SaveChanges();

            // The tracked entity is returned so the caller can read its key once it has been
            // saved.
            return tabRegrasICMSClientes;
        }

        #endregion
    }
}
