/*
 * Generic data-access contract for a reference type T. Queries come back as IQueryable, built from
 * expression trees a provider can translate, or as IEnumerable; GetNext has int and long
 * overloads, chosen by the selector's result type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Contrato de acesso aos dados de uma entidade.
    /// </summary>
    public interface IRepositorio<T> where T : class
    {
        IQueryable<T> Get(Expression<Func<T, bool>> predicate);

        IQueryable<T> Get();

        IEnumerable<T> GetAll();

        long GetNext(Expression<Func<T, long>> selector, Expression<Func<T, bool>> predicate = null, bool digitoVerificador = false);

        int GetNext(Expression<Func<T, int>> selector, Expression<Func<T, bool>> predicate = null, bool digitoVerificador = false);

        /// <summary>
        /// Takes a Func, not an Expression, so the ordering key is a compiled delegate and cannot
        /// become part of a query tree.
        /// </summary>
        IEnumerable<T> GetAllOrderBy(Func<T, object> keySelector);

        IEnumerable<T> GetAllOrderByDescending(Func<T, object> keySelector);

        T First(Expression<Func<T, bool>> predicate);

        T Find(params object[] key);

        void Add(T entity);

        void Update(T entity);

        void Excluir(Func<T, bool> predicate);

        void Delete(T entity);

        void NotModify(T entity, Expression<Func<T, object>> property);

        void Commit();

        void Dispose();
    }
}
