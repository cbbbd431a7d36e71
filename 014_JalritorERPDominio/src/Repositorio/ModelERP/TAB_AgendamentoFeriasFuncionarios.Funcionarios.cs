// Members of TAB_AgendamentoFeriasFuncionarios that the employee rules (RegrasDeNegocio/Funcionarios) read and write; the map leaves them to EF's conventions
// (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_AgendamentoFeriasFuncionarios : EntidadeRN, IEntidade
    {
        public int CodFuncionarios { get; set; }
        public DateTime DataInicioAgendamentoFerias { get; set; }
        public DateTime DataFinalAgendamentoFerias { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
