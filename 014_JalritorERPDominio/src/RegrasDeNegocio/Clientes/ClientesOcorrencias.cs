using System;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes
{
    /// <summary>
    /// A customer's occurrences (TAB_ClientesOcorrencias) as text for the documents opened for them.
    /// </summary>
    public class ClientesOcorrencias
    {
        private DataBaseEntities _db;

        public ClientesOcorrencias(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The texts of the customer's unfinished occurrences of the kind, of the company or of no
        /// company, oldest first and one per line; empty when there is none.
        /// </summary>
        public string RetornaOcorrencias(int codEmpresas, int codClientes, TipoOcorrencia tipo)
        {
            var textos = _db.TAB_ClientesOcorrencias
                .Where(oc => oc.CodClientes == codClientes && oc.Tipo == tipo && oc.Finalizado != true
                          && (oc.CodEmpresas == null || oc.CodEmpresas == codEmpresas))
                .OrderBy(oc => oc.Cod)
                .Select(oc => oc.Texto)
                .ToList()
                .Where(texto => !string.IsNullOrWhiteSpace(texto));

            return string.Join(Environment.NewLine, textos);
        }
    }
}
