/*
 * Alert entity that may reference a message-sending configuration through a nullable code, and
 * that owns its criteria and recipients, two sets the constructor starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Alertas
	{
		public TAB_Alertas()
		{
			this.TAB_AlertasCriterios = new HashSet<TAB_AlertasCriterios>();
			this.TAB_AlertasDestinatarios = new HashSet<TAB_AlertasDestinatarios>();
		}

		public int Cod { get; set; }
		public int? CodConfiguradorEnvioMensagem { get; set; }

		public virtual TAB_ConfiguradorEnvioMensagem TAB_ConfiguradorEnvioMensagem { get; set; }
		public virtual ICollection<TAB_AlertasCriterios> TAB_AlertasCriterios { get; set; }
		public virtual ICollection<TAB_AlertasDestinatarios> TAB_AlertasDestinatarios { get; set; }
	}
}
