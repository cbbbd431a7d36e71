using System;

namespace Jalritor.NFS_e.Entidade
{
    /// <summary>
    /// One cancellation reason as offered to the user: its code and description.
    /// </summary>
    public class MV_MotivoCancelamento
    {
        public virtual Int32 Cod { get; set; }
        public virtual string Descricao { get; set; }
    }
}
