using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Key and command helpers the order, purchase and product rules call on the context, written
    /// from those callers.
    /// </summary>
    public partial class DataBaseEntities
    {
        /// <summary>
        /// The next code of a table whose key the program hands out itself: the highest value of
        /// the column plus one (1 for an empty table). The table and column names come from the
        /// code, never from input.
        /// </summary>
        public int NovoCodigoSequencial_Int(string tabela, string coluna)
        {
            return Database.SqlQuery<int>("SELECT ISNULL(MAX(" + coluna + "), 0) + 1 FROM " + tabela).First();
        }

        /// <summary>
        /// The highest key (Cod) stored in the entity's table, 0 when it is empty.
        /// </summary>
        public int ConsultarMaxIdentity<T>() where T : class
        {
            var entidade = System.Linq.Expressions.Expression.Parameter(typeof(T), "e");
            var cod = System.Linq.Expressions.Expression.Convert(System.Linq.Expressions.Expression.Property(entidade, "Cod"), typeof(int?));
            return Set<T>().Max(System.Linq.Expressions.Expression.Lambda<System.Func<T, int?>>(cod, entidade)) ?? 0;
        }

        /// <summary>
        /// Runs a command given as text; with emTransacao the command runs inside a transaction
        /// (the open one or its own). Returns the number of rows it touched.
        /// </summary>
        public int ExecutaSQLCommandScalar(string sql, bool emTransacao = true)
        {
            return Database.ExecuteSqlCommand(emTransacao ? TransactionalBehavior.EnsureTransaction : TransactionalBehavior.DoNotEnsureTransaction, sql);
        }
    }
}
