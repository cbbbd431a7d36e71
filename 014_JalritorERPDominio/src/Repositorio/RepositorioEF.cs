using System;
using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Entity Framework access to one table of the model. The rules set Context to the context they
    /// work in, so the next key is read inside their own transaction; without it the repository
    /// opens its own DataBaseEntities.
    /// </summary>
    public class RepositorioEF<T> where T : class
    {
        private DataBaseEntities _context;

        public DataBaseEntities Context
        {
            get { return _context ?? (_context = new DataBaseEntities()); }
            set { _context = value; }
        }

        /// <summary>
        /// The next value of the selected key: the highest one stored (among the rows the predicate
        /// keeps) plus one, or 1 on an empty table. With digitoVerificador the stored keys end in a
        /// check digit (modulo 11): it is dropped before counting on and computed for the new key.
        /// </summary>
        public long GetNext(Expression<Func<T, long>> selector, Expression<Func<T, bool>> predicate = null, bool digitoVerificador = false)
        {
            IQueryable<T> query = Context.Set<T>();
            if (predicate != null)
                query = query.Where(predicate);

            long maximo = query.Select(selector).DefaultIfEmpty(0).Max();

            if (!digitoVerificador)
                return maximo + 1;

            long proximo = maximo / 10 + 1;
            return proximo * 10 + DigitoModulo11(proximo);
        }

        /// <summary>
        /// The int form of GetNext, with the same filter and check digit.
        /// </summary>
        public int GetNext(Expression<Func<T, int>> selector, Expression<Func<T, bool>> predicate = null, bool digitoVerificador = false)
        {
            IQueryable<T> query = Context.Set<T>();
            if (predicate != null)
                query = query.Where(predicate);

            int maximo = query.Select(selector).DefaultIfEmpty(0).Max();

            if (!digitoVerificador)
                return maximo + 1;

            int proximo = maximo / 10 + 1;
            return proximo * 10 + (int)DigitoModulo11(proximo);
        }

        internal static long DigitoModulo11(long numero)
        {
            long soma = 0;
            int peso = 2;
            for (long n = numero; n > 0; n /= 10)
            {
                soma += (n % 10) * peso;
                peso = peso == 9 ? 2 : peso + 1;
            }

            long digito = 11 - (soma % 11);
            return digito >= 10 ? 0 : digito;
        }
    }
}
