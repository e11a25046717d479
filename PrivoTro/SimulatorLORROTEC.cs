/*
 * Replays a recorded byte file as device traffic: Simulate opens the file stored beside the
 * assembly, then raises fixed-size chunks through the data-received handler every 1.5 seconds
 * until the cancel event is set.
 */
using System;
using System.IO;


using Peldedor.Galvalia;
using Peldedor.Galvalia.Enums;
using Peldedor.Galvalia.Variables;

using Peldedor.Calcara;
using Peldedor.Calcara.DriversEx;

using CALRAVEL;
using CALRAVEL.Simulate;

using CALRAVEL.Nodes;

using CALRAVEL.Nodes.Loggers.WFileLogger;
using CALRAVEL.Nodes.Loggers.TextFileLogger;

using CALRAVEL.Nodes.Drivers;
using CALRAVEL.Nodes.Drivers.Serial;
using CALRAVEL.Nodes.Drivers.Net.TCP.Client;

using Peldedor.Galvalia.NetTrace;


namespace PrivoTro
{
    public class SimulatorLORROTEC : Simulator
    {
        /// <summary>
        /// Number of bytes passed in each data-received event.
        /// </summary>
        private Int32 _len = 22;

        private BinaryReader _br;

        protected override void Simulate(System.Threading.ManualResetEvent cancelThread)
        {
            FileStream fs = new FileStream(Path.Combine(Path.GetDirectoryName(new Uri(typeof(SimulatorLORROTEC).Assembly.CodeBase).LocalPath), "LORROTEC1400TestProtocol.txt"), FileMode.Open, FileAccess.Read);
            _br = new BinaryReader(fs);

            while (true)
            {
                // A zero timeout checks for cancellation once per loop without blocking.
                if (cancelThread.WaitOne(0, false))
                    break;


                // At end of stream the recording is rewound so it loops; a 50-byte file yields
                // chunks of 22, 22 and 6 bytes, then starts again.
                if (_br.BaseStream.Position == _br.BaseStream.Length)
                {
                    _br.BaseStream.Position = 0;
                }

                _d_DataReceived(this, new NetDataReceivedEventArgs(_br.ReadBytes(_len)));
                Console.WriteLine("end invoking");
                System.Threading.Thread.Sleep(1500);
            }
        }

        public override void Init(Node TheParent)
        {
            InitBase(TheParent);
        }

        protected override void Terminate()
        {
        }

    }
}
