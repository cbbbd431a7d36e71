/*
 * Builds a deferred query listing the natures of operation linked to one ICMS rule. Each link row
 * is joined to its nature record and the results are ordered by link key.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao
{
    public class ConsultarRegrasICMSNaturezaOperacao
    {
        DataBaseEntities _db;

        public ConsultarRegrasICMSNaturezaOperacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_NaturezasOperacaoRegrasICMS> CarregarDadosNatureza(int codRegrasICMS)
        {
            var iq = from regNat in _db.TAB_RegrasICMSNaturezaOperacao
                     join nat in _db.TAB_NaturezaOperacao
                     on regNat.CodNaturezaOperacao equals nat.Cod
                     where regNat.CodRegrasICMS == codRegrasICMS
                     orderby regNat.Cod
                     select new MV_NaturezasOperacaoRegrasICMS
                     {
                         // Cod is the link row key, the value the exclusion class looks up.
                         // Descricao puts the nature key in front of its description, so key 5
                         // with description Venda yields "5 - Venda".
                         Cod = regNat.Cod,
                         CodNaturezaOperacao = nat.Cod,
                         Descricao = nat.Cod + " - " + nat.Descricao
                     };
            return iq;
        }
    }
}
