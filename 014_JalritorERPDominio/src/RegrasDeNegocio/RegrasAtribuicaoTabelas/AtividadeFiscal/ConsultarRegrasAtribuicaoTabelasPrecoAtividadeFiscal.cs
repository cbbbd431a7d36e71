/*
 * Lists the fiscal-activity entries attached to one price-table assignment rule. It joins each
 * link row to its fiscal activity to get the description. The constructor either shares a caller's
 * context or creates its own.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal
{
    public class ConsultarRegrasAtribuicaoTabelasPrecoAtividadeFiscal
    {
        private DataBaseEntities _db;
        public ConsultarRegrasAtribuicaoTabelasPrecoAtividadeFiscal(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns a deferred query that runs only when enumerated, so the context must still be
        /// alive then. The inner join drops link rows whose activity is missing, and an unknown
        /// codRegras gives an empty sequence.
        /// </summary>
        public IQueryable<MV_RegrasAtribuicaoTabelasPrecoAtividadeFiscal> CarregarDadosAtividadeFiscal(int codRegras)
        {
            var entidades = from reAtv in _db.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal
                            join atv in _db.TAB_ClientesAtividadeFiscal on reAtv.CodClientesAtividadeFiscal equals atv.Cod
                            where reAtv.CodRegrasAtribuicaoTabelasPreco == codRegras
                            orderby reAtv.Cod
                            select new MV_RegrasAtribuicaoTabelasPrecoAtividadeFiscal
                            {
                                Cod = reAtv.Cod,
                                CodClientesAtividadeFiscal = atv.Cod,
                                Descricao = atv.Descricao
                            };

            return entidades;
        }
    }
}
