// Written from its caller (the automatic message routine, which records each customer it messaged):
// records a customer occurrence.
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
    }
}
