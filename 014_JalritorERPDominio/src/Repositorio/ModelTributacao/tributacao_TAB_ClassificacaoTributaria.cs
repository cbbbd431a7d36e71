// Entity class written from its map (tributacao_TAB_ClassificacaoTributariaMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelTributacao
{
	public partial class tributacao_TAB_ClassificacaoTributaria
	{
		public int Cod { get; set; }
	}
}
