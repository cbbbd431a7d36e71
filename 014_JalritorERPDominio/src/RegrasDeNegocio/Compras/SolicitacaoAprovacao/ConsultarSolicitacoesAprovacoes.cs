/*
 * Holds a database context for approval-request lookups. It uses the context passed in, or creates
 * a new one when the argument is null or omitted.
 */
#region Usings

using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.SolicitacaoAprovacao.Entidades;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.SolicitacaoAprovacao
{
    public class ConsultarSolicitacoesAprovacoes
    {
        #region Atributos

        private DataBaseEntities _db;

        #endregion

        #region Construtores

        public ConsultarSolicitacoesAprovacoes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        #endregion

    }
}
