// Records and reads customer occurrences.
using System;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes
{
    public class ClientesOcorrencias
    {
        private DataBaseEntities _db;

        public ClientesOcorrencias(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Inserts the occurrence of an existing customer; its text is required.
        /// </summary>
        public TAB_ClientesOcorrencias Gravar(MV_ClientesOcorrencias ocorrencia, bool persisteEntidade = true)
        {
            if (!_db.TAB_Clientes.Any(x => x.Cod == ocorrencia.CodClientes))
                throw new RegraDeNegocioException("Cliente da ocorrência não foi encontrado.");
            if (string.IsNullOrWhiteSpace(ocorrencia.Texto))
                throw new RegraDeNegocioException("Texto da ocorrência não informado.");

            var tabOcorrencia = new TAB_ClientesOcorrencias
            {
                CodClientes = ocorrencia.CodClientes,
                CodEmpresas = ocorrencia.CodEmpresas,
                Data = ocorrencia.Data,
                Tipo = ocorrencia.TipoOcorrencia,
                Finalizado = ocorrencia.Finalizado,
                Texto = ocorrencia.Texto,
                CodUsuariosCriador = ocorrencia.CodUsuariosCriador
            };
            _db.TAB_ClientesOcorrencias.Add(tabOcorrencia);

            if (persisteEntidade)
                _db.SaveChanges();

            return tabOcorrencia;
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
