/*
 * Reads Toledo scale frames by replacing BalancaDevice's event handling. After a short pause it
 * reads all pending bytes and finds the first STX. It then collects digits from that STX and the
 * eight bytes after it, skipping '.' and STX and stopping at ETX or CR. A weight is reported
 * through OnReceberPeso only when exactly five digits were collected.
 */
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Text;
using System.Threading;

namespace SharpBal.Devices.Toledo
{
    public class ToledoDevice : BalancaDevice
    {
        public ToledoDevice()
        {
            decimais = 100;
        }

        internal override void OnDataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            // Every exception is swallowed, so a failed read on the event thread just reports no
            // weight.
            try
            {
                // The pause gives the rest of the frame time to arrive before BytesToRead is
                // taken.
                Thread.Sleep(120);
                if (_serial.IsOpen)
                {
                    int to_read = _serial.BytesToRead;
                    byte[] buffer = new byte[to_read];
                    int l = _serial.Read(buffer, 0, to_read);

                    var index = Array.FindIndex(buffer, item => item == 2);

                    var str = new List<byte>();
                    if (index > -1)
                    {
                        for (var i = 0; i <= 8; i++)
                        {
                            var indexBuffer = index + i;
                            if (to_read <= indexBuffer)
                            {
                                break;
                            }
                            // Bytes 46 ('.') and 2 (STX) are skipped, 48–57 are digits, and 3
                            // (ETX) or 13 (CR) end the scan; any other byte is skipped.
                            if (buffer[indexBuffer] == 46 || buffer[indexBuffer] == 2)
                            {
                                continue;
                            }
                            if (buffer[indexBuffer] >= 48 && buffer[indexBuffer] <= 57)
                            {
                                str.Add(buffer[index + i]);
                                continue;
                            }
                            if (buffer[indexBuffer] == 3 || buffer[indexBuffer] == 13)
                            {
                                break;
                            }
                        }
                    }
                    else
                        return;

                    // Example: the digits "01250" give 1250 / 1000 = 1.25. This path divides by
                    // 1000 itself; decimais only affects the inherited InterpretarRespostaPeso.
                    if (str.Count == 5)
                    {
                        string _dados = Encoding.ASCII.GetString(str.ToArray());
                        var _pesoLido = decimal.Parse(_dados) / 1000;
                        OnReceberPeso(_pesoLido);
                        if (_serial.ReadBufferSize > 0)
                        {
                            // Leftover input is dropped after a good reading, so the next event
                            // starts with a new frame.
                            _serial.ReadExisting();
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
