using RR = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Empresas
{
    /// <summary>
    /// Classe para exclusão de regras de envio de documentos - empresas
    /// </summary>
    public class ExcluirRegrasEnvioDocumentosEmpresas
    {
        /// <summary>
        /// Instância da classe de acesso aos dados
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Construtor padrão da classe
        /// </summary>
        /// <param name="db">Repositório gerenciador da instância da classe</param>
        public ExcluirRegrasEnvioDocumentosEmpresas(DataBaseEntities db = null)
        {
            // A context passed in lets these deletions join the caller's unit of work. Without
            // one, the class creates its own context.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Método para excluir uma determinada regra de envio de documentos
        /// </summary>
        /// <param name="codRegrasEnvioDocumentosEmpresas">Código da regra de envio de documentos</param>
        /// <param name="persisteEntidade">Indica se as alterações serão persistidas na base de dados</param>
        public void Excluir(int codRegrasEnvioDocumentosEmpresas, bool persisteEntidade = true)
        {
            // Find looks at entities already tracked by the context before querying the database.
            RR.TAB_RegrasEnvioDocumentosEmpresas tabRegrasEnvioDocumentosEmpresas = _db.TAB_RegrasEnvioDocumentosEmpresas.Find(codRegrasEnvioDocumentosEmpresas);
            // An unknown code throws instead of being ignored, so a stale code is reported.
            if (tabRegrasEnvioDocumentosEmpresas == null)
                throw new RegraDeNegocioException("Não foi possível remover, empresa da regra de envio de documentos não encontrada");

            // Validation runs before Remove, so a failing check leaves the entity unmarked.
            tabRegrasEnvioDocumentosEmpresas.Validar(TipoDeValidacao.Excluir, _db);

            // Remove only marks the entity as deleted. Nothing reaches the database until
            // SaveChanges.
            _db.TAB_RegrasEnvioDocumentosEmpresas.Remove(tabRegrasEnvioDocumentosEmpresas);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Método para excluir regras de envio de documentos
        /// </summary>
        /// <param name="codRegrasEnvioDocumentosEmpresas">Lista de regras de envio de documentos para excluir</param>
        /// <param name="persisteEntidade">Indica se as alterações serão persistidas na base de dados</param>
        public void Excluir(List<int> codRegrasEnvioDocumentosEmpresas, bool persisteEntidade = true)
        {
            // Each item is removed without saving, and SaveChanges runs once at the end. If one
            // item throws, the earlier ones stay marked deleted in the context but unsaved.
            foreach (int cod in codRegrasEnvioDocumentosEmpresas)
            {
                Excluir(cod, false);
            }

            // With an empty list and persisteEntidade true, this still saves any other changes
            // pending in the context.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
