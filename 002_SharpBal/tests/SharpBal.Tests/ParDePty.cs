using System;
using System.Diagnostics;
using System.IO;
using System.IO.Ports;
using System.Runtime.InteropServices;
using System.Threading;

/// <summary>
/// A socat pseudo-terminal pair: the library opens Porta, the test answers as the scale on Escala.
/// </summary>
sealed class ParDePty : IDisposable
{
    [DllImport("__Internal")]
    static extern void mono_dllmap_insert(IntPtr imagem, string dll, string funcao, string dllDestino, string funcaoDestino);

    static ParDePty()
    {
        // A pty has no DTR/RTS lines: Linux answers their ioctl with ENOTTY and Mono's SerialPort.Open throws.
        // That one native call (set_signal) goes to a pure function of the same library that never fails.
        mono_dllmap_insert(IntPtr.Zero, "MonoPosixHelper", "set_signal", "MonoPosixHelper", "Mono_Posix_Syscall_WEXITSTATUS");
    }

    readonly Process socat;
    public readonly string Porta;
    public readonly SerialPort Escala;

    public ParDePty()
    {
        var nome = Path.Combine(Path.GetTempPath(), "sharpbal-" + Guid.NewGuid().ToString("N"));
        Porta = nome + "-a";
        socat = Process.Start(new ProcessStartInfo("socat", $"pty,raw,echo=0,link={Porta} pty,raw,echo=0,link={nome}-b") { UseShellExecute = false });
        for (var i = 0; i < 50 && !File.Exists(nome + "-b"); i++)
            Thread.Sleep(100);
        Escala = new SerialPort(nome + "-b") { ReadTimeout = 3000 };
        Escala.Open();
    }

    public void Dispose()
    {
        Escala.Close();
        socat.Kill();
        socat.WaitForExit();
    }
}
