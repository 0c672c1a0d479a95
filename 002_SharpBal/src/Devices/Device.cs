/*
 * Reads a weight synchronously for Balanca on the SerialPort that Balanca owns. LerPeso sends ENQ,
 * sleeps 200 ms, then LerSerial waits through LerString until the expected byte count arrives or a
 * timer sets _timeout. The text it reads goes to InterpretarRespostaPeso, which subclasses must
 * override because the base version throws.
 */
using System;
using System.IO.Ports;
using System.Threading;
using System.Timers;

namespace SharpBal.Devices
{
    public class Device
    {
        private bool _timeout = false;
        private Balanca _parent;
        private SerialPort _serial;
        private System.Timers.Timer timeoutPeso;

        public string UltimaResposta { get; set; }

        public decimal UltimoPesoLido { get; set; }

        public virtual int TamanhoResposta { get; protected set; } = 0;

        public Device(Balanca parent)
        {
            _parent = parent;
            _serial = parent.SerialPort;
        }

        public virtual string LerString(int timeout, int dataCount)
        {
            // A new timer is created on every call and is stopped and disposed once the wait ends.
            timeoutPeso = new System.Timers.Timer(timeout);
            timeoutPeso.Elapsed += (sender, e) =>
            {
                // Only the timer from the current call sets the flag.
                if (sender == timeoutPeso)
                    _timeout = true;
                ((System.Timers.Timer)sender).Enabled = false;
            };

            timeoutPeso.Start();

            // When dataCount > 0, the loop waits for exactly that many bytes (7 for
            // FilizolaDeviceOld). When dataCount is 0, any byte ends the wait.
            while (!_timeout && (dataCount > 0 ? _serial.BytesToRead != dataCount : _serial.BytesToRead == 0))
            {
            }

            timeoutPeso.Stop();
            timeoutPeso.Dispose();

            if (_serial.BytesToRead > 0)
            {
                char[] buffer = new char[_serial.BytesToRead];
                _serial.Read(buffer, 0, _serial.BytesToRead);
                return new string(buffer);
            }

            return string.Empty;
        }

        public virtual void LerSerial(int timeout = 2000)
        {
            var resposta = LerString(timeout, TamanhoResposta);

            if (!string.IsNullOrEmpty(resposta))
            {
                UltimaResposta = resposta;
                UltimoPesoLido = InterpretarRespostaPeso(resposta);
            }
            else
            {
                // On an empty reply, the response is null and the weight is 0.
                UltimaResposta = null;
                UltimoPesoLido = 0;
            }
        }

        public virtual void SolicitarPeso()
        {
            _serial.Write(new char[] { (char)Const.ENQ }, 0, 1);
        }

        public virtual decimal InterpretarRespostaPeso(string resposta)
        {
            throw new NotSupportedException();
        }

        public virtual decimal LerPeso(int timeout)
        {
            // The timeout flag is cleared only here, before each request.
            _timeout = false;
            SolicitarPeso();
            Thread.Sleep(200);
            LerSerial(2000);
            return UltimoPesoLido;
        }
    }
}
