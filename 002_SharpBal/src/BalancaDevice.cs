/*
 * Talks to a serial scale by request and event. LerPeso clears the last weight and the received
 * flag, sends ENQ, then spins in a task until the port's DataReceived handler has read the reply,
 * parsed it in InterpretarRespostaPeso and stored it through OnReceberPeso. UltimoPesoLido and
 * pesoRecebido are the state shared between the waiting task and the serial event thread. Ativar
 * must open the port before LerPeso, and Timeout bounds both waits. Subclasses change the parsing
 * by overriding OnDataReceived or InterpretarRespostaPeso, or by changing decimais.
 */
using SharpBal.Devices.Filizola;
using System;
using System.Diagnostics;
using System.IO.Ports;
using System.Threading;
using System.Threading.Tasks;

namespace SharpBal
{
    /// <summary>
    /// Biblioteca de classes de manipulação de balanças SERIAL.
    /// </summary>
    public class BalancaDevice
    {
        #region Propriedades

        /// <summary>
        /// Set by Ativar and Desativar, so that calling either one twice does nothing the second
        /// time.
        /// </summary>
        public bool Ativo { get; set; } = false;

        public bool MonitorarBalanca { get; set; } = false;

        public decimal UltimoPesoLido { get => _ultimoPesoLido; set => _ultimoPesoLido = value; }

        private Timer _timerAuto;

        public string UltimaResposta { get; set; }

        internal SerialPort _serial = new SerialPort();

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _ultimoPesoLido = 0M;

        private bool processandoLeitura = false;

        /// <summary>
        /// Volatile, so the spinning task in LerPeso sees the write made on the serial event
        /// thread.
        /// </summary>
        private volatile bool pesoRecebido = false;

        /// <summary>
        /// Divisor applied to the parsed digits: with 1000, "01250" becomes 1.25. ToledoDevice sets
        /// it to 100.
        /// </summary>
        internal int decimais = 1000;


        #endregion Propriedades

        #region Eventos

        public delegate void OnReceberPesoEventHandler(object sender, decimal peso);

        public delegate void OnDataReceivedHandler(object sender, SerialDataReceivedEventArgs args);

        public delegate void OnLogHandler(string log);

        public event OnReceberPesoEventHandler ReceberPeso;

        public event OnDataReceivedHandler DataReceived;

        public event OnLogHandler OnLog;

        #endregion Eventos

        #region Métodos

        /// <summary>
        /// Construtor da classe.
        /// </summary>
        public BalancaDevice()
        {
            // Registered once, so every event raised by the port runs through OnDataReceived, or
            // through a subclass override of it.
            _serial.DataReceived += OnDataReceived;
            // The port's own default is an infinite wait; 2 s, as Device.LerSerial waits.
            Timeout = 2000;
        }

        /// <summary>
        /// Retorna a instancia do objeto SerialPort.
        /// </summary>
        /// <returns></returns>
        public SerialPort GetSerialPort()
        {
            return _serial;
        }

        #region Propriedades da classe SerialPort

        /// <summary>
        /// Porta serial.
        /// </summary>
        public string Porta { get => _serial.PortName; set => _serial.PortName = value; }

        /// <summary>
        /// Velocidade da comunicação serial.
        /// </summary>
        public int Baudrate { get => _serial.BaudRate; set => _serial.BaudRate = value; }

        /// <summary>
        /// Quantidade de bits.
        /// </summary>
        public int DataBits { get => _serial.DataBits; set => _serial.DataBits = value; }

        /// <summary>
        /// Parada da comunicação.
        /// </summary>
        public StopBits StopBits { get => _serial.StopBits; set => _serial.StopBits = value; }

        /// <summary>
        /// Negociar fluxo da comunicação.
        /// </summary>
        public Handshake Handshake { get => _serial.Handshake; set => _serial.Handshake = value; }

        /// <summary>
        /// Paridade da comunicação.
        /// </summary>
        public Parity Parity { get => _serial.Parity; set => _serial.Parity = value; }

        /// <summary>
        ///  Tempo máximo de espera na comunicação.
        /// </summary>
        public int Timeout { get => _serial.ReadTimeout; set => _serial.ReadTimeout = _serial.WriteTimeout = value; }

        #endregion Propriedades da classe SerialPort

        /// <summary>
        /// Desativa a conexão com a balanca.
        /// </summary>
        public void Desativar()
        {
            if (Ativo == false)
                return;

            _serial.Close();
            Ativo = false;
        }

        /// <summary>
        /// Ativa a conexão com a balanca.
        /// </summary>
        public void Ativar()
        {
            if (!Ativo)
            {
                _serial.Open();

                Ativo = true;
            }
        }

        /// <summary>
        /// Solicitar peso a balanca.
        /// </summary>
        public virtual void SolicitarPeso()
        {
            // Sends only the one-character ENQ request; the reply arrives later through
            // DataReceived, not here.
            _serial.Write(new char[] { (char)Const.ENQ }, 0, 1);
        }

       

