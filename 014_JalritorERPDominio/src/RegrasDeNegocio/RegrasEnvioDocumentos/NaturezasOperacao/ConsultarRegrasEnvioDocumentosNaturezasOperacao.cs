/*
 * Reads the operation natures linked to one document-sending rule and shapes them into view models
 * that include each nature's description.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao.Entidades;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao
{
    public class ConsultarRegrasEnvioDocumentosNaturezasOperacao
    {
        DataBaseEntities _db;

        /// <summary>
        /// Passing an existing context lets this query share one unit of work with the save and
        /// delete classes. Without one, it opens its own context.
        /// </summary>
        public ConsultarRegrasEnvioDocumentosNaturezasOperacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// The inner join drops links whose nature code is null or matches no TAB_NaturezaOperacao
        /// row. The cast to int? lets the nullable link column be compared with the nature key. The
        /// query is deferred and runs on _db only when enumerated, ordered by link code.
        /// </summary>
        public IQueryable<MV_NaturezasOperacaoRegrasEnvioDocumentos> CarregarDadosNaturezas(int codRegrasEnvioDocumentos)
        {
            return from rnat in _db.TAB_RegrasEnvioDocumentosNaturezas
                   join nat in _db.TAB_NaturezaOperacao on rnat.CodNaturezaOperacao equals (int?)nat.Cod
                   where rnat.CodRegrasEnvioDocumentos == codRegrasEnvioDocumentos
                   orderby rnat.Cod
                   select new MV_NaturezasOperacaoRegrasEnvioDocumentos()
                   {
                       // Reading .Value is safe here because the where clause keeps only rows
                       // whose rule code equals the given int. A null code never passes that
                       // filter.
                       Cod = rnat.Cod,
                       CodRegrasEnvioDocumentos = rnat.CodRegrasEnvioDocumentos.Value,
                       CodNaturezaOperacao = nat.Cod,
                       Descricao = nat.Descricao
                   };
        }
    }
}
