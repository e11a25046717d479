/*
 * Init configures the serial port, the timeouts, a LORROTEC1400Parser over the parent's Vars and
 * the event hooks, so it must run before Connect, Disconnect or NetRequest. Connect opens the port
 * in real mode and starts the listener thread in both modes. Disconnect stops the thread and
 * closes the port, and Terminate also disposes the parser. Bytes reach the parser from the
 * DataReceived event, from the listener's poll or from the simulator's event. NetRequest spaces
 * commands with a timer and turns the driver's error state into exceptions.
 */
using System;
using System.Threading;

using CALRAVEL.Nodes.Devices;
using CALRAVEL.Nodes.Drivers;
using CALRAVEL.Nodes.Vars;
using CALRAVEL.Nodes.Tasks;
using CALRAVEL.Exceptions;

using Peldedor.Adranon.Common;
using Peldedor.Adranon.Logging;
using Peldedor.Adranon.ValueTypes;
using Peldedor.Adranon.Converters;

using Peldedor.Calcara.Attributes;
using Peldedor.Calcara.Threading.Tasks;
using Peldedor.Calcara.Threading.Timers;

using Peldedor.Galvalia;
using Peldedor.Galvalia.NetTrace;


using System.IO.Ports;


namespace PrivoTro.NodesLORROTEC.DriversLORROTEC {
    /// <summary>
    /// Serial driver for the LORROTEC1400. Bytes from the port or the simulator all go to the LORROTEC1400
    /// parser.
    /// </summary>
    public class DriverLORROTEC : CALRAVEL.Nodes.Drivers.Driver {
        /// <summary>
        /// Created in Init; the other members use it directly, so Init must come first.
        /// </summary>
        private SerialPort _serial;
        private LORROTEC1400Parser _lorrotec1400Parser = null;

        /// <summary>
        /// Its loop reads what the port holds when no DataReceived event came (Mono on Linux raises
        /// none), until it is cancelled.
        /// </summary>
        ContinuusThread _listenerThread = new ContinuusThread();
        /// <summary>
        /// NetRequest sleeps in 1 ms steps until this times out and restarts it after a successful
        /// pass, which spaces requests by BetweenRequestsMsecs.
        /// </summary>
        TimerTimeout _tmrBetweenRequests = new TimerTimeout();

        private bool _connected = false;


        /// <summary>
        /// Disconnect clears this so that the next Connect applies the configured port address
        /// again.
        /// </summary>
        private bool _portInitialized = false;
 

        /// <summary>
        /// Args[0] must be a byte array or the cast throws. Example with Retry 3: if _errNumber is
        /// ERR_SUCCESS, the loop breaks at once and a null result is returned. Otherwise retry
        /// reaches 4 on the fourth pass and ERR_DRIVER_TIMEOUT is thrown, unless the command's
        /// Cancel event is set first; that ends the loop, and ERR_TASK_CANCELED follows.
        /// </summary>
        protected override void NetRequest(Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs args) {
            CALRAVEL.Nodes.Tasks.TaskCommand cmd = null;

            // In simulation the command, RtnArgs included, is left as it was and no error is
            // raised.
            if (_config.Simulating) return;

            cmd = (CALRAVEL.Nodes.Tasks.TaskCommand)args.Command;
            cmd.RtnArgs.Clear();

            int unitId = Convert.ToByte(cmd.Var.Address.DeviceAddress);

            ProtocolConfigTimeouts timeouts = cmd.ProtocolConfig.Timeouts;
            _serial.ReadTimeout = timeouts.ReadTimeoutMsecs;

            // arguments from var ---
            byte[] requestFrame = (byte[])cmd.Args[0];
            byte[] expectedFrame = cmd.Args.Count > 1 ? (byte[])cmd.Args[1] : null;


            // wait for link freedom
            while (_tmrBetweenRequests.Timeout != true)
                Thread.Sleep(1);

            int retry = 0;
            do {
                if (_errNumber == CALRAVEL_ERR.ERR_SUCCESS) break;

                retry++;

                if (retry > timeouts.Retry)
                    throw new CALRAVELException(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT);
            }
            while (cmd.Cancel.WaitOne(0, false) != true);
            // Reached by the break or by cancellation; only the error state tells the two apart.
            if (_errNumber != CALRAVEL_ERR.ERR_SUCCESS)
                throw new CALRAVELException(CALRAVEL_ERR.ERR_TASK_CANCELED);    

            cmd.RtnArgs.Add(null);
            _tmrBetweenRequests.Start(timeouts.BetweenRequestsMsecs);
        }

