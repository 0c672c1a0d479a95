using SharpBal.Devices.Filizola;
using System;
using System.Collections.Concurrent;
using System.IO.Ports;
using System.Threading;
using System.Timers;

namespace SharpBal
{
    /// <summary>
    /// Intefarce com os modelos de negócio.
    /// Ponto de entrada para lidar com modelos diferentes de balanças.
    /// </summary>
    public class Balanca
    {
        private SharpBal.Devices.Device _device;
        private ModeloEnum _modelo;
        private int _timeout;

        /// <summary>
        /// Estabelece com balança será gerenciada.
        /// </summary>
        public ModeloEnum Modelo
        {
            get
            {
                return _modelo;
            }

            set
            {
                switch (value)
                {
                    case ModeloEnum.balFilizola:
                        // Each assignment creates a new device bound to this instance's
                        // SerialPort.
                        _device = new FilizolaDeviceOld(this);
                        break;

                    default:
                        // Setting an unsupported model throws, and the previous device and model
                        // stay unchanged.
                        throw new Exception("Modelo desconhecido.");
                }

                _modelo = value;
            }
        }

        /// <summary>
        /// Porta serial.
        /// </summary>
        public string Port { get => SerialPort.PortName; set => SerialPort.PortName = value; }

        /// <summary>
        /// Velocidade da comunicação serial.
        /// </summary>
        public int Baudrate { get => SerialPort.BaudRate; set => SerialPort.BaudRate = value; }

        /// <summary>
        /// Paridade da comunicação.
        /// </summary>
        public Parity Parity { get => SerialPort.Parity; set => SerialPort.Parity = value; }

        /// <summary>
        /// Parada da comunicação.
        /// </summary>
        public StopBits StopBits { get => SerialPort.StopBits; set => SerialPort.StopBits = value; }

        /// <summary>
        ///  Tempo máximo de espera na comunicação.
        /// </summary>
        public int Timeout
        {
            get => _timeout;
            set
            {
                // Both port timeouts and the stored value change together; the stored value is
                // what LerPeso passes on.
                SerialPort.ReadTimeout = value;
                SerialPort.WriteTimeout = value;

                _timeout = value;
            }
        }

        /// <summary>
        /// Última resposta obtida no modelo.
        /// </summary>
        public string UltimaResposta { get => _device.UltimaResposta; }

        /// <summary>
        /// Último peso lido.
        /// </summary>
        public decimal UltimoPesoLido { get => _device.UltimoPesoLido; }

        /// <summary>
        /// Ativar serial.
        /// </summary>
        public void Ativar()
        {
            SerialPort.Open();
        }

        /// <summary>
        /// Desativar serial.
        /// </summary>
        public void Desativar()
        {
            SerialPort.Close();
        }

        /// <summary>
        /// Executa leitura do peso.
        /// </summary>
        /// <returns></returns>
        public decimal LerPeso()
        {
            // Requires Modelo to be set first; the device runs its own fixed waits, and the
            // timeout is passed on for devices that use it.
            return _device.LerPeso(_timeout);
        }

        /// <summary>
        /// One port shared by this class and its device; the Port, Baudrate and other settings
        /// write straight to it.
        /// </summary>
        internal SerialPort SerialPort = new SerialPort();
    }
}
