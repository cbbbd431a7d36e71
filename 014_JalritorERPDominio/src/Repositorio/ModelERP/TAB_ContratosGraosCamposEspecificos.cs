// Entity class: a grain contract's value of a specific field, as its CPR sibling holds one.
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContratosGraosCamposEspecificos
	{
		public int Cod { get; set; }
		public Nullable<int> CodCamposEspecificos { get; set; }

		public virtual TAB_CamposEspecificos TAB_CamposEspecificos { get; set; }
	}
}
