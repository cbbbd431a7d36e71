// Members of TAB_ClientesEmail that the customer e-mail rules (RegrasDeNegocio/Clientes/Email) read and
// write; the map leaves them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesEmail : EntidadeRN, IEntidade
    {
        public string Descricao { get; set; }
        public string Email { get; set; }
        public TipoEmail Tipo { get; set; }
        public bool? UtilizarSolicitacaoAssinaturaEletronicaEmail { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
