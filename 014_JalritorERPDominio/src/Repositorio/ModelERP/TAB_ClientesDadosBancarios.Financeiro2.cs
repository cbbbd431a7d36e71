// Members of TAB_ClientesDadosBancarios that the customers' bank data import reads and writes (the
// bank, branch and account that identify a record, its notes, phone and active flag), written
// from that user; the map leaves them to EF's conventions. Validar runs the rules' validation of
// the base class.
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesDadosBancarios : EntidadeRN
    {
        public string Banco { get; set; }
        public string Agencia { get; set; }
        public string Conta { get; set; }
        public string ObservacoesBancarias { get; set; }
        public string Telefone { get; set; }
        public bool? Ativo { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
