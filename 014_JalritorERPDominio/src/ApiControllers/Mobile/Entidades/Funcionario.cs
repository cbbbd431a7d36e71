/*
 * Employee record with activity and access flags; unlike several records here, its
 * DataUltimaAlteracao has no JsonIgnore, so it is serialized.
 */
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class Funcionario
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool Ativo { get; set; }
        public int CodEmpresa { get; set; }
        public bool PossuiAcesso { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
