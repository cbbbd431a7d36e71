using System;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A bank account as the mobile app reads it: whether the signed-in user reaches it and may issue bank slips on it.
    /// </summary>
    public class Banco
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool PossuiAcesso { get; set; }
        public bool EmiteBoleto { get; set; }
        public int CodEmpresa { get; set; }
    }
}
