using System;
using System.Linq;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Entity Framework access to one table of the context, as the rules call it: the next free
    /// code of a key. Context is the context the rule works on; without one a new context is
    /// opened.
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
        /// The highest key plus one, among the rows the predicate keeps (1 on an empty table).
        /// With digitoVerificador the keys end in a check digit: the number before it is
        /// incremented and given its modulo 11 digit (weights 2 to 9 from the right; a remainder
        /// of 0 or 1 gives 0), so after 1236 (123 and 6) comes 1244 (124 and 4).
        /// </summary>
        public int GetNext(Expression<Func<T, int>> selector, Expression<Func<T, bool>> predicate = null, bool digitoVerificador = false)
        {
            IQueryable<T> consulta = Context.Set<T>();
            if (predicate != null)
                consulta = consulta.Where(predicate);

            int maior = consulta.OrderByDescending(selector).Select(selector).FirstOrDefault();

            if (!digitoVerificador)
                return maior + 1;

            int numero = maior / 10 + 1;
            return numero * 10 + DigitoModulo11(numero);
        }

        private static int DigitoModulo11(int numero)
        {
            int soma = 0, peso = 2;
            for (int resto = numero; resto > 0; resto /= 10)
            {
                soma += (resto % 10) * peso;
                peso = peso == 9 ? 2 : peso + 1;
            }
            int r = soma % 11;
            return r < 2 ? 0 : 11 - r;
        }
    }
}
