/*
 * Code and description of an SQL routine, as produced by CarregarDados.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL.Entidades {
	public class MV_ConsultaRotinasAutomaticasRotinasSQL {
		public int Cod { get; set; }
		public string Descricao { get; set; }
	}
}
