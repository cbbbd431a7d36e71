using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades
{
    /// <summary>
    /// What the customer importer carries between rows: the codes it hands out itself (the rows
    /// are saved in batches, so the table's highest code does not move while a batch is pending)
    /// and the findings of the row being read.
    /// </summary>
    public class MV_ParametrosImportador
    {
        private GravarCliente _gravarCliente;
        private int? _ultimoCodigoCliente;
        private int? _ultimoCodigoTelefone;

        /// <summary>
        /// The findings of the current row, logged and cleared by the importer.
        /// </summary>
        public List<string> _inconformidades = new List<string>();

        /// <summary>
        /// Binds these parameters to the GravarCliente whose repositories give the first codes.
        /// </summary>
        public MV_ParametrosImportador asGravarCliente(GravarCliente gravarCliente)
        {
            _gravarCliente = gravarCliente;
            return this;
        }

        /// <summary>
        /// Each read hands out a new customer code and keeps it as the last one: first the table's
        /// next code, then the code after the last one handed out, with its check digit as the
        /// repository gives it (e.g. 125 is followed by 13 and its digit).
        /// </summary>
        public int UltimoCodigoCliente
        {
            get
            {
                if (_ultimoCodigoCliente.HasValue)
                {
                    int proximo = _ultimoCodigoCliente.Value / 10 + 1;
                    _ultimoCodigoCliente = proximo * 10 + (int)RepositorioEF<TAB_Clientes>.DigitoModulo11(proximo);
                }
                else
                    _ultimoCodigoCliente = _gravarCliente.PegaProximoCodigoCliente(true);

                return _ultimoCodigoCliente.Value;
            }
            set { _ultimoCodigoCliente = value; }
        }

        /// <summary>
        /// Reads the next phone code (the table's next code until one is set, then the one after
        /// it); GravarCliente sets the last code it used.
        /// </summary>
        public int UltimoCodigoTelefone
        {
            get { return _ultimoCodigoTelefone.HasValue ? _ultimoCodigoTelefone.Value + 1 : _gravarCliente.PegaProximoCodigoTelefone(true); }
            set { _ultimoCodigoTelefone = value; }
        }
    }
}
