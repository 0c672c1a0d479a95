using System;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using SharpBal.Devices.Toledo;

namespace SharpBal.Example
{
    /// <summary>
    /// Lê um peso da balança (ou do substituto em stubs/Scale) e o imprime.
    /// Uso: mono SharpBal.Example.exe filizola|toledo PORTA
    /// </summary>
    class Program
    {
        [DllImport("__Internal")]
        static extern void mono_dllmap_insert(IntPtr imagem, string dll, string funcao, string dllDestino, string funcaoDestino);

        static void Main(string[] args)
        {
            string modelo = args[0], porta = args[1];

            // A pseudo-terminal has no DTR/RTS lines: Linux answers their ioctl with ENOTTY and Mono's SerialPort.Open
            // throws. That one native call (set_signal) goes to a pure function of the same library that never fails.
            mono_dllmap_insert(IntPtr.Zero, "MonoPosixHelper", "set_signal", "MonoPosixHelper", "Mono_Posix_Syscall_WEXITSTATUS");

            decimal peso;
            if (modelo == "toledo")
            {
                var toledo = new ToledoDevice { Porta = porta, Timeout = 2000 };
                toledo.Ativar();
                var serial = toledo.GetSerialPort();
                // Mono's SerialPort never raises DataReceived: call the handler it would run once the reply is waiting.
                Task.Run(() => { if (SpinWait.SpinUntil(() => serial.BytesToRead > 0, 2000)) toledo.OnDataReceived(serial, null); });
                peso = toledo.LerPeso();
                toledo.Desativar();
            }
            else
            {
                var balanca = new Balanca { Modelo = ModeloEnum.balFilizola, Port = porta };
                balanca.Ativar();
                peso = balanca.LerPeso();
                balanca.Desativar();
            }

            Console.WriteLine(Mensagem(peso));
        }

        static string Mensagem(decimal peso) => peso switch
        {
            -1 => "Peso instável",
            -2 => "Peso negativo",
            -9 => "A balança não respondeu (timeout)",
            -10 => "Sobrecarga ou erro na leitura",
            _ => $"Peso: {peso:0.000} kg"
        };
    }
}