        /// <summary>
        /// Polls ReadExisting in a task until it gets text, waiting at most Timeout ms; on timeout
        /// it cancels the task and returns an empty string.
        /// </summary>
        internal string LerString()
        {
            var resposta = String.Empty;
            var tokenSource = new CancellationTokenSource();

            var task = Task.Run(() => {
              // The loop stops at the first non-empty chunk, so a reply that arrives in several
              // pieces yields only its first piece.
              while (string.IsNullOrEmpty(resposta) && !tokenSource.Token.IsCancellationRequested)
                    resposta = _serial.ReadExisting();

                return resposta;
            }, tokenSource.Token);
           
            if (task.Wait(Timeout, tokenSource.Token))
            {
                OnLog?.Invoke("Leitura efetuada: " + resposta);
                return resposta;
            }
            else
            {
                OnLog?.Invoke("Leitura timeout");
                // Without the cancel, the polling task would keep reading the port in the
                // background after the timeout.
                tokenSource.Cancel();
                return String.Empty;
            }
        }

        /// <summary>
        /// Lê o peso atual da balança.
        /// </summary>
        /// <returns></returns>
        public decimal LerPeso()
        {
            // Any exception, such as a write to a closed port, gives -10, which is the same code a
            // reply starting with 'S' produces.
            try
            {
                // pesoRecebido marks the reply, so a reading of exactly zero also ends the wait.
                UltimoPesoLido = 0;
                pesoRecebido = false;

                // Both values are reset before the request goes out, so the reply to this request
                // cannot arrive before the reset.
                SolicitarPeso();

                var source = new CancellationTokenSource();

                var task = Task.Run(() =>
                {
                    // Busy-waits with no sleep until OnReceberPeso stores a value on the port's
                    // event thread.
                    while (!pesoRecebido && !source.Token.IsCancellationRequested)
                    {
                        // aguarda processamento do evento para preencher UltimoPesoLido
                    }

                    return UltimoPesoLido;
                }, source.Token);

                if (task.Wait(Timeout, source.Token))
                {
                    return UltimoPesoLido;
                }
                else
                {
                    OnLog?.Invoke("Leitura timeout");
                    source.Cancel();
                    // -9 means no reply came within Timeout; the other negative codes come from
                    // InterpretarRespostaPeso or from the catch.
                    return -9;
                }
            }
            catch (Exception)
            {
                return -10;
            }
        }

        /// <summary>
        /// Strips a leading STX, cuts at the first ETX or else CR, maps status letters to negative
        /// codes, and divides the parsed digits by decimais. Example: "\x0201250\x03" becomes
        /// "01250", which gives 1250 / 1000 = 1.25.
        /// </summary>
        internal virtual decimal InterpretarRespostaPeso(string resposta)
        {
            OnLog?.Invoke("IntepretarPeso: " + resposta);

            // Indexing at 0 needs non-empty text; OnDataReceived only calls this with non-empty
            // text.
            if (resposta[0] == Const.STX)
                resposta = resposta.Substring(1, resposta.Length - 1);

            // The check is > 0, so a terminator at position 0 is not cut off.
            if (resposta.IndexOf((char)Const.ETX) > 0)
                resposta = resposta.Substring(0, resposta.IndexOf((char)Const.ETX));
            else if (resposta.IndexOf((char)Const.CR) > 0)
                resposta = resposta.Substring(0, resposta.IndexOf((char)Const.CR));

            if (string.IsNullOrEmpty(resposta))
                return 0;

            // After trimming, a reply that starts with I, N or S returns -1, -2 or -10 instead of
            // a weight.
            switch (resposta.Trim()[0])
            {
                case 'I':
                    return -1;

                case 'N':
                    return -2;

                case 'S':
                    return -10;
            }

            // Only text longer than 10 characters is cut, and then to its first 6.
            if (resposta.Length > 10)
                resposta = resposta.Substring(0, 6);

            // If the parse fails, the value stays 0, so unreadable text reads as a weight of 0.
            decimal.TryParse(resposta, out decimal _pesoLido);

            _pesoLido = _pesoLido / decimais;

            return _pesoLido;
        }

        /// <summary>
        /// The weight is stored before the flag is raised, so LerPeso's task reads the new value
        /// once it sees the flag. ReceberPeso then fires on the thread that called this method.
        /// </summary>
        internal void OnReceberPeso(decimal peso)
        {
            UltimoPesoLido = peso;
            pesoRecebido = true;
            ReceberPeso?.Invoke(this, peso);
        }

        /// <summary>
        /// Every event is forwarded to DataReceived, but only Chars events are read and parsed.
        /// </summary>
        internal virtual void OnDataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            DataReceived?.Invoke(sender, e);

            if (e.EventType == SerialData.Chars && !processandoLeitura)
            {
                var resposta = LerString();

                if (!string.IsNullOrEmpty(resposta))
                {
                    var peso = InterpretarRespostaPeso(resposta);
                    OnReceberPeso(peso);
                }
            }
        }
    }

    #endregion Métodos
}