        /// <summary>
        /// Also called by the listener thread with a null e, which is not read. The buffer takes
        /// only the bytes present at that moment, so later bytes wait for the next call. Errors are
        /// only traced, so none leave the event or listener thread.
        /// </summary>
        void DataReceived(Object sender, SerialDataReceivedEventArgs e) {
            try {
                int bytes = _serial.BytesToRead;
                byte[] buffer = new byte[bytes];
                _serial.Read(buffer, 0, bytes);

                _lorrotec1400Parser.AppendData1400(buffer);

            }
            catch (CALRAVELException exc) {
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, exc.Message);
            }
            catch (Exception exc) {
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, exc.Message);
            }
            finally {

            }
        }


        /// <summary>
        /// Hooked in Init only when simulating; simulator bytes go to the same parser as port
        /// bytes.
        /// </summary>
        void Simulator_DataReceived(object sender, NetDataReceivedEventArgs e) {
            try {
                _lorrotec1400Parser.AppendData1400(e.Data);
            }
            catch (CALRAVELException exc) {
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, exc.Message);
            }
            catch (Exception exc) {
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, exc.Message);
            }
            finally {

            }
        }


        #region _listenerThread_DoWork

        /// <summary>
        /// Checks the cancel event without blocking and reads only from an open port that holds
        /// bytes. A cancel can take up to the two-second sleep to be seen.
        /// </summary>
        private void _listenerThread_DoWork(ManualResetEvent cancelThread) {
            SimulatorLORROTEC simulator = (SimulatorLORROTEC)_parent.Simulator;

            while (!cancelThread.WaitOne(0, false)) {
                if (_serial != null && _serial.IsOpen && _serial.BytesToRead > 0)
                    DataReceived(_serial, null);

                Thread.Sleep(2000);
            }
        }
        #endregion

        internal LORROTEC1400Parser Parser1400 {
            get { return _lorrotec1400Parser; }
        }


        #region Driver Base Services

        /// <summary>
        /// Only real mode touches the port; both modes set the flags and start the listener. On any
        /// exception the code and message are stored and traced, and Disconnect undoes partial work
        /// before false is returned.
        /// </summary>
        public override bool Connect() {
            try {
                /* Сначала проверяем симуляция или реальный режим работы. */
                if (base.Config.Simulating) {
                    _portInitialized = true;
                }
                else {
                    /* Если порт открыт, то закрываем его, предварительно освобождая ресурсы. */
                    if (_serial.IsOpen)
                        _serial.Close();

                    /* Настраиваем первоначально сам порт. */
                    if (_portInitialized == false) {
                        _serial.PortName = _config.Port.Address;
                        _portInitialized = true;
                    }

                    /* Включаем RTS. */
                    _serial.RtsEnable = true;

                    /* Открываем порт. */
                    _serial.Open();
                }

                /* Для всех режимов. */
                _connected = true;
                _netWorking = false;


                _listenerThread.Start();

            }
            catch (Exception exc) {
                _errNumber = CALRAVEL_ERR.ERR_DRIVER_CONNECTION;
                _errDescr = exc.Message;
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, _errDescr);
                Disconnect();
                return false;
            }
            finally {
            }
            return true;
        }


        /// <summary>
        /// The listener stops before the port closes. The finally block resets the flags even if
        /// closing fails.
        /// </summary>
        public override void Disconnect() {
            try {
                _listenerThread.Cancel(1000);


                if (_serial.IsOpen) {
                    _serial.Close();
                }
            }
            catch (Exception exc) {
                _errNumber = CALRAVEL_ERR.ERR_DRIVER_CONNECTION;
                _errDescr = exc.Message;
                Tracer.Trace(DriverTag.LORROTEC1400Driver, System.Diagnostics.TraceLevel.Error, _errDescr);
            }
            finally {
                _portInitialized = false;
                _netWorking = false;
                _connected = false;
            }
        }

        #region Init/Terminate
        /// <summary>
        /// KeepPortOpenedWhenSocketError is set before InitBase receives the config. The port runs
        /// at 9600 baud, 8N1, with no handshake. Short operations get 3 retries and long ones 10.
        /// </summary>
        public override void Init(CALRAVEL.Nodes.Node TheParent, CALRAVEL.Nodes.Drivers.NetConfig TheNetConfig) {
            TheNetConfig.Port.KeepPortOpenedWhenSocketError = true;

            this.InitBase(TheParent, TheNetConfig);

            // serial port communication setup;

            _serial = new SerialPort();
            _serial.PortName = TheNetConfig.Port.Address;
            _serial.BaudRate = 9600;
            _serial.Parity = Parity.None;
            _serial.DataBits = 8;
            _serial.StopBits = StopBits.One;
            _serial.Handshake = Handshake.None;
            _serial.ReadTimeout = 1000;
            _serial.DataReceived += new SerialDataReceivedEventHandler(DataReceived);

            // watchdog/retry setup
            _defaultShortOperation.Timeouts.ReadTimeoutMsecs = 1000;
            _defaultShortOperation.Timeouts.Retry = 3;
            _defaultShortOperation.Timeouts.WriteCompleteMsecs = 0;
            _defaultShortOperation.Timeouts.BetweenRequestsMsecs = 1000;

            _defaultLongOperation.Timeouts.ReadTimeoutMsecs = 1000;
            _defaultLongOperation.Timeouts.Retry = 10;
            _defaultLongOperation.Timeouts.WriteCompleteMsecs = 0;
            _defaultLongOperation.Timeouts.BetweenRequestsMsecs = 1000;


            // Built before Connect opens the port or starts the listener.
            _lorrotec1400Parser = new LORROTEC1400Parser(TheParent.Vars);

            _listenerThread.DoWork += new ContinuusThread.d_DoWork(_listenerThread_DoWork);

            if (TheNetConfig.Simulating)
                _parent.Simulator.DataReceived += new EventHandler<NetDataReceivedEventArgs>(Simulator_DataReceived);

            // Gives the wait loop in NetRequest a running timer before the first request.
            _tmrBetweenRequests.Start(1.0);
        }

        /// <summary>
        /// Disconnect comes first, so the port is closed and the listener stopped before the parser
        /// is disposed.
        /// </summary>
        protected override void Terminate() {
            this.Disconnect();

            _lorrotec1400Parser.Dispose();
        }
        #endregion
        #endregion
    }
}
