/*
 * Parses replies from the Filizola scale model for Balanca. It expects 7-byte replies, strips STX,
 * cuts at ETX or CR, maps I, N and S to -1, -2 and -10, and divides the parsed digits by 1000.
 */
using System;
using System.IO.Ports;
using System.Timers;

namespace SharpBal.Devices.Filizola
{
    public class FilizolaDeviceOld : Device
    {
        public override int TamanhoResposta { get => base.TamanhoResposta; protected set => base.TamanhoResposta = value; }

        public FilizolaDeviceOld(Balanca parent) : base(parent)
        {
            // LerString waits for exactly this many bytes before it reads.
            TamanhoResposta = 7;
        }

        public override decimal InterpretarRespostaPeso(string resposta)
        {
            if (resposta[0] == Const.STX)
                resposta = resposta.Substring(1, resposta.Length - 1);

            if (resposta.IndexOf((char)Const.ETX) > 0)
                resposta = resposta.Substring(0, resposta.IndexOf((char)Const.ETX));
            else if (resposta.IndexOf((char)Const.CR) > 0)
                resposta = resposta.Substring(0, resposta.IndexOf((char)Const.CR));

            if (string.IsNullOrEmpty(resposta))
                return 0;

            switch (resposta.Trim()[0])
            {
                case 'I':
                    return -1;

                case 'N':
                    return -2;

                case 'S':
                    return -10;
            }

            decimal _pesoLido = 0;

            if (resposta.Length > 10)
                resposta = resposta.Substring(0, 6);

            // Example: "\x0200850\x03" (seven bytes) becomes "00850", so the weight is 850 / 1000
            // = 0.85; a failed parse gives 0.
            decimal.TryParse(resposta, out _pesoLido);

            return _pesoLido / 1000;
        }
    }
}
