/*
 * Checks whether a SAT device answers. Testar starts a background thread that asks the device for
 * its status, then polls once per second for the raw reply and parses it into retornoConsultaSAT.
 * If no reply comes within the given number of tries, it stores a made-up not-found result
 * instead. The worker thread and the polling loop share state only through retornoSAT and
 * retornoConsultaSAT.
 */
using Jalritor.SAT.Entidades;
using System;
using System.Runtime.InteropServices;
using System.Threading;

namespace Jalritor.SAT
{

    public class TestarSat
    {
        public RetornoConsultaSat retornoConsultaSAT { get; set; }

        private ModeloSat modeloSat { get; set; }
        private string retornoSAT { get; set; }
        public TestarSat(ModeloSat modeloSat)
        {
            this.modeloSat = modeloSat;
        }

        public void Testar(int numeroTentativas = 5)
        {
            Thread thread = new Thread(ProcessarTeste);
            thread.IsBackground = true;
            thread.Start();
            // With the default of 5 tries the wait lasts about five seconds, and a reply that
            // arrives after the last check is not parsed.
            for (int i = 0; i < numeroTentativas; i++)
            {
                if (retornoSAT != null)
                {
                    retornoConsultaSAT = TratarRetornoSat.TratarRetornoConsultarSAT(retornoSAT);
                    return;
                }
                Thread.Sleep(1000);
            }
            // A result is already set here when the worker's catch stored a 9098 error, so the
            // not-found result does not overwrite it.
            if (retornoConsultaSAT == null)
            {
                retornoConsultaSAT = TratarRetornoSat.TratarRetornoConsultarSAT($@"9099|9099|Não foi encontrado o SAT conectado após {numeroTentativas.ToString() } tentativas.||");
            }
        }


        private void ProcessarTeste()
        {

            TransmissãoSat transmissao = new TransmissãoSat();
            try
            {
                retornoSAT = Marshal.PtrToStringAnsi(transmissao.EquipamentoSat(this.modeloSat).ConsultarStatusSat(transmissao.GerarSessao()));
            }
            catch (Exception ex)
            {
                // An unmatched model gives a null device, so the NullReferenceException that
                // follows also ends up in this 9098 result.
                retornoConsultaSAT = TratarRetornoSat.TratarRetornoConsultarSAT($@"9098|9098|{ex.Message}||");
            }
        }

    }

}
