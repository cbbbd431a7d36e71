/*
 * Stores a list of grid rows as a JSON string in the page's session and reads it back, optionally
 * filtered. The key joins the row type's full name with the user code, so each user gets a
 * separate entry per row type. Rows are written with GravaDadosSessao, read with either
 * PegaDadosSessao, and removed with LimpaSessao or Dispose.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI;
using Evvavex.Serialization.Json;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    /// <summary>
    /// Keeps a grid's rows in the session as JSON, with one entry per row type and active user.
    /// </summary>
    public abstract class GridViewSession<T> : IDisposable where T : class
    {
        private string SESSION_ID { get; set; }
        private Page _page { get; set; }

        public GridViewSession(ref Page page, int codUsuarioAtivo)
        {
            var t = typeof(T).FullName;
            _page = page;
            // For a row type named Vendas.Item and user 42 the key is "Vendas.Item_42".
            SESSION_ID = $"{t}_{codUsuarioAtivo}";
        }

        public void GravaDadosSessao(List<T> dados)
        {
            _page.Session[SESSION_ID] = JsonHelper.SerializeObject(dados);
        }

        public List<T> PegaDadosSessao()
        {
            if (_page.Session[SESSION_ID] == null)
                return null;

            // Each read deserializes a new list, so changes to the returned rows reach the session
            // only through another GravaDadosSessao call.
            return JsonHelper.DeserializeObject<List<T>>(_page.Session[SESSION_ID]);
        }

        public List<T> PegaDadosSessao(Expression<Func<T, bool>> filters)
        {
            if (_page.Session[SESSION_ID] == null)
                return null;

            var lstDados = JsonHelper.DeserializeObject<List<T>>(_page.Session[SESSION_ID]);

            return lstDados.AsQueryable().Where(filters).ToList();
        }

        public void Dispose()
        {
            if (_page.Session[SESSION_ID] != null)
                _page.Session.Remove(SESSION_ID);
        }

        public void LimpaSessao()
        {
            if (_page.Session[SESSION_ID] != null)
                Dispose();
        }
    }
}
