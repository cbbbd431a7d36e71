/*
 * Holds the JSON reply of the lote query: Deserialize reads Id and Numero and sets ContemErro when
 * Id is 0, which also covers a body carrying no Id at all.
 */
using Evvavex.Serialization.Json;


namespace Jalritor.NFS_e.Softplan_1_0.Serializacao
{
    public class ConsultaCodigoVerificacaoResponse
    {
        public int Id { get; set; }

        public int Numero { get; set; }

        public bool ContemErro { get;private set; }

        public static ConsultaCodigoVerificacaoResponse Deserialize(string json)
        {
            var resposta = JsonHelper.DeserializeObject<ConsultaCodigoVerificacaoResponse>(json);
            resposta.VerificaErro();
            return resposta;
        }

        private void VerificaErro()
        {
            ContemErro = Id == 0;
        }

        public override string ToString()
        {
            return Id.ToString();
        }
    }
}
